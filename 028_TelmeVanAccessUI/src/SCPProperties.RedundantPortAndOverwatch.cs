/*
 * Limits the redundant channel's communication-type list according to the controller type, and
 * enables the overwatch panel only while its checkbox is ticked. Both act on form controls and on
 * _controller, which this partial class shares.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.BusinessObject;
using TelmeVan.Controls;
using TelmeVan.DataObjects;
using TelmeVan.LookupTables;
using TelmeVan.Printing;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.WcfClient.AccessAdmin;
using MercuryAuthenticationTemplate = TelmeVan.WcfClient.AccessAdmin.MercuryAuthenticationTemplate;
using YesNoAdmin = TelmeVan.WcfClient.AccessAdmin.YesNoAdmin;

namespace TelmeVan.AccessUI
{
    public partial class SCPProperties : PropertiesBase
    {
        private void FilterRedundantPortChannelTypes(ScpType controllerType)
        {
            var types = LookupTable.CommType;

            if(controllerType == ScpType.Mx)
            {
                // An Mx controller may only use a network link for its redundant channel.
                types = LookupTable.CommType.Where(type => type.ID == (byte) CommunicationType.Network).ToArray();
            }
            else if(controllerType == ScpType.Scp22x || 
                    controllerType == ScpType.Sp || 
                    controllerType == ScpType.Turnstile)
            {
                // These types may use any listed type except NotSelected. All other controller
                // types keep the full table.
                types = LookupTable.CommType.Where(type => type.ID != (byte)CommunicationType.NotSelected).ToArray();
            }

            LookupTable.SetLookupTableToCombobox(_comboBoxAltCommType, types);
            // The stored value is set after the list is rebound, so the saved choice shows again.
            _comboBoxAltCommType.SelectedValue = _controller.RedundantChannel.CommTypeId;
        }


        private void _chbxOverwatch_CheckedChanged(object sender, EventArgs e)
        {
            // The panel follows the checkbox on every change.
            _pnlOverwatch.Enabled = _chbxOverwatch.Checked;
        }
    }
}
