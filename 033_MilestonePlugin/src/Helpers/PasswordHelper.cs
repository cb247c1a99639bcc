namespace MilestonePlugin.Helpers
{
    using System.Windows;
    using System.Windows.Controls;

    /// <summary>
    /// Password Helper class to support data binding for Password field.
    /// </summary>
    public static class PasswordHelper
    {
        /// <summary>
        /// Dependency Property to bind password
        /// </summary>
        public static readonly DependencyProperty BoundPassword = DependencyProperty.RegisterAttached("BoundPassword", typeof(string), typeof(PasswordHelper), new PropertyMetadata(string.Empty, OnBoundPasswordChanged));

        /// <summary>
        /// Dependency Property
        /// </summary>
        public static readonly DependencyProperty BindPassword = DependencyProperty.RegisterAttached("BindPassword", typeof(bool), typeof(PasswordHelper), new PropertyMetadata(false, OnBindPasswordChanged));

        /// <summary>
        /// Dependency Property
        /// </summary>
        private static readonly DependencyProperty UpdatingPassword = DependencyProperty.RegisterAttached("UpdatingPassword", typeof(bool), typeof(PasswordHelper), new PropertyMetadata(false));

        /// <summary>
        /// Binds bound password
        /// </summary>
        /// <param name="d"> Dependency object</param>
        /// <param name="e"> PropertyChangedEvent Argument </param>
        private static void OnBoundPasswordChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            // PRECON : d is PassordBox & password is not null
            PasswordBox box = d as PasswordBox;

            string password;
            if (d == null || !GetBindPassword(d))
            {
                return;
            }

            box.PasswordChanged -= HandlePasswordChanged;

            password = (string)e.NewValue;

            if (!GetUpdatingPassword(box))
            {
                box.Password = password;
            }

            box.PasswordChanged += HandlePasswordChanged;
        }

        /// <summary>
        /// Binds Password
        /// </summary>
        /// <param name="dp"> Dependency object</param>
        /// <param name="e"> PropertyChangedEvent Argument </param>
        private static void OnBindPasswordChanged(DependencyObject dp, DependencyPropertyChangedEventArgs e)
        {
            PasswordBox box = dp as PasswordBox;

            // PRECON: dp is a PasswordBox
            if (box == null)
            {
                return;
            }

            bool oldbindpassword;
            bool newBindPassword;

            oldbindpassword = (bool)e.OldValue;
            newBindPassword = (bool)e.NewValue;

            if (oldbindpassword)
            {
                box.PasswordChanged -= HandlePasswordChanged;
            }

            if (newBindPassword)
            {
                box.PasswordChanged += HandlePasswordChanged;
            }
        }

        /// <summary>
        /// Handle the password changed
        /// </summary>
        /// <param name="sender">Sender object</param>
        /// <param name="e">Event argument</param>
        private static void HandlePasswordChanged(object sender, RoutedEventArgs e)
        {
            PasswordBox box = sender as PasswordBox;

            // set a flag to indicate that we are updating the password
            SetUpdatingPassword(box, true);

            // Push the new password into the BoundPassword property
            SetBoundPassword(box, box.Password);
            SetUpdatingPassword(box, false);
        }

        /// <summary>
        /// Setter attached property BindPassword
        /// </summary>
        /// <param name="dp"> Depedency object</param>
        /// <param name="value"> Value to be set</param>
        public static void SetBindPassword(DependencyObject dp, bool value)
        {
            dp.SetValue(BindPassword, value);
        }

        /// <summary>
        /// Getter attached property BindPassword
        /// </summary>
        /// <param name="dp"> Depedency object</param>
        /// <returns> BindPasswordValue</returns>
        public static bool GetBindPassword(DependencyObject dp)
        {
            return (bool)dp.GetValue(BindPassword);
        }

        /// <summary>
        /// Getter attached property Password
        /// </summary>
        /// <param name="dp"> Depedency object</param>
        /// <returns> Password</returns>
        public static string GetBoundPassword(DependencyObject dp)
        {
            return (string)dp.GetValue(BoundPassword);
        }

        /// <summary>
        /// Setter attached property Password
        /// </summary>
        /// <param name="dp"> Depedency object</param>
        /// <param name="value"> Password to set</param>        
        public static void SetBoundPassword(DependencyObject dp, string value)
        {
            dp.SetValue(BoundPassword, value);
        }

        /// <summary>
        /// Getter of UpdatingPassword Dependency object
        /// </summary>
        /// <param name="dp"> Dependency object</param>
        /// <returns>UpdatingPassword Flag</returns>
        private static bool GetUpdatingPassword(DependencyObject dp)
        {
            return (bool)dp.GetValue(UpdatingPassword);
        }

        /// <summary>
        /// Setter of UpdatingPassword Dependency object
        /// </summary>
        /// <param name="dp"> Dependency object</param>
        /// <param name="value"> Updating Password flag to set</param>
        private static void SetUpdatingPassword(DependencyObject dp, bool value)
        {
            dp.SetValue(UpdatingPassword, value);
        }
    }
}
