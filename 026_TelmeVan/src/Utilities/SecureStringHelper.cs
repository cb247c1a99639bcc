using System;
using System.Runtime.InteropServices;
using System.Security;

namespace TelmeVan.Utilities
{
    public class SecureStringHelper
    {
        public static T DecryptSecureString<T>(SecureString secureString, Func<string, T> action)
        {
            var unmanagedString = IntPtr.Zero;
            var insecureString = string.Empty;

            // Get the handle for our string handled object, and then lock
            // it in place so .Net doesn't move it around
            var pinnedHandle = GCHandle.Alloc(insecureString, GCHandleType.Pinned);
            try
            {
                // Since we now have a pointer to unmanaged code, we can
                // use the native method to pull the conected value out of
                // our previously allocated string handle
                unmanagedString = Marshal.SecureStringToGlobalAllocUnicode(secureString);

                // Read inside our previously allocated string handle
                insecureString = Marshal.PtrToStringUni(unmanagedString);

                // Pass these back to the action delegate and allows the injected 
                // action to run as well as returning something
                return action(insecureString);
            }
            finally
            {
                // Null out our string handle, unlock it, and
                // then clear our unmanaged allocated space.
                insecureString = null;
                pinnedHandle.Free();
                Marshal.ZeroFreeGlobalAllocUnicode(unmanagedString);
            }
        }

        // Void version, doesn't return anything
        public static void DecryptSecureString(SecureString secureString, Action<string> action)
        {
            // Overload for the base method that uses int as the
            // delegates return type.  Wrap the delegate in the anon
            // method, call the base handler and return 0.
            DecryptSecureString(secureString, s =>
                                                  {
                                                      action(s);
                                                      return 0;
                                                  });
        }
    }
}
