// Stand-in for the SecurePasswordTextBox control, which no registry here serves: a masked text box that
// hands what is typed out as a SecureString (SecureText) and as characters (CharacterData),
// as AuthenticateUser and AddNotesToAlarm read it.
using System;
using System.Runtime.InteropServices;
using System.Security;
using System.Windows.Forms;

namespace SecurePasswordTextBox
{
    public class SecureTextBox : TextBox
    {
        public SecureTextBox()
        {
            UseSystemPasswordChar = true;
        }

        /// <summary>The typed text as a read-only secure string; setting it puts its characters in the box.</summary>
        public SecureString SecureText
        {
            get
            {
                var secure = new SecureString();
                foreach (char c in Text)
                    secure.AppendChar(c);
                secure.MakeReadOnly();
                return secure;
            }
            set
            {
                if (value == null || value.Length == 0)
                {
                    Text = string.Empty;
                    return;
                }
                IntPtr ptr = Marshal.SecureStringToGlobalAllocUnicode(value);
                try
                {
                    Text = Marshal.PtrToStringUni(ptr, value.Length);
                }
                finally
                {
                    Marshal.ZeroFreeGlobalAllocUnicode(ptr);
                }
            }
        }

        /// <summary>The typed characters.</summary>
        public char[] CharacterData => Text.ToCharArray();
    }
}
