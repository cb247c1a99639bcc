/*
 * A small, always-on-top window that shows transfer progress for one file out of a batch. The
 * caller sets the batch size in the constructor, calls Init for each file with its name, size and
 * position, and then raises ProgressBytes as bytes arrive. Every setter of Filesize or
 * ProgressBytes immediately redraws the labels and the bar and pumps the message queue. This keeps
 * the window current while the transfer runs on the same thread.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TelmeVan.Common.FileDownload
{
    public class CacheProgress : Form, ICacheProgress
    {
        private string _filename;
        private long _filesize;
        private long _progresssize;
        private IContainer components;

        /// <summary>
        /// The total file count and the current position are shown as the first two values of the
        /// details caption.
        /// </summary>
        public int _filesCount;
        public int _curentFileIndex;
        private Label _lFileInfo;
        private ProgressBar progressBar1;
        private Label _lProgressDetails;

        private CacheProgress()
        {
        }

        public CacheProgress(int filesCount)
        {
            _filesCount = filesCount;
            InitializeComponent();
            ControlBox = false;
            Cursor = Cursors.Default;
            StartPosition = FormStartPosition.CenterScreen;
        }

        /// <summary>
        /// The byte count is reset to zero for each new file, so the details label shows the
        /// Initializing text until the first bytes are counted.
        /// </summary>
        public void Init(string sourceFileName, long filesize, int curentFileIndex)
        {
            _filename = sourceFileName;
            _filesize = filesize;
            _curentFileIndex = curentFileIndex;
            _progresssize = 0;
            SetCaptions();
        }

        public long Filesize
        {
            get { return _filesize; }
            set
            {
                _filesize = value;
                SetCaptions();
            }
        }

        public long ProgressBytes
        {
            get { return _progresssize; }
            set
            {
                _progresssize = value;
                SetCaptions();
            }
        }

        /// <summary>
        /// This is a fraction from 0 to 1, not a percent: 512 of 2048 bytes gives 0.25, which the
        /// P1 format shows as 25.0 %.
        /// </summary>
        public float Percentage
        {
            get { return (float)ProgressBytes / Filesize; }
        }

        public string FileName
        {
            get { return _filename; }
            set { _filename = value; }
        }

        void SetCaptions()
        {
            _lFileInfo.Text = _filename;

            _lProgressDetails.Text = ProgressBytes == 0
                ? CommonRes.Initializing
                : string.Format(CommonRes._0__of__1______Transferred__2_____3____4__,
                                _curentFileIndex,
                                _filesCount,
                                ProgressBytes.ToString(),
                                Filesize.ToString(),
                                Percentage.ToString("P1"));

            // The bar value is the fraction times 100, so 0.25 gives 25. When the fraction isn't
            // positive, the bar shows 1 rather than 0.
            progressBar1.Value = Percentage > 0 
                ? Convert.ToInt32(Percentage*100)
                : 1;
            
            // Moving the value by one and back makes the bar redraw. At Maximum the move goes down
            // instead, so the value never leaves its range.
            bool increased = progressBar1.Value < progressBar1.Maximum;
            if (increased)
            {
                progressBar1.Value += 1;
            }
            else
            {
                progressBar1.Value -= 1;
            }
            Application.DoEvents();

            //Force to repaint
            if (increased)
            {
                progressBar1.Value -= 1;
            }
            else
            {
                progressBar1.Value += 1;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this._lFileInfo = new System.Windows.Forms.Label();
            this.progressBar1 = new System.Windows.Forms.ProgressBar();
            this._lProgressDetails = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // _lFileInfo
            // 
            this._lFileInfo.AutoSize = true;
            this._lFileInfo.Location = new System.Drawing.Point(12, 12);
            this._lFileInfo.Name = "_lFileInfo";
            this._lFileInfo.Size = new System.Drawing.Size(35, 13);
            this._lFileInfo.TabIndex = 0;
            this._lFileInfo.Text = "label1";
            // 
            // progressBar1
            // 
            this.progressBar1.Location = new System.Drawing.Point(12, 41);
            this.progressBar1.Name = "progressBar1";
            this.progressBar1.Size = new System.Drawing.Size(335, 23);
            this.progressBar1.TabIndex = 2;
            // 
            // _lProgressDetails
            // 
            this._lProgressDetails.Location = new System.Drawing.Point(15, 72);
            this._lProgressDetails.Name = "_lProgressDetails";
            this._lProgressDetails.Size = new System.Drawing.Size(332, 23);
            this._lProgressDetails.TabIndex = 3;
            this._lProgressDetails.Text = "label2";
            this._lProgressDetails.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // CacheProgress
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(359, 156);
            this.Controls.Add(this._lProgressDetails);
            this.Controls.Add(this.progressBar1);
            this.Controls.Add(this._lFileInfo);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Name = "CacheProgress";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Text = "Cache Progress";
            this.TopMost = true;
            this.ResumeLayout(false);
            this.PerformLayout();

		}

        /// <summary>
        /// These explicit interface members forward to the Form's own Close and Show, so callers
        /// that hold an ICacheProgress drive the real window.
        /// </summary>
        void ICacheProgress.Close()
        {
            Close();
        }

        void ICacheProgress.Show()
        {
            Show();
        }
    }
}
