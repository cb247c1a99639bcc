using System;
using System.Collections.Generic;
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.AccessUI.CustomCommand;
using TelmeVan.AccessUI.Objects.Global;

namespace TelmeVan.AccessUI.Actions.Global
{
    /// <summary>
    /// Actions dialog of a control point group: turns every control point of the group on or off,
    /// or pulses them once or repeatedly, on all their controllers at once. The group has no
    /// status of its own, so the status tab is removed.
    /// </summary>
    [System.ComponentModel.Localizable(false)]
    public class ControlPointGlobalActions : ControlPointActions
    {
        private ControlPointGlobal _controlPointGlobal;

        public ControlPointGlobalActions(ControlPointGlobal controlPointGlobal, IMainFormAccessMethods methods)
            : base(methods)
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ControlPointGlobalActions));
            resources.ApplyResources(this, "$this");
            Name = "ControlPointGlobalActions";

            _controlPointGlobal = controlPointGlobal;
            _ExecuteButtons.Add(_actionControlPoint.ButtonExecute);
            _TabControlActions.TabPages.Remove(_TabPageStatus);
            _actionControlPoint.ButtonExecute.Click += _ButtonExecute_Click;
            // A group has no single output to show.
            _labelOutput.Visible = false;
            _labelOutputControlPoint.Visible = false;
        }

        protected override void SetActionImageIndex()
        {
            _LabelImage.ImageIndex = _controlPointGlobal.DefaultIcon;
        }

        protected override void LoadControls()
        {
            try
            {
                PopulateControls(_controlPointGlobal.Name);
            }
            catch (TelmeVan.Data.IDDataException exIDData)
            {
                if (AppContext.One.ExHandler.Handle(exIDData)) throw;
            }
        }

        /// <summary>
        /// Logs the user action for every point of the group and sends the command; a repeated
        /// pulse is logged as a pulse, as for a single control point.
        /// </summary>
        protected override bool Execute()
        {
            Dictionary<short, List<short>> pointsToAffect = CustomCommandHelper.GetControllerControlPointsToAffect(_controlPointGlobal);
            short command = _actionControlPoint.Command;
            int onTime = 0, offTime = 0, repeat = 0;
            ControlPointGroupOverrideTransCode transCode;

            switch (command)
            {
                case Constant.ControlPointCommandOff:
                    transCode = ControlPointGroupOverrideTransCode.TurnOff;
                    break;
                case Constant.ControlPointCommandOn:
                    transCode = ControlPointGroupOverrideTransCode.TurnOn;
                    break;
                case Constant.ControlPointCommandPulse:
                    transCode = ControlPointGroupOverrideTransCode.Pulse;
                    onTime = _actionControlPoint.OnTime;
                    break;
                case Constant.ControlPointCommandRepeat:
                    transCode = ControlPointGroupOverrideTransCode.Pulse;
                    onTime = _actionControlPoint.OnTime;
                    offTime = _actionControlPoint.OffTime;
                    repeat = _actionControlPoint.Repeat;
                    break;
                default:
                    return false;
            }

            AccessBO.SendUserActionTransaction(pointsToAffect, (short)transCode, MercurySCPTransSrcType.SCP_TRANSACTION_SRC_CONTROL_POINT);
            return _Asi.ControlPointGlobalModeSetCommand(pointsToAffect, (ControlPointCommands)command, onTime, offTime, repeat, _ResultHandler);
        }

        protected override AccessHardwareStatusFilterSpec BuildHardwareStatusRequestFilter()
        {
            var filter = new AccessHardwareStatusFilterSpec();
            filter.AddPanelID(-1); // a group asks no single controller
            return filter;
        }

        /// <summary>
        /// Empty: a group's status is not requested (its status tab is removed).
        /// </summary>
        protected override void IssueHardwareStatusRequest()
        {
        }
    }
}
