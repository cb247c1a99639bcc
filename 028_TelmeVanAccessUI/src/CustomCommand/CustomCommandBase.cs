/*
 * Serves as the base for UI commands that act on an access point. Subclasses override Execute,
 * call CheckPermission first, send controller commands through Asi with ResultHandler as the
 * callback, and leave failure display to the base. Message boxes go through Owner.Invoke when an
 * owner form is set, so results arriving on other threads are shown on the form's thread.
 */
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;
using System.Windows.Forms;
using System;

namespace TelmeVan.AccessUI.CustomCommand
{
    public abstract class CustomCommandBase : IDisposable
    {
        protected AsyncCallback ResultHandler;

        public CustomCommandBase()
        {
            // Created once here so that every asynchronous command a subclass sends reports back
            // to HandleCommandResult.
            this.ResultHandler = new AsyncCallback(this.HandleCommandResult);
        }

        #region Properties
        public AccessBO PointBO { get; set; }
        
        public IMainFormAccessMethods Methods { get; set; }

        public Form Owner { get; set; }

        protected IAsi Asi
        {
            // Read from Methods on each access, so Methods must be set first or this throws
            // NullReferenceException.
            get { return this.Methods.GetASI(); }
        }
        #endregion

        #region Methods
        public virtual void Execute()
        {
        }

        public virtual bool Execute<T>(T param)
        {
            return true;
        }

        protected virtual void HandleCommandResult(IAsyncResult cmdResult)
        {
            try
            {
                // AsyncState must be a MercuryCmdManagerAsyncState; a different type, or a failure
                // in EndInvoke, lands in the catch, which logs it and shows a generic error box
                // with no owner.
                MercuryCmdManagerAsyncState state = (MercuryCmdManagerAsyncState) cmdResult.AsyncState;
                MercuryCmdManager manager = state.EndInvoke(cmdResult);

                this.DetermineCommandSuccess(manager, state);
            }
            catch (Exception exc)
            {
                AppContext.One.ExHandler.Handle(exc);
                MessageBox.Show(Constant.CmdError, Constant.CmdResult, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        protected virtual void DetermineCommandSuccess(MercuryCmdManager manager, MercuryCmdManagerAsyncState state)
        {
            string status = string.Empty;

            // Success is silent; only a failure is shown, with the error message appended on a new
            // line when the state carries one.
            if (manager.Success)
            {
                status = Constant.CmdSuccess;
            }
            else
            {
                status = Constant.CmdFailed;

                if (state.Error != null)
                {
                    status += ("\n" + state.Error.Message);
                }
            }

            if (!manager.Success)
            {
                // Display our pretty status responses
                if (this.Owner != null)
                {
                    this.Owner.Invoke((MethodInvoker)delegate
                    {
                        MessageBox.Show(this.Owner, status, Constant.CmdResult, MessageBoxButtons.OK);
                    });
                }
                else
                {
                    MessageBox.Show(status, Constant.CmdResult, MessageBoxButtons.OK);
                }
            }
        }

        protected void FinalizeCommandExecution(bool retval)
        {
            // Shows the generic failure text when retval is false and nothing otherwise.
            if (!retval)
            {
                if (this.Owner != null)
                {
                    this.Owner.Invoke((MethodInvoker)delegate
                    {
                        MessageBox.Show(this.Owner, Constant.CmdFailed, Constant.CmdResult);
                    });
                }
                else
                {
                    MessageBox.Show(Constant.CmdFailed, Constant.CmdResult);
                }
            }
        }

        protected bool CheckPermission()
        {
            bool result = true;

            // Requires Modify permission on the point's security group, so PointBO must be set
            // before calling. On denial the user is told and false is returned, and callers then
            // skip the command.
            if (!GroupSecurity.UserHasObjectPermission(this.PointBO.MapGroupIdToSecurity, AccessPermissionType.Modify))
            {
                result = false;

                if (this.Owner != null)
                {
                    this.Owner.Invoke((MethodInvoker)delegate
                    {
                        MessageBox.Show(this.Owner, ResUI.AccessIsDeniedMessage, ResUI.AccessIsDeniedTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    });
                }
                else
                {
                    MessageBox.Show(ResUI.AccessIsDeniedMessage, ResUI.AccessIsDeniedTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }

            return result;
        }


        protected void ShowMessage(string message, string title)
        {
            // Unlike the other helpers this calls MessageBox.Show directly without Invoke, so with
            // an owner set it should be called on that form's thread.
            if (this.Owner != null)
            {
                MessageBox.Show(this.Owner, message, title);
            }
            else
            {
                MessageBox.Show(message, title);
            }
        }
        #endregion

        #region IDisposable Implementation
        public void Dispose()
        {
            // Only drops references; nothing is closed or released.
            this.PointBO = null;
            this.Methods = null;
            this.Owner = null;
        }
        #endregion
        
    }

}
