using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Threading;
using System.Data.Linq.SqlClient;
using System.Diagnostics;
using TelmeVan.Data;
using TelmeVan.Data.Util;
using TelmeVan.Access.Services;
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.Access.Eventing.PhotoRecall;
using TelmeVan.Access.View.UserControls;
using TelmeVan.Access.View.Common;
using TelmeVan.AccessUI.Utilities;
using TelmeVan.Premisys;
using TelmeVan.Services;

namespace TelmeVan.AccessUI
{
  /// <summary>
  /// Actions to be performed on the Access tab.
  /// </summary>
  public class PhotoRecallActions : ActionsBase, IAccessPhotoRecallConsumer
  {
    #region Private Definitions

    [Localizable(false)]
    private static readonly string PHOTORECALL_ID          = @"PhotoRecallConfigID=";
    [Localizable(false)]
    private static readonly string HARDWARE_FILTER         = @"HardwareFilter=";
    [Localizable(false)]
    private static readonly string URL_QUERY_OPERATOR      = @"?";
    [Localizable(false)]
    private static readonly string BUTTON_UPDATE           = @"_cmdUpdateStatus";
    [Localizable(false)]
    private static readonly string COMMA_DELIMITER         = @",";

    private static readonly int PHOTORECALL_NAMESPACE_ID = 100;

    private static readonly int DEFAULT_DISPLAY_STATE    = 0;

    [Localizable(false)]
    private static readonly string JAVASCRIPT_REFRESH_METHOD = @"RefreshPhotoRecallWindow";

    private static readonly int WAIT_TIME = 500;   // Wait time - milliseconds

    private object _criticalSection = new object();
    private AutoResetEvent _waitEvent = new AutoResetEvent(false);
    private bool _formClosing = false;
    private bool _processUpdates = false;
    private Thread _processPhotoRecallThread;
    private Stack<string> _jsonCardholderTransactionsToProcess = new Stack<string>();
    private Stack<string> _jsonCardholderImageMapsToProcess = new Stack<string>();

    private bool _enablePopUp;

    #endregion Private Definitions

    #region Properties

    /// <summary>
    /// Photo Recall configuration
    /// </summary>
    public PhotoRecallConfiguration PhotoRecallConfig { get; set; }

    /// <summary>
    /// Gets or sets the photo recall Url.
    /// </summary>
    /// <value>
    /// The photo recall Url.
    /// </value>
    [Localizable(false)]
    public String PhotoRecallUrl { get; set; }

    /// <summary>
    /// Gets or sets the hardware filter.
    /// </summary>
    /// <value>
    /// The hardware filter.
    /// </value>
    public List<short> HardwareFilter { get; set; }


    /// <summary>
    /// Gets or sets the name of the source.
    /// </summary>
    /// <value>
    /// The name of the source.
    /// </value>
    public String SourceName { get; set; }


    #endregion Properties

    #region Methods


    #region Construction

    /// <summary>
    /// Initializes a new instance of the photo recall UI class.
    /// </summary>
    /// <param name="methods">
    /// Main form methods
    /// </param>
    public PhotoRecallActions(IMainFormAccessMethods methods)
      : base(methods)
    {
      InitializeComponent();
      //Access the web page and apply the configuration
      PhotoRecallUrl = AppContext.One.Settings.PhotoRecallURL + "/displayphotorecallconfig.aspx";
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="PhotoRecallActions"/> class.
    /// </summary>
    /// <param name="methods"></param>
    /// <param name="photoRecallCfg"></param>
    public PhotoRecallActions(IMainFormAccessMethods methods, PhotoRecallConfiguration photoRecallCfg)
      : this(methods)
    {
      PhotoRecallConfig = photoRecallCfg;
    }

    #endregion Construction

    /// <summary>
    /// Build a comman seperated string from the hardware filter passed.
    /// </summary>
    /// <returns></returns>
    private string BuildHardwareFilterFromValues()
    {
      // Each value is followed by a comma, and the final comma is cut off. For example, {3, 7}
      // gives "3,7", and an empty list gives "".
      StringBuilder sb = new StringBuilder();
      foreach (short hw in this.HardwareFilter)
      {
        sb.Append(hw);
        sb.Append(COMMA_DELIMITER);
      }
      if (sb.Length == 0)
      {
        return string.Empty;
      }
      return sb.ToString(0, sb.Length - 1);
    }

    /// <summary>
    /// Display a message in the web browser
    /// </summary>
    /// <param name="webCtrl">
    /// the web browser control
    /// </param>
    /// <param name="sMessage">
    /// message to display
    /// </param>
    [Localizable(false)]
    private static void DisplayStartupMessageInWebBrowser(WebBrowser webCtrl, string sMessage)
    {
      HtmlElement displayHtml = null;

      // The message is written into a blank document and then read back from the html element as
      // DocumentText, so it shows before the real page loads.
      webCtrl.Url = new Uri("about:blank");
      if (webCtrl.Document == null)
      {
        return;
      }
      webCtrl.Document.Write(string.Format("<html><font size='2' face='Tahoma' color='#0000FF'><b><i>{0}</i></b></font></html>", sMessage));

      HtmlElementCollection html = webCtrl.Document.GetElementsByTagName("html");

      if (html != null && html.Count > 0)
      {
        displayHtml = html[0];
      }
      if (displayHtml != null)
      {
        webCtrl.DocumentText = displayHtml.OuterHtml;
      }
    }

    /// <summary>
    /// Get the default icon from the shared 32X32 icon image list for the current MDI child 
    /// </summary>
    /// <returns></returns>
    private System.Drawing.Icon GetDefaultIconfromImageList(ImageList imgList)
    {
      // The resource icon is returned if the lookup or the conversion fails.
      System.Drawing.Icon rtnIcon = ResUI.PhotoRecallDefaultIcon;
      IntPtr handle = IntPtr.Zero;

      try 
      {
        int defaultImageIndex = 0;
        using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
        {
          // FirstOrDefault yields 0 when no row matches, so image 0 of the master list is used.
          defaultImageIndex = (from imageIndex in dc.Icon_States
                               where ((imageIndex.NameSpace_ID == PHOTORECALL_NAMESPACE_ID) &&
                                     (imageIndex.Display_State_ID == DEFAULT_DISPLAY_STATE))
                               select imageIndex.Icon_ID).FirstOrDefault();
        }
        Bitmap tempBitmap = (Bitmap)this.MasterImageList.Images[defaultImageIndex];
        // GetHicon creates an unmanaged handle. The Icon built from it is copied with new
        // Icon(tmpIcon, 32, 32) so the handle can be destroyed in finally without leaving the
        // returned icon invalid.
        handle = tempBitmap.GetHicon();

        System.Drawing.Icon tmpIcon = System.Drawing.Icon.FromHandle(handle);

        rtnIcon = new System.Drawing.Icon(tmpIcon, 32, 32);

      } catch (System.Exception radn) {
        Trace.WriteLine(radn.Message, radn.Source);
      } finally {
        if (handle != IntPtr.Zero) {  DestroyIcon(handle); }        
      }
      return rtnIcon;
    }

    /// <summary>
    /// Subscribe for transactions on the hardware passed
    /// </summary>
    /// <param name="hwFilter">
    /// a list of log source IDs
    /// </param>
    private void SubscribeForTransactions(List<short> hwFilter)
    {
      AccessTransactionSubscriptionFilterSpec transFilterSpec = new AccessTransactionSubscriptionFilterSpec();
      // Add namespace filters
      transFilterSpec.AddNamespaceID(70);
      transFilterSpec.AddNamespaceID(72);

      foreach (short id in hwFilter)
      {
        transFilterSpec.AddSourceDBID(id);
      }

      AccessPhotoRecallSubscriptionFilterSpec subscribePhotoRecall = new AccessPhotoRecallSubscriptionFilterSpec();
      // With a saved configuration the subscription is keyed by its ID. Otherwise a new Guid is
      // generated as the key on each call.
      if (PhotoRecallConfig != null)
      {
        subscribePhotoRecall.SpecificationType = PhotoRecallFilterSpecType.ById;
        subscribePhotoRecall.MapIdToTransactionFilterSpec.Add(PhotoRecallConfig.ID, transFilterSpec);
      }
      else
      {
        subscribePhotoRecall.SpecificationType = PhotoRecallFilterSpecType.ByGuid;
        subscribePhotoRecall.MapGuidToTransactionFilterSpec.Add(Guid.NewGuid(), transFilterSpec);
      }

      this._Asi.EventClient.SubscribeToPhotoRecallEvents(subscribePhotoRecall, this);
    }

    #region IAccessPhotoRecallConsumer Members

    /// <summary>
    /// Handles the photo recall update event.
    /// </summary>        
    /// <param name="jsonTransactions">
    /// Transactions in JSON format
    /// </param>
    /// <param name="jsonImagePaths">
    /// Image paths in JSON format
    /// </param>
    public void HandlePhotoRecallUpdate(string jsonTransactions, string jsonImagePaths)
    {
      // The unlocked check skips the lock once closing has started. The check inside the lock is
      // still needed because FormClosed sets _formClosing under the same lock, and an update must
      // not be queued or start a thread after that.
      if (this._formClosing == false)
      {
        lock (_criticalSection)
        {
          if (this._formClosing == false)
          {
            // The worker thread is created lazily on the first update and only once. It is a
            // background thread so it never keeps the process alive.
            if (_processPhotoRecallThread == null)
            {
              _processUpdates = true;
              _processPhotoRecallThread = new Thread(ProcessPhotoRecallUpdate);
              _processPhotoRecallThread.Name = @"Photo Recall Transaction Processor";
              _processPhotoRecallThread.IsBackground = true;
              _processPhotoRecallThread.Start();
            }
            _jsonCardholderTransactionsToProcess.Push(jsonTransactions);
            _jsonCardholderImageMapsToProcess.Push(jsonImagePaths);

          }
        }
        // Wakes the worker right away instead of letting it sit out the rest of its 500 ms wait.
        _waitEvent.Set();
      }
    }

    /// <summary>
    /// Handles the update from the webserver and refreshes the API enabled web page.
    /// </summary>
    private void ProcessPhotoRecallUpdate()
    {
      // Background loop that drains only the newest pending update every pass and then waits up to
      // WAIT_TIME (500 ms), or less when HandlePhotoRecallUpdate or FormClosed sets _waitEvent. It
      // ends when _processUpdates goes false or _formClosing is seen under the lock.
      while (_processUpdates == true)
      {
        string jsonTransactions = String.Empty;
        string jsonImagePaths = String.Empty;
        // Get the last message posted to minimize mesage congestion
        lock (_criticalSection)
        {
          if (_formClosing == true)
          {
            break;
          }

          // The two stacks are always pushed together under the same lock, so their counts match.
          // Popping takes the most recent transaction and image pair, and Clear drops every older
          // pair. If three updates arrive within one wait, only the third reaches the page.
          if (_jsonCardholderTransactionsToProcess.Count > 0)
          {
            // reset the indicators
            jsonTransactions = _jsonCardholderTransactionsToProcess.Pop();
            jsonImagePaths = _jsonCardholderImageMapsToProcess.Pop();
            _jsonCardholderTransactionsToProcess.Clear();
            _jsonCardholderImageMapsToProcess.Clear();
          }
        }
        // An empty string means nothing was queued on this pass, so the page script is not called.
        if (String.Empty != jsonTransactions)
        {
          try 
          {
            // -1 goes to the page script when the window was opened from a hardware filter instead
            // of a saved configuration.
            short id = -1;
            if (PhotoRecallConfig != null)
            {
              id = PhotoRecallConfig.ID;
            }
            RefreshPhotoRecallWindow(jsonTransactions, jsonImagePaths, id);
          } catch (System.Exception procEx) {
            AppContext.One.ExHandler.Handle(procEx);
          } 
        }
        _waitEvent.WaitOne(WAIT_TIME);
      }
    }

    /// <summary>
    /// Queues the thread and return
    /// </summary>
    /// <param name="jsonTransactions">
    /// Transaction list in JSON format
    /// </param>
    /// <param name="jsonImagePath">
    /// Image paths in JSON format
    /// </param>
    /// <param name="photoRecallId">
    /// Photo Recall ID for display
    /// </param>
    public delegate void RefreshPhotoRecallHandler(string jsonTransactions, string jsonImagePath, short photoRecallId);
    public void RefreshPhotoRecallWindow(String jsonTransactions, String jsonImagePath, short photoRecallId)
    {
      // Updates arrive on the worker thread, but the WebBrowser document may only be touched on
      // the UI thread. Invoke blocks the worker until the script call has finished.
      if (InvokeRequired == true)
      {
        RefreshPhotoRecallHandler dReload = new RefreshPhotoRecallHandler(RefreshPhotoRecallWindow);
        Invoke(dReload, new object[] { jsonTransactions, jsonImagePath, photoRecallId});
        return;
      }
      _webAutoPhotoRecall.Document.InvokeScript(JAVASCRIPT_REFRESH_METHOD, new object[] { jsonTransactions, jsonImagePath, photoRecallId });
    }
    #endregion

    /// <summary>
    /// Forms the URL which contains the JavaScript API call to refresh 
    /// the Web page corresponding to transactions received from the Web Server
    /// </summary>
    [Localizable(false)]
    private void LoadUrl()
    {
      // Both branches assign Url, so when both values are set the hardware-filter URL replaces the
      // configuration URL. For example, readers 3 and 7 give "...aspx?HardwareFilter=3,7".
      if (PhotoRecallConfig != null)
      { 
        _webAutoPhotoRecall.Url = new Uri(string.Format("{0}{1}{2}{3}", PhotoRecallUrl, URL_QUERY_OPERATOR, PHOTORECALL_ID, PhotoRecallConfig.ID));
      }

      if (HardwareFilter != null)
      {
        String hardwareFilterSequence = BuildHardwareFilterFromValues();
        _webAutoPhotoRecall.Url = new Uri(string.Format("{0}{1}{2}{3}", PhotoRecallUrl, URL_QUERY_OPERATOR, HARDWARE_FILTER, hardwareFilterSequence));
      }
    }

    /// <summary>
    /// Handles the EventClientAvailability notifications
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="available"></param>
    private void _Asi_EventClientAvailability(object sender, bool available)
    {
      List<Int16> transactionFilterList = null;

      if (available == true)
      {
        if (this._Asi.ASMClient.IsAvailable == true)
        {
          // When both are set, HardwareFilter wins because it is assigned second. Nothing
          // subscribes unless the ASM client is also available.
          if (PhotoRecallConfig != null)
          {
            transactionFilterList = PhotoRecallConfig.AccessControlReaderIDs;
          }
          if (HardwareFilter != null)
          {
            transactionFilterList = HardwareFilter;
          }

        }
        if (transactionFilterList != null)
        {
          SubscribeForTransactions(transactionFilterList);
        }
      }
    }

    /// <summary>
    /// Web page document complete notification
    /// </summary>
    /// <param name="sender">
    /// the sender
    /// </param>
    /// <param name="e">
    /// The <see cref="System.Windows.Forms.WebBrowserDocumentCompletedEventArgs"/> 
    /// instance containing the event data.
    /// </param>
    [Localizable(false)]
    private void _webAutoPhotoRecall_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
    {
      try
      {
        // Safe to subscribe to events only after Page is fully loaded
        // The Javascript API call could be made only if window document is not null 
        if ((_webAutoPhotoRecall.Document != null) && (_webAutoPhotoRecall.Document.GetElementById(BUTTON_UPDATE) != null))
        {    
          HtmlElement elemLaunchDetail = _webAutoPhotoRecall.Document.GetElementById(@"_hidLaunchDetailForm");
          if (elemLaunchDetail != null)
          {
            // Resets the page's launch-detail flag to false on every load.
            elemLaunchDetail.SetAttribute("value",@"false");
          }

          // Auto adjust the window height and width based on the document size
          HtmlElement tblElement = _webAutoPhotoRecall.Document.GetElementById(@"tblPhotoGrid");
          if (tblElement != null)
          {
            // The table's top offset times four is used as the margin on both axes. For example, Y
            // = 10 with a 600 x 400 table gives a 640 x 440 window.
            int adjustSize = tblElement.OffsetRectangle.Y * 4;
            this.Width = adjustSize + tblElement.ClientRectangle.Width; 
            this.Height = adjustSize + tblElement.ClientRectangle.Height;
          }

          if (_enablePopUp == true)
          {
            HtmlElement imgElement = _webAutoPhotoRecall.Document.GetElementById(@"_imgSelectedPhoto");
            if (imgElement != null)
            {
              Trace.WriteLine("Adding the click event handler to control:" + imgElement.Id);
              imgElement.Click += new HtmlElementEventHandler(imgElement_Click);
            }
          }
          // Removing the handler before adding it keeps exactly one subscription, even though
          // DocumentCompleted can fire again each time the page reloads.
          _Asi.EventClientAvailability -= this._Asi_EventClientAvailability;
          _Asi.EventClientAvailability += this._Asi_EventClientAvailability;
          // Above statement ensures if the object is being destructed
          // the delegate is left clean, no matter what happens here

          _Asi_EventClientAvailability(this ,this._Asi.EventClient.IsAvailable);
        }
      }
      catch (System.Exception docEx)
      {
        Trace.WriteLine(docEx.Message, docEx.Source);
      }
    }

    /// <summary>
    /// Displays the containing image popped up by auto popup if triggered by web Page.The image will be shown only 
    /// if the web page is uploaded after the new TLC.
    /// </summary>
    /// <param name="sender">
    /// the sender
    /// </param>
    /// <param name="e">
    /// HTML event data
    /// </param>
    [Localizable(false)]
    private void imgElement_Click(object sender, HtmlElementEventArgs e)
    {
      // Any exception while building or showing the details window is only traced, so a failed
      // click does not reach the page.
      PhotoRecallDetails popUpform = new PhotoRecallDetails();
      try
      {
        if(sender is HtmlElement)
        {
          HtmlElement imgElement = (HtmlElement)sender;
          popUpform = new PhotoRecallDetails(imgElement.GetAttribute("alt"), imgElement.GetAttribute("src"), this._accessMethods);
          popUpform.Icon = this.Icon;
          popUpform.MdiParent = base.MdiParent;
          popUpform.Show();
          popUpform.ShowDetails();
        }
      }
      catch (System.Exception popEx)
      {
        Trace.WriteLine(popEx.Message, popEx.Source);
      }
    }

    /// <summary>
    /// Handles the FormClosed event of the PhotoRecallActions control.
    /// </summary>
    /// <param name="sender">The source of the event.</param>
    /// <param name="e">The <see cref="System.Windows.Forms.FormClosedEventArgs"/> instance containing the event data.</param>
    private void PhotoRecallActions_FormClosed(object sender, FormClosedEventArgs e)
    {
      try
      {
        // Both flags are set under the lock so the worker and HandlePhotoRecallUpdate see a
        // consistent closing state. Setting _waitEvent cuts short any wait in progress so the
        // worker can exit.
        lock (_criticalSection)
        {
          _formClosing = true;
          _processUpdates = false;
          _waitEvent.Set();
          _Asi.EventClientAvailability -= this._Asi_EventClientAvailability;
        }
        // Unsubscribe runs outside the lock. Any exception from it is swallowed so that closing
        // the form always completes.
        _Asi.EventClient.UnsubscribeToPhotoRecallEvents(this);
      }
      catch(System.Exception)
      {
        // If SSE is not available, swallow it and exit
      }
    }
    #endregion Methods

    /// <summary>
    /// Perform all actions to set the control's Image index
    /// </summary>
    protected override void SetActionImageIndex()
    {
      base.Icon = GetDefaultIconfromImageList(MasterImageList);
    }

    /// <summary>
    /// Loads the controls.
    /// </summary>
    protected override void LoadControls()
    {
      try
      {
        SetWindowTitle();
        DisplayStartupMessageInWebBrowser(_webAutoPhotoRecall, ResUI.PleaseWaitWhilePageLoads);
        // The click-to-open details handler is attached only when this setting is true, and the
        // setting defaults to false.
        _enablePopUp = ConfigValue.ReadConfigValueBool("EnablePhotoRecallPopUp", false);
        LoadUrl();
        UIHelper.ShiftWindowPosition(this);
        
      }
      catch (IDDataException soExp)
      {
        // ExHandler decides whether to rethrow. If it returns false, loading stops quietly at the
        // step that failed.
        if (AppContext.One.ExHandler.Handle(soExp))
        {
          throw;
        }
      }
      catch (System.Exception sExp)
      {
        AccessUIException accBoActionExp = new AccessUIException(Constant.ExceptionFailAccessBoActionLoad, sExp);
        if (AppContext.One.ExHandler.Handle(accBoActionExp))
        {
          throw accBoActionExp;
        }
      }
    }

    /// <summary>
    /// Set the window title object
    /// </summary>
    [Localizable(false)]
    private void SetWindowTitle()
    {
      if (PhotoRecallConfig != null)
      {
        this.Text = String.Format("{0}{1}", ResUI.PhotoRecallWindowTitle, PhotoRecallConfig.Name);
      } else {
        this.Text = String.Format("{0}{1}", ResUI.PhotoRecallWindowTitle, SourceName);
      }
    }

    #region IDisposable

    /// <summary>
    /// Handles the close the  button click.
    /// </summary>
    /// <param name="sender">The source of the event.</param>
    /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    protected override void HandleCloseButtonClick(object sender, EventArgs e)
    {
      Close();
    }

    /// <summary>
    /// Disposes the specified disposing.
    /// </summary>
    /// <param name="disposing">if set to <c>true</c> [disposing].</param>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
        components.Dispose();
      base.Dispose(disposing);
    }
    #endregion IDisposable

    #region Dll Imports

    /// <summary>
    /// Destroy Icon Resources
    /// </summary>
    /// <param name="handle">handle to obtain</param>
    /// <returns>success flag</returns>
    [DllImport("user32.dll", EntryPoint = "DestroyIcon", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
    [Localizable(false)]
    private static extern bool DestroyIcon(IntPtr handle);
    #endregion

    /// <summary>
    /// Initializes the component.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PhotoRecallActions));
      this._webAutoPhotoRecall = new System.Windows.Forms.WebBrowser();
      this._TabControlActions.SuspendLayout();
      this._TabPageStatus.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
      this.SuspendLayout();
      // 
      // _TabControlActions
      // 
      resources.ApplyResources(this._TabControlActions, "_TabControlActions");
      // 
      // _TabPageStatus
      // 
      resources.ApplyResources(this._TabPageStatus, "_TabPageStatus");
      // 
      // _ButtonClose
      // 
      resources.ApplyResources(this._ButtonClose, "_ButtonClose");
      // 
      // _webAutoPhotoRecall
      // 
      this._webAutoPhotoRecall.AllowWebBrowserDrop = false;
      resources.ApplyResources(this._webAutoPhotoRecall, "_webAutoPhotoRecall");
      this._webAutoPhotoRecall.IsWebBrowserContextMenuEnabled = false;
      this._webAutoPhotoRecall.MinimumSize = new System.Drawing.Size(20, 20);
      this._webAutoPhotoRecall.Name = "_webAutoPhotoRecall";
      this._webAutoPhotoRecall.DocumentCompleted += new System.Windows.Forms.WebBrowserDocumentCompletedEventHandler(this._webAutoPhotoRecall_DocumentCompleted);
      // 
      // PhotoRecallActions
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this._webAutoPhotoRecall);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
      this.Name = "PhotoRecallActions";
      this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.PhotoRecallActions_FormClosed);
      this.Controls.SetChildIndex(this._LabelImage, 0);
      this.Controls.SetChildIndex(this._LabelInstructions, 0);
      this.Controls.SetChildIndex(this._ButtonClose, 0);
      this.Controls.SetChildIndex(this._TabControlActions, 0);
      this.Controls.SetChildIndex(this._webAutoPhotoRecall, 0);
      this._TabControlActions.ResumeLayout(false);
      this._TabPageStatus.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
      this.ResumeLayout(false);

    }

    /// <summary>The necessary designer variable.</summary>
    private IContainer components = null;
    /// <summary>The Web Browser used to display the photo recall page</summary>
    private WebBrowser _webAutoPhotoRecall;
  }
}
