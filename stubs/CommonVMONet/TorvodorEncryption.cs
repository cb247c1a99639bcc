// Stand-in for CommonVMONet.TorvodorEncryption of the vendor's CommonVMONet library, which decrypts
// the application-role password kept in the registry. The vendor's decryption is not to be had and
// is not rewritten: this stand-in decrypts nothing and always refuses.
using System;

namespace CommonVMONet
{
    public static class TorvodorEncryption
    {
        public static string DecryptAppRole(string sEncrypted)
        {
            throw new NotSupportedException("The application-role decryption of CommonVMONet is not available.");
        }
    }
}
