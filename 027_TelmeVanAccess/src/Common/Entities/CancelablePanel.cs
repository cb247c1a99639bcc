/*
 * Mutable holder implementing ICancelable that pairs a panel ID with a reset-if-required flag and
 * a Cancel flag. All three are plain get/set properties without validation, defaulting to 0 and
 * false.
 */
using System;
using TelmeVan.Orchestration;

namespace TelmeVan.Access.Common.Entities
{
    public class CancelablePanel : ICancelable
    {
        private Int32 _nPanelID;
        private Boolean _bResetIfRequired;
        private Boolean _bCancel;

        public Int32 PanelID 
        { 
            get { return _nPanelID; } 
            set { _nPanelID = value; } 
        }

        public Boolean ResetIfRequired 
        { 
            get { return _bResetIfRequired; } 
            set { _bResetIfRequired = value; } 
        }

        public Boolean Cancel 
        { 
            get { return _bCancel; } 
            set { _bCancel = value; } 
        }
    }
}
