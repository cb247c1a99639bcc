using System;
using System.Collections.Generic;
using System.Linq;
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

        [Fact]
        public void MainWindowOpensTheDashboardAsItsChildAndRunsAsADemo()
        {
            using (PremisysDataContextWrapper.UseMemoryContext())
            using (var main = new MainForm())
            {
                main.Show();
                var access = (ToolStripMenuItem)main.MainMenuStrip.Items[0];
                access.DropDownItems.Cast<ToolStripItem>().Last().PerformClick();
                access.DropDownItems.Cast<ToolStripItem>().Last().PerformClick();

                var dashboard = Assert.Single(main.MdiChildren);
                Assert.IsType<DashBoard>(dashboard);
                Assert.True(dashboard.Visible);
                Assert.Same(main, ((DashBoard)dashboard).AccessMethods);
                Assert.True(main.IsInDemo());
                dashboard.Close();
                main.Close();
            }
        }

        /// <summary>
        /// Each dialog shows the object's name, then reads the permissions from the system
        /// database: that fails here, so the dialog reports the load error and closes with Cancel.
        /// </summary>
        [Fact]
        public void PropertiesDialogsShowTheirObjectThenReportTheUnreadableDatabase()
        {
            var objects = new AccessBO[] { new Door { Name = "Front door" }, new ControlPoint { Name = "Siren" }, new MonitorPoint { Name = "Door contact" } };
            using (PremisysDataContextWrapper.UseMemoryContext())
            foreach (var bo in objects)
            {
                using (var dialog = bo.GetPropertiesDialog())
                {
                    var boxes = MessageBoxes.ClosedWhile(() => dialog.Show());

                    Assert.Equal(bo.Name, dialog.Text);
                    Assert.Equal(new[] { Constant.HeaderLoadError }, boxes);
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
