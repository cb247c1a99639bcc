using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace TelmeVan.CustomValidation
{
    /// <summary>
    /// A validator of one control of a form, placed on the form as a component: it keeps its
    /// result in IsValid and shows its ErrorMessage beside the control while it is not valid.
    /// </summary>
    public abstract class BaseValidator : Component, ISupportInitialize
    {
        private static readonly List<BaseValidator> _validators = new List<BaseValidator>();
        private readonly ErrorProvider _errorProvider = new ErrorProvider();

        protected BaseValidator()
        {
            IsValid = true;
            lock (_validators) _validators.Add(this);
        }

        public Control ControlToValidate { get; set; }
        public string ErrorMessage { get; set; }
        public bool IsValid { get; set; }

        /// <summary>The icon shown beside the control while it is not valid.</summary>
        public System.Drawing.Icon Icon
        {
            get { return _errorProvider.Icon; }
            set { _errorProvider.Icon = value; }
        }

        /// <summary>The validators whose control is on the given form.</summary>
        internal static List<BaseValidator> ValidatorsOf(Form form)
        {
            lock (_validators)
                return _validators.Where(v => v.ControlToValidate != null && v.ControlToValidate.FindForm() == form).ToList();
        }

        public void Validate()
        {
            IsValid = EvaluateIsValid();
            _errorProvider.SetError(ControlToValidate, IsValid ? string.Empty : (ErrorMessage ?? string.Empty));
        }

        protected abstract bool EvaluateIsValid();

        // The designer brackets its property settings with these; the validator reads its settings when it validates.
        public void BeginInit() { }
        public void EndInit() { }

        protected override void Dispose(bool disposing)
        {
            lock (_validators) _validators.Remove(this);
            if (disposing) _errorProvider.Dispose();
            base.Dispose(disposing);
        }
    }

    /// <summary>Valid when its control's text is not empty.</summary>
    public class RequiredFieldValidator : BaseValidator
    {
        protected override bool EvaluateIsValid()
        {
            return ControlToValidate == null || ControlToValidate.Text.Trim().Length > 0;
        }
    }

    /// <summary>Validates every validator of its hosting form; valid when all of them are.</summary>
    public class FormValidator : Component, ISupportInitialize
    {
        public Form HostingForm { get; set; }
        public bool ValidateOnAccept { get; set; }
        public bool IsValid { get; private set; } = true;
        public event SummarizeEventHandler Summarize;

        public void Validate()
        {
            var failed = new List<BaseValidator>();
            foreach (var validator in BaseValidator.ValidatorsOf(HostingForm))
            {
                validator.Validate();
                if (!validator.IsValid) failed.Add(validator);
            }
            IsValid = failed.Count == 0;
            Summarize?.Invoke(this, new SummarizeEventArgs(failed.Select(v => v.ErrorMessage).ToList()));
        }

        // The designer brackets its property settings with these; the validator reads its settings when it validates.
        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>Valid as its Validating handlers say; valid when no handler is attached.</summary>
    public class CustomValidator : BaseValidator
    {
        public delegate void ValidatingEventHandler(object sender, ValidatingCancelEventArgs e);

        public event ValidatingEventHandler Validating;

        protected override bool EvaluateIsValid()
        {
            var e = new ValidatingCancelEventArgs(true, ControlToValidate);
            Validating?.Invoke(this, e);
            return e.Valid;
        }

        /// <summary>Handed to the Validating handlers, which clear Valid when the control's value fails.</summary>
        public class ValidatingCancelEventArgs : EventArgs
        {
            public ValidatingCancelEventArgs(bool valid, Control controlToValidate)
            {
                Valid = valid;
                ControlToValidate = controlToValidate;
            }

            public bool Valid { get; set; }
            public Control ControlToValidate { get; private set; }
        }
    }

    /// <summary>A validator that compares its control's text as a value of the data type Type.</summary>
    public abstract class BaseCompareValidator : BaseValidator
    {
        public ValidationDataType Type { get; set; } = ValidationDataType.String;
    }

    /// <summary>Valid when its control's text, read as Type, lies between MinimumValue and MaximumValue; an empty text is valid.</summary>
    public class RangeValidator : BaseCompareValidator
    {
        public string MinimumValue { get; set; }
        public string MaximumValue { get; set; }

        protected override bool EvaluateIsValid()
        {
            string text = ControlToValidate == null ? string.Empty : ControlToValidate.Text.Trim();
            if (text.Length == 0) return true;
            IComparable value = Parse(text);
            if (value == null) return false;
            return (string.IsNullOrEmpty(MinimumValue) || value.CompareTo(Parse(MinimumValue)) >= 0)
                && (string.IsNullOrEmpty(MaximumValue) || value.CompareTo(Parse(MaximumValue)) <= 0);
        }

        private IComparable Parse(string text)
        {
            switch (Type)
            {
                case ValidationDataType.Integer:
                    int i; return int.TryParse(text, out i) ? (IComparable)i : null;
                case ValidationDataType.Double:
                    double d; return double.TryParse(text, out d) ? (IComparable)d : null;
                case ValidationDataType.Currency:
                    decimal m; return decimal.TryParse(text, out m) ? (IComparable)m : null;
                case ValidationDataType.Date:
                    DateTime t; return DateTime.TryParse(text, out t) ? (IComparable)t : null;
                default:
                    return text;
            }
        }
    }

    /// <summary>The error messages of the validators that failed.</summary>
    public class SummarizeEventArgs : EventArgs
    {
        public SummarizeEventArgs(List<string> errorMessages) { ErrorMessages = errorMessages; }
        public List<string> ErrorMessages { get; private set; }
    }
}
