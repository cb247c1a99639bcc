/*
 * Shows or hides grid rows by testing each bound ResidentItemModel against a predicate. If
 * filtering fails, it reports the error and closes the owning dialog with Cancel.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Models;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI.CredentialCommands
{
    internal class DoorAndGroupFilter
    {
        private readonly Form _dialog;
        private readonly DataGridView _dataGridView;

        public DoorAndGroupFilter(Form dialog, DataGridView dataGridView)
        {
            _dialog = dialog;
            _dataGridView = dataGridView;
        }

        internal void FilterOnSearchTerms(string terms)
        {
            // Keeps a row when its Name or Type contains the terms, ignoring case under the
            // current culture.
            FilterDataGridView(vm => vm.Name.Contains(terms, StringComparison.CurrentCultureIgnoreCase)
                                     || vm.Type.Contains(terms, StringComparison.CurrentCultureIgnoreCase));
        }

        internal void FilterDataGridView(Predicate<ResidentItemModel> filter)
        {
            try
            {
                var currencyManager = (CurrencyManager)_dialog.BindingContext[_dataGridView.DataSource];
                // Binding is suspended while rows are hidden because WinForms refuses to hide the
                // row that is current in the CurrencyManager.
                currencyManager.SuspendBinding();
                foreach (DataGridViewRow row in _dataGridView.Rows)
                {
                    row.Visible = filter((ResidentItemModel) row.DataBoundItem);
                }
                currencyManager.ResumeBinding();
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);

                HandlePropertiesDialogError();
            }
        }

        private void HandlePropertiesDialogError()
        {
            MessageBox.Show(Constant.ExceptionFailUIProcessing, Constant.HeaderProcessingError, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            // Sets Cancel before closing so the owner's OK checks are skipped.
            _dialog.DialogResult = DialogResult.Cancel;
            _dialog.Close();
        }
    }
}
