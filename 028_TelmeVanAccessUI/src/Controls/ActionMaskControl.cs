/*
 * Turns a choice between two radio buttons, Set and Clear, into a mask value: 1 when Set is
 * checked, otherwise 0. The setter accepts any short, and the designer starts with Set checked.
 */
using System;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.Controls
{
    public partial class ActionMaskControl : ActionControlBase
    {
        #region Constants
        const short MASK_SET = 1;
        const short MASK_CLEAR = 0;
        #endregion

        #region Properties
        public short Mask
        {
            get
            {
                short iResponse = MASK_CLEAR;
                
                if (_RadioButtonSetMask.Checked)
                {
                    iResponse = MASK_SET;
                }
                else
                {
                    iResponse = MASK_CLEAR;
                }

                return iResponse;
            }

            set
            {
                // Convert.ToBoolean treats every nonzero short as true, so 5 checks Set and 0
                // checks Clear. Checking one button unchecks the other, because they share a
                // container.
                bool masked = Convert.ToBoolean(value);

                if (masked)
                {
                    _RadioButtonSetMask.Checked = true;
                }
                else
                {
                    _RadioButtonClearMask.Checked = true;
                }
            }
        }
        #endregion
    
        #region Public Methods
        public ActionMaskControl()
        {
            InitializeComponent();
        }
        #endregion
    

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

    } // End of ActionMaskControl class.
} // End of TelmeVan.AccessUI.Controls namespace.
