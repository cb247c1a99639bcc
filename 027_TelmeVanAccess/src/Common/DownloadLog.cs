/*
 * Keeps a log tree of headers, each holding sub-headers that hold success or failure items, and
 * renders it as one HTML table. When a WebBrowser control is given, the table is pushed into that
 * control. AddHeader, AddSubHeader, WriteSuccess and WriteFailure each raise LogItemAdded first
 * and then append to the most recently added header or sub-header. A header must therefore exist
 * before a sub-header, and a sub-header before any item. Only header and sub-header additions and
 * LogLevel changes re-render; items show up at the next re-render. Save and ToString emit the same
 * HTML that the browser shows.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows.Forms;
using System.ComponentModel;
using System.Text;
using System.IO;
using TelmeVan.Access.Common.Properties;
using TelmeVan.Common;
using TelmeVan.Access.Common.DownloadStatus;


namespace TelmeVan.Access.Common {
    /// <summary>
    /// Writes Download Log Information.
    /// </summary>
    public class DownloadLog : IDownloadLog {
        #region Variables

        /// <summary>
        /// Null when no browser was supplied; UpdateLog then skips rendering and only raises
        /// LogUpdated.
        /// </summary>
        private WebBrowser _browserControl;
        /// <summary>
        /// Kept in insertion order, because every add method targets the last entry.
        /// </summary>
        private Collection<DownloadHeader> _headers;
        private DownloadLogLevel _logLevel;

        /// <summary>
        /// Gets / Sets the <see cref="DownloadLogLevel"/> for this instance of 
        /// <see cref="DownloadLog"/>.
        /// </summary>
        /// <param name="logLevel">The <see cref="DownloadLogLevel"/> to use for this instance.</param>
        /// <returns>The <see cref="DownloadLogLevel"/>used by this instance.</returns>
        public DownloadLogLevel LogLevel { 
            get { return _logLevel; } 
            // Every assignment re-renders, so changing the level immediately switches the display
            // between detail and summary output.
            set { 
                _logLevel = value;
                UpdateLog();
            }
        }

        #endregion

        #region Constructors
        public DownloadLog() {
            _browserControl = null;
            _headers = new Collection<DownloadHeader>();
            // Assigned through the property, so this constructor runs UpdateLog once and raises
            // LogUpdated. The two other constructors set the field directly and do not render.
            this.LogLevel = DownloadLogLevel.summary;
        }

        public DownloadLog(DownloadLogLevel logLevel) {
            _browserControl = null;
            _headers = new Collection<DownloadHeader>();
            _logLevel = logLevel;
        }

        /// <summary>
        /// browserControl must be non-null, since it is dereferenced right away to show and repaint
        /// it.
        /// </summary>
        public DownloadLog(DownloadLogLevel logLevel, WebBrowser browserControl) {
            _browserControl = browserControl;
            _headers = new Collection<DownloadHeader>();
            _logLevel = logLevel;

            browserControl.Visible = true;
            browserControl.Invalidate();
        }
        #endregion

        #region IDownloadLog Interface
        public event EventHandler LogUpdated;
        public event EventHandler<LogItemAddedEventArg> LogItemAdded;

        /// <summary>
        /// Raised before the entry is stored, so handlers run while the log does not yet contain
        /// the new item.
        /// </summary>
        void OnLogItemAdded( LogItemTypes logItemType, string logItem ) {
            if ( LogItemAdded != null ) {
                LogItemAdded(this, new LogItemAddedEventArg(logItemType, logItem));
            }
        }

        public void UpdateLog() {
            if( _browserControl != null ) {
                var log = GenerateHtml();

                //If a document exists; disconnects the stream.
                if ( _browserControl.Document != null ) {
                    // Once a document exists, its content is replaced in place; DocumentText is
                    // used only for the first render.
                    _browserControl.Document.OpenNew( true );
                    _browserControl.Document.Write( log );
                } else {
                    _browserControl.DocumentText = log;
                }
            }

            if( LogUpdated != null ) {
                LogUpdated( this, EventArgs.Empty );
            }
            // Processes queued window messages, such as the browser repaint, before returning to
            // the caller. Handlers may re-enter this class during the call.
            Application.DoEvents();
        }

        [Localizable( false )]
        private string GenerateHtml() {
            var log = new StringBuilder();

            // The oncontextmenu handler suppresses the browser's right-click menu on the rendered
            // log.
            log.Append("<html>\n\t<body oncontextmenu='return false;'>\n\t\t<table width=\"90%\">");

            for (var i = 0; i < _headers.Count(); i++ ) {
                // Only the detail level selects full output; every other level renders each
                // header's summary.
                if( _logLevel == DownloadLogLevel.detail ) {
                    log.Append(_headers[i].WriteHtmlDetail());
                } else {
                    log.Append(_headers[i].WriteHtmlSummary());
                }
            }

            log.Append( "\n\t\t</table>\n\t</body>\n</html>" );

            return log.ToString();
        }

        public void Save() {
            // CheckFileExists is false, so the user can type a new file name.
            var saveDialog = new OpenFileDialog {
                AutoUpgradeEnabled = true,
                 AddExtension = true,
                 DefaultExt = ".html",
                 Filter = Resources.HTML_Files____html____html_HTM_Files____htm____htm,
                 FilterIndex = 0,
                 InitialDirectory = Environment.GetFolderPath( Environment.SpecialFolder.Personal ),
                 Title = Resources.Save_Log_File_As___,
                 CheckFileExists = false
            };

            if( saveDialog.ShowDialog() == DialogResult.OK ) {
                //See if the file already exists.
                if( File.Exists( saveDialog.FileName ) ) {
                    //Make sure we do want to overwrite the file.
                    if( MessageBox.Show( Resources.File_exists_overwrite_file,
                        Resources.Overwrite_File,
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question )
                        == DialogResult.Yes ) {

                        // If the user answers No, the file stays in place, the check below fails,
                        // and nothing is written.
                        File.Delete( saveDialog.FileName );
                    }
                }

                if( !File.Exists( saveDialog.FileName ) ) {
                    using( var fileStream = new FileStream( saveDialog.FileName, FileMode.Create, FileAccess.Write ) ) {
                        using( TextWriter s = new StreamWriter( fileStream ) ) {
                            s.Write( ToString() );
                            s.Flush();
                        }

                    }
                }
            }
        }

        public override string ToString() {
            return GenerateHtml();
        }

        /// <summary>
        /// LogItemAdded fires even though the header is added afterwards.
        /// </summary>
        public void AddHeader(string headerText) {
            OnLogItemAdded(LogItemTypes.Header, headerText);
            _headers.Add(new DownloadHeader(headerText));
            UpdateLog();
        }

        public void AddSubHeader(string headerText) {
            OnLogItemAdded(LogItemTypes.SubHeader, headerText);
            // Last() throws InvalidOperationException if AddHeader has not been called yet.
            var header = _headers.Last();
            header.SubHeaders.Add(new DownloadSubHeader(headerText));
            UpdateLog();
        }

        /// <summary>
        /// No UpdateLog here, so the browser shows this item only after the next AddHeader,
        /// AddSubHeader or LogLevel change.
        /// </summary>
        public void WriteSuccess(string itemName) {
            OnLogItemAdded(LogItemTypes.Success, itemName);
            // Needs at least one header and one sub-header under it; otherwise Last() throws.
            var header = _headers.Last();
            var subHeader = header.SubHeaders.Last();
            subHeader.Items.Add(new DownloadLogItem(itemName, true));
        }

        public void WriteFailure(string itemName) {
            OnLogItemAdded(LogItemTypes.Failure, itemName);
            var header = _headers.Last();
            var subHeader = header.SubHeaders.Last();
            subHeader.Items.Add(new DownloadLogItem(itemName, false));
        }

        #endregion
    }
}
