/*
 * Runs a rack action on a cabinet point from the UI. The constructor stores the owner form, the
 * point, the main-form methods, the transaction service client, the rack transaction code, the
 * user identity, the computer name and the unlock time. Execute checks permission, casts the point
 * to Cabinet, and passes all of these, plus the inherited Asi and ResultHandler, to the cabinet's
 * ExecuteRackAction.
 */
namespace TelmeVan.AccessUI.CustomCommand
{
    using System.Windows.Forms;
    using AccessUI.Objects;
    using Common.Security;
    using TelmeVan.Access.Common;
    using TelmeVan.Access.Common.Services;

    /// <summary>
    /// Command rack action
    /// </summary>
    public class CommandCabinetAction : CustomCommandBase
    {
        /// <summary>
        /// Transaction handling client
        /// </summary>
        private readonly ITransactionHandlingServices _transactionHandlingClient;

        /// <summary>
        /// TransCode
        /// </summary>
        private readonly RackTransCode _rackTransCode;

        private readonly IDIdentity _userIdentity;

        private readonly string _computerName;

        private readonly MomentaryUnlockTime _unlockTime;

        /// <summary>
        /// When the caller leaves unlockTime out, it is MomentaryUnlockTime.Default.
        /// </summary>
        public CommandCabinetAction(Form owner, AccessBO pointBo, IMainFormAccessMethods methods, ITransactionHandlingServices transactionHandlingClient, RackTransCode rackTransCode, IDIdentity userIdentity, string computerName, MomentaryUnlockTime unlockTime = MomentaryUnlockTime.Default)
            : base()
        {
            this.Owner = owner;
            this.PointBO = pointBo;
            this.Methods = methods;
            this._transactionHandlingClient = transactionHandlingClient;
            this._rackTransCode = rackTransCode;
            this._userIdentity = userIdentity;
            this._computerName = computerName;
            this._unlockTime = unlockTime;
        }

        /// <summary>
        /// Execute the command
        /// </summary>
        public override void Execute()
        {
            // If the permission check fails, nothing reaches the cabinet.
            if (this.CheckPermission() == false) return;
            // PointBO must be a Cabinet, because this direct cast throws InvalidCastException for
            // any other type rather than giving null.
            Cabinet cahbinet = (Cabinet)PointBO;
            cahbinet.ExecuteRackAction(this._transactionHandlingClient, this.Asi, this.Methods, this._rackTransCode, this.ResultHandler, this._userIdentity, this._computerName, this._unlockTime);
        }
    }
}
