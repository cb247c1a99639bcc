using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.PropertiesDialogs;
using TelmeVan.Client;
using Xunit;

namespace TelmeVan.AccessUI.Tests
{
    /// <summary>
    /// The access module's windows under Xvfb, started as the client starts them: the settings
    /// store (the system database) cannot be reached here, so the context keeps its exception
    /// handler and logger and no settings. The reads that go through 026's data context wrapper
    /// use its in-memory context; the windows that read SQL Server directly stop there.
    /// </summary>
    [TestCaseOrderer("TelmeVan.AccessUI.Tests.DashboardLast", "TelmeVan.AccessUI.Tests")]
    public class AccessUiTests
    {
        static AccessUiTests()
        {
            try
            {
                TelmeVan.AppContext.One.Initialize();
            }
            catch (TelmeVan.Settings.AppSettingsInitializationException)
            {
            }
        }

        /// <summary>
        /// The client's own configuration file holds the settings store's LocalConfig section, so
        /// the store goes on to the system database it names (no SQL Server runs here).
        /// </summary>
        [Fact]
        public void ShippedConfigurationLeadsTheSettingsStoreToTheSystemDatabase()
        {
            var config = typeof(MainForm).Assembly.Location + ".config";

            var error = Assert.Throws<TelmeVan.Settings.AppSettingsInitializationException>(() => ((TelmeVan.AppContext)TelmeVan.AppContext.One).Initialize(config));

            Assert.StartsWith("AppSettings SQL initialization error for localhost;PremiSys;", error.Message);
        }

        /// <summary>
        /// A window of the Access menu that fails to open (Hardware Configuration reads the absent
        /// settings), clicked in the running program: the start handles the exception, the main
        /// window stays and its status line says what failed.
        /// </summary>
        [Fact]
        public void AccessMenuWindowThatFailsLeavesTheRunningMainWindowSayingWhy()
        {
            string status = null;

            RunClient(main => status = main.Status, "&Hardware Configuration");

            Assert.StartsWith("Object reference not set to an instance of an object", status);
        }

        /// <summary>
        /// Starts the client as its program does, clicks the items of its Access menu one after
        /// another and, while the main window is still open, hands it to <paramref name="whileOpen"/>;
        /// then closes it (again on each tick, should a child's closing have stopped it).
        /// </summary>
        private static void RunClient(Action<MainForm> whileOpen, params string[] clicks)
        {
            var step = 0;
            var earlier = Application.OpenForms.OfType<MainForm>().ToList();
            using (var timer = new Timer { Interval = 200 })
            {
                timer.Tick += (sender, e) =>
                {
                    var main = Application.OpenForms.OfType<MainForm>().Except(earlier).SingleOrDefault();
                    if (main == null)
                        return;
                    var access = (ToolStripMenuItem)main.MainMenuStrip.Items[0];
                    if (step < clicks.Length)
                    {
                        var text = clicks[step++];
                        access.ShowDropDown();
                        Click(access.DropDownItems.Cast<ToolStripItem>().Single(i => i.Text == text));
                        return;
                    }
                    if (step++ == clicks.Length)
                        whileOpen(main);
                    main.Close();
                };
                timer.Start();
                typeof(MainForm).Assembly.EntryPoint.Invoke(null, null);
            }
        }

        /// <summary>
        /// Clicks a menu item as the mouse does: the move, press and release messages are posted
        /// to its menu's window and reach it through the running message loop (Mono's XplatUI).
        /// </summary>
        private static void Click(ToolStripItem item)
        {
            var winforms = typeof(Control).Assembly;
            var msg = winforms.GetType("System.Windows.Forms.Msg");
            var post = winforms.GetType("System.Windows.Forms.XplatUI").GetMethod("PostMessage", BindingFlags.NonPublic | BindingFlags.Static, null, new[] { typeof(IntPtr), msg, typeof(IntPtr), typeof(IntPtr) }, null);
            var at = (IntPtr)((item.Bounds.Y + item.Bounds.Height / 2) << 16 | (item.Bounds.X + item.Bounds.Width / 2));
            foreach (var message in new[] { 0x200, 0x201, 0x202 }) // WM_MOUSEMOVE, WM_LBUTTONDOWN, WM_LBUTTONUP
                post.Invoke(null, new object[] { item.Owner.Handle, Enum.ToObject(msg, message), (IntPtr)(message == 0x201 ? 1 : 0), at });
        }

        /// <summary>A hardware configuration window that keeps itself once its base makes its handle.</summary>
        private class HalfBuiltConfigHW : ConfigHW
        {
            public static HalfBuiltConfigHW Last;

            protected override void OnHandleCreated(EventArgs e)
            {
                Last = this;
                base.OnHandleCreated(e);
            }

            public void DisposeAsTheFinalizerDoes()
            {
                Dispose(false);
            }
        }

        /// <summary>
        /// Hardware Configuration whose constructor fails (it reads the absent settings) leaves a
        /// half-built form, which the finalizer disposes: that must not throw, as an exception on
        /// the finalizer thread ends the program.
        /// </summary>
        [Fact]
        public void HardwareConfigurationThatFailsToOpenIsFinalizedQuietly()
        {
            Assert.Throws<NullReferenceException>(() => new HalfBuiltConfigHW());

            HalfBuiltConfigHW.Last.DisposeAsTheFinalizerDoes();
        }

        /// <summary>
        /// The dashboard opens once as the running main window's child, in the web browser that
        /// the main window hands it (its page's address then needs the absent settings).
        /// </summary>
        [Fact]
        public void MainWindowOpensTheDashboardAsItsChildAndRunsAsADemo()
        {
            MainForm host = null;
            Form[] children = null;
            Control[] controls = null;
            var demo = false;

            RunClient(main =>
            {
                host = main;
                children = main.MdiChildren;
                controls = children[0].Controls.Cast<Control>().ToArray();
                demo = main.IsInDemo();
            }, "&Dashboard", "&Dashboard");

            var dashboard = Assert.IsType<DashBoard>(Assert.Single(children));
            Assert.Same(host, dashboard.AccessMethods);
            Assert.IsType<WebBrowser>(Assert.Single(controls));
            Assert.True(demo);
        }

        /// <summary>
        /// The Access menu opens the transaction monitor as a child of the main window, once.
        /// </summary>
        [Fact]
        public void MainWindowOpensTheTransactionMonitor()
        {
            using (PremisysDataContextWrapper.UseMemoryContext())
            using (var main = new MainForm())
            {
                main.Show();
                var access = (ToolStripMenuItem)main.MainMenuStrip.Items[0];
                var item = access.DropDownItems.Cast<ToolStripItem>().Single(i => i.Text == "Monitor &Transactions");
                MessageBoxes.ClosedWhile(() =>
                {
                    item.PerformClick();
                    item.PerformClick();
                });

                Assert.IsType<MonitorTrans>(Assert.Single(main.MdiChildren));
                main.Close();
            }
        }

        /// <summary>
        /// The main window's image lists hold each icon of the Icon table at the index of its id
        /// (the index the hardware tree's nodes take), a blank where no icon has the id.
        /// </summary>
        [Fact]
        public void MainWindowImageListsHoldTheIconsAtTheirIds()
        {
            using (PremisysDataContextWrapper.UseMemoryContext())
            using (var main = new MainForm())
            using (var red = new System.Drawing.Bitmap(16, 16))
            using (var png = new System.IO.MemoryStream())
            {
                System.Drawing.Graphics.FromImage(red).Clear(System.Drawing.Color.Red);
                red.Save(png, System.Drawing.Imaging.ImageFormat.Png);
                var db = PremisysDataContextWrapper.DataContext;
                db.Icons.InsertOnSubmit(new Premisys.Icon { Icon_ID = 2, DBStore = true, IconImage = png.ToArray() });
                db.SubmitChanges();

                main.RefreshImageLists();

                var images = main.SmallImageList().Images;
                Assert.Equal(3, images.Count);
                Assert.Equal(System.Drawing.Color.Red.ToArgb(), ((System.Drawing.Bitmap)images[2]).GetPixel(8, 8).ToArgb());
                Assert.NotEqual(System.Drawing.Color.Red.ToArgb(), ((System.Drawing.Bitmap)images[0]).GetPixel(8, 8).ToArgb());
            }
        }

        /// <summary>
        /// Each dialog shows the object's name, then asks whether the object's namespace can have
        /// a default (an object whose namespace is not set is no single person input, whose SIO
        /// would be read first) from the system database: that fails here, so the dialog reports
        /// the load error and closes with Cancel.
        /// </summary>
        [Fact]
        public void PropertiesDialogsShowTheirObjectThenReportTheUnreadableDatabase()
        {
            var objects = new AccessBO[] { new Door { Name = "Front door" }, new ControlPoint { Name = "Siren" }, new MonitorPoint { Name = "Door contact" } };
            using (PremisysDataContextWrapper.UseMemoryContext())
            foreach (var bo in objects)
            {
                using (var dialog = bo.GetPropertiesDialog())
                using (var traced = new StringWriter())
                {
                    var listener = new TextWriterTraceListener(traced);
                    Trace.Listeners.Add(listener);
                    var boxes = MessageBoxes.ClosedWhile(() => dialog.Show());
                    Trace.Listeners.Remove(listener);

                    Assert.Equal(bo.Name, dialog.Text);
                    Assert.Equal(new[] { Constant.HeaderLoadError }, boxes);
                    Assert.Contains("NameSpace.CanDefault", traced.ToString());
                    Assert.DoesNotContain("InputPoint.Read", traced.ToString());
                    Assert.Equal(DialogResult.Cancel, dialog.DialogResult);
                    Assert.False(dialog.Visible);
                }
            }
        }

        [Fact]
        public void AlarmAcknowledgementAndDownloadDialogsOpen()
        {
            using (var acknowledge = new AcknowledgeAlarmDialog())
            using (var download = new DownloadDialog(new List<SCP>(), true))
            {
                var boxes = MessageBoxes.ClosedWhile(() =>
                {
                    acknowledge.Show();
                    download.Show();
                });

                Assert.Empty(boxes);
                Assert.True(acknowledge.Visible);
                Assert.True(download.Visible);
                Assert.Contains(acknowledge.Controls.Cast<Control>(), c => c.Visible);
            }
        }
    }
}
