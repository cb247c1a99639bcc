namespace TelmeVan.Licensing
{
    /// <summary>The licence file of the Exacq video integration (Exacq.lf).</summary>
    public class ExacqLicense : LicenseBase
    {
        public bool IsDemoMode()
        {
            return IsDemo;
        }
    }
}
