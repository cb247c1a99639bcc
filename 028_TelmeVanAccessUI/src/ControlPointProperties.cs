/*
 * Edits a control point's name, description, default pulse and output in a properties form. Both
 * constructors keep the control point as the base's access object and as a typed field, and point
 * the help provider at a culture-specific help file. LoadControls fills the text boxes,
 * LoadFilterableControls binds and preselects the output list, and GetControls writes the edited
 * values back to the control point. Every failure goes to the application exception handler, whose
 * result decides whether the exception is rethrown.
 */
#pragma warning disable 1591

using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.UI.Controls;
using TelmeVan.CustomValidation;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Security;

namespace TelmeVan.AccessUI
{
    public partial class ControlPointProperties : PropertiesBase
    {
        #region Construction/Destruction

        [Localizable(false)]
        public ControlPointProperties(ControlPoint controlPoint)
        {
            InitializeComponent();
            _AccessObject = controlPoint;
            _controlPoint = controlPoint;
            // The path is built from the running culture, so en-US gives <startup
            // path>\en-US\IDentiHelp.chm.
            helpProvider1.HelpNamespace = String.Format("{0}\\{1}\\{2}", Application.StartupPath,
            System.Threading.Thread.CurrentThread.CurrentUICulture.Name, "IDentiHelp.chm");
        }

        [Localizable(false)]
        public ControlPointProperties(ControlPoint controlPoint, bool isEditMode)
        {
            InitializeComponent();
            _AccessObject = controlPoint;
            _controlPoint = controlPoint;
            helpProvider1.HelpNamespace = String.Format("{0}\\{1}\\{2}", Application.StartupPath,
            System.Threading.Thread.CurrentThread.CurrentUICulture.Name, "IDentiHelp.chm");
            // Set after InitializeComponent, so the designer setup runs before the flag is stored
            // on the base.
            IsEditMode = isEditMode;
        }

        #endregion

        protected override void LoadControls()
        {
            try
            {
                _TextBoxName.Text = _controlPoint.Name;
                _TextBoxDescription.Text = _controlPoint.Description;
                _TextBoxDefaultPulse.Text = _controlPoint.DefaultPulse.ToString();
            }
            catch (IDDataException ex)
            {
                // A data exception goes to the handler as is; a true result rethrows it with its
                // stack kept.
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Other errors are traced, then wrapped in a load-failure exception, which is
                // thrown only if the handler returns true. Otherwise loading stops quietly with
                // some fields possibly unfilled.
                AccessUIException ex1 = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
                if (AppContext.One.ExHandler.Handle(ex1))
                    throw ex1;
            }
        }

        protected override void LoadFilterableControls()
        {
            try
            {
                // The full type name of Output is the key passed to the security filter below.
                string pointType = typeof(Output).ToString();

                DataSet ds = Lookup.GetAvailablePoints(_controlPoint.SCP_ID, 1, _controlPoint.Output_ID);

                // Only the first table of the lookup result is filtered and shown.
                DataView dataView = SecurityPermissionHelper.CreateFilteredView(ds.Tables[0], "Output_ID", pointType);

                // bind outputs to combo box
                _ComboBoxOutput.DisplayMember = "Name";
                // Display and value members are set before DataSource, so the binding uses them
                // when it is made.
                _ComboBoxOutput.ValueMember = "Output_ID";
                _ComboBoxOutput.DataSource = dataView;

                // select the item that the Control Point is using, but only
                // if there are items in the combo box
                if (_controlPoint.Output_ID != -1 && _ComboBoxOutput.Items.Count > 0)
                {
                    // Every item is checked, so if two rows share the id, the last one stays
                    // selected. An id above 32767 makes Convert.ToInt16 overflow, and that lands
                    // in the general catch.
                    foreach (DataRowView outDR in _ComboBoxOutput.Items)
                    {
                        if (Convert.ToInt16(outDR["Output_ID"]) == _controlPoint.Output_ID)
                            _ComboBoxOutput.SelectedItem = outDR;
                    }
                }
            }
            catch (IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException ex1 = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
                if (AppContext.One.ExHandler.Handle(ex1))
                    throw ex1;
            }
        }

        protected override void GetControls()
        {
            try
            {
                _controlPoint.Name = _TextBoxName.Text.Trim();
                _controlPoint.Description = _TextBoxDescription.Text.Trim();

                // With nothing selected, Output_ID becomes -1, the same "no output" value the
                // validator below rejects.
                if (_ComboBoxOutput.SelectedIndex != -1)
                {
                    DataRowView outDR = (DataRowView)_ComboBoxOutput.SelectedItem;
                    _controlPoint.Output_ID = Convert.ToInt16(outDR["Output_ID"]);
                }
                else
                {
                    _controlPoint.Output_ID = -1;
                }

                // Empty or non-numeric text throws here and is wrapped as a save failure. The
                // designer's 0–255 range check keeps valid entries within Int16.
                _controlPoint.DefaultPulse = Convert.ToInt16(_TextBoxDefaultPulse.Text.Trim());
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException ex1 = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, ex);
                if (AppContext.One.ExHandler.Handle(ex1))
                    throw ex1;
            }
        }

        #region control events

        #region Validation

        private void _CustomValidatorOutput_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                // check that an output is selected
                int outputId = -1;
                if (_ComboBoxOutput.SelectedIndex != -1)
                {
                    DataRowView outDR = (DataRowView)_ComboBoxOutput.SelectedItem;
                    outputId = Convert.ToInt16(outDR["Output_ID"]);
                }

                // The output is valid only when an item is selected and its Output_ID is not -1.
                e.Valid = true;
                if (outputId == -1)
                {
                    e.Valid = false;
                }
            }
            catch(Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                // After the handler runs, the dialog's own validation-error handling is called.
                HandleValidationDialogError();
            }
        }

        #endregion

        #endregion
    }
}

#pragma warning restore 1591
