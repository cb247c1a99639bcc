using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using System.Threading;
using System.Web.Security;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Clients;
using TelmeVan.Common.Security;
using Xunit;

namespace TelmeVan.Access.Tests
{
    /// <summary>The actions dialogs' base: what the host hands it, its load and status sequence, and a command's round trip.</summary>
    [Collection("AccessServices")]
    public class ActionsBaseTests
    {
        private readonly AccessServicesFixture _services;

        public ActionsBaseTests(AccessServicesFixture services)
        {
            _services = services;
            _services.Host.AccessSystem.Reply = null;
        }

        /// <summary>
        /// Opened by the host, a dialog holds the host's access system interface and the master
        /// image list on its image label; loading sets the image, loads the controls and asks for
        /// the status, Update Status asks again, and closing stops the updates.
        /// </summary>
        [Fact]
        public void DialogTakesTheHostsInterfaceAndRunsItsStatusUpdatesFromLoadToClose()
        {
            var host = new Host();
            using (var images = new ImageList())
            using (var dialog = new TestDialog(host) { MasterImageList = images })
            {
                // Showing the form runs its load, so the image, controls and status-start steps
                // are already recorded when the asserts below run.
                dialog.Show();
                Assert.Same(host.Asi, dialog.Asi);
                Assert.Same(images, dialog.ImageLabel.ImageList);
                Assert.Equal(new[] { "image", "controls", "start" }, dialog.Calls);

                // The extra "start" in the later list comes from this click, and the trailing
                // "stop" comes from Close.
                dialog.UpdateStatusButton.PerformClick();
                dialog.Close();

                Assert.Equal(new[] { "image", "controls", "start", "start", "stop" }, dialog.Calls);
            }
        }

        /// <summary>
        /// A command sent with the dialog's result handler reaches the panel; while it runs the
        /// execute buttons and Close are disabled, and its result comes back to
        /// DetermineCommandSuccess with the buttons enabled again.
        /// </summary>
        [Fact]
        public void CommandResultComesBackThroughTheResultHandlerAndFreesTheButtons()
        {
            using (PremisysDataContextWrapper.UseMemoryContext())
            {
                var asm = new AccessSystemManagerClient(_services.Url("AccessSystemServices"));
                asm.Connect(true);
                try
                {
                    using (var dialog = new TestDialog(new Host()))
                    {
                        var before = _services.Host.AccessSystem.Commands.Count;
                        var manager = new MercuryCmdManager(asm);
                        manager.Add(new MercuryCmd(7, MercuryCfgCmnd.SetAcrModeControl308, new MERC_CMD_ACR_MODE { SCP_Number = 7, ACRNumber = 1, ACRMode = 2 }, "PANELHOST"));

                        // PrepareCommandExecution disables the buttons in _ExecuteButtons and
                        // Close; ExecuteButton is checked because the test dialog's constructor
                        // added it to that list.
                        dialog.Prepare();
                        Assert.False(dialog.ExecuteButton.Enabled);
                        Assert.False(dialog.CloseButton.Enabled);

                        dialog.Send(manager);

                        // The result arrives on another thread; a false return from the 10-second
                        // wait means the handler never called DetermineCommandSuccess.
                        Assert.True(dialog.ResultReceived.Wait(10000));
                        Assert.True(dialog.CommandSucceeded);
                        Assert.True(dialog.ExecuteButton.Enabled);
                        Assert.True(dialog.CloseButton.Enabled);
                        var received = _services.Host.AccessSystem.Commands.Skip(before).Single();
                        Assert.Equal(MercuryCfgCmnd.SetAcrModeControl308, received.CommandType);
                    }
                }
                finally
                {
                    // The disconnect sits in finally so a failed assert still releases the
                    // connection the next test class reuses.
                    asm.Disconnect(false);
                }
            }
        }

        private class TestDialog : ActionsBase
        {
            public readonly List<string> Calls = new List<string>();
            public readonly Button ExecuteButton = new Button();
            public readonly ManualResetEventSlim ResultReceived = new ManualResetEventSlim();
            public bool CommandSucceeded;

            public TestDialog(IMainFormAccessMethods methods) : base(methods)
            {
                _ExecuteButtons.Add(ExecuteButton);
            }

            public IAsi Asi => _Asi;
            public Label ImageLabel => _LabelImage;
            public Button UpdateStatusButton => _ButtonUpdateStatus;
            public Button CloseButton => _ButtonClose;

            public void Prepare() => PrepareCommandExecution();
            /// <summary>
            /// Hands the base's own _ResultHandler to the manager, so the result takes the same
            /// route as a real dialog's command.
            /// </summary>
            public void Send(MercuryCmdManager manager) => manager.SendCommandsGetResultsAsync(10000, _ResultHandler);

            protected override void SetActionImageIndex() => Calls.Add("image");
            protected override void LoadControls() => Calls.Add("controls");
            protected override void UpdateStatusStart() => Calls.Add("start");
            protected override void UpdateStatusStop() => Calls.Add("stop");

            /// <summary>
            /// Records the manager's outcome first and only then releases the waiting test thread,
            /// so the flag is set before the test reads it.
            /// </summary>
            protected override void DetermineCommandSuccess(MercuryCmdManager manager, MercuryCmdManagerAsyncState state)
            {
                CommandSucceeded = manager.Success;
                ResultReceived.Set();
            }
        }

        /// <summary>The host window's methods; its access system interface is a proxy that no call reaches.</summary>
        private class Host : IMainFormAccessMethods
        {
            /// <summary>
            /// The proxy's Invoke throws NotSupportedException, so the first test can compare this
            /// object by reference but any call through it would fail.
            /// </summary>
            public readonly IAsi Asi = (IAsi)new UnusedInterface().GetTransparentProxy();

            public RolePrincipal CurrentlyLoggedInUserPrincipal { get; set; }
            public IDIdentity CurrentlyLoggedInUserIdentity { get; set; }
            public ImageList LargeImageList() => null;
            public ImageList SmallImageList() => null;
            public void RefreshImageLists() { }
            public IAsi GetASI() => Asi;
            public IntPtr OpenCardholderInRunner(int screenDesignId, long cardholderId, bool enableNewButton) => IntPtr.Zero;
            public bool IsInDemo() => true;
            /// <summary>
            /// Reports that no form of the type is open and returns an empty list instead of null.
            /// </summary>
            public bool IsFormTypeOpen(Type formType, out List<Form> formInstance)
            {
                formInstance = new List<Form>();
                return false;
            }
        }

        private class UnusedInterface : RealProxy
        {
            public UnusedInterface() : base(typeof(IAsi)) { }
            public override IMessage Invoke(IMessage msg) => throw new NotSupportedException();
        }
    }
}
