// Stand-in for the SOLO Server online-activation client (ConSoft.SOLOServer.Components.ClientServices)
// used by TelmeVan's ActivateOnline form. It stands in for a licence server, so it always refuses:
// every check and activation answers with a non-zero result code and no registration codes.
namespace ConSoft.SOLOServer.Components.ClientServices
{
    public static class ActivationResult
    {
        /// <summary>The result every call gives here: the activation server cannot be reached.</summary>
        public const int ServerUnavailable = 9999;
    }

    public class LicenseInfoCheck
    {
        public LicenseInfoCheck(int licenseId, string password, int productId)
        {
            ResultCode = ActivationResult.ServerUnavailable;
        }

        public int ResultCode { get; private set; }
        public int ProdOptionID { get { return 0; } }
    }

    public class ActivateLicense
    {
        public ActivateLicense(int licenseId, string password, int productId, int userCode1, int userCode2, int oldRegCode1, bool upgrade)
        {
            ResultCode = ActivationResult.ServerUnavailable;
        }

        public int ResultCode { get; private set; }
        public int RegCode1 { get { return 0; } }
        public int RegCode2 { get { return 0; } }
    }
}
