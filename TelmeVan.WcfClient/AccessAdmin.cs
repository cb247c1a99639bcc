namespace TelmeVan.WcfClient.AccessAdmin
{
    // 028's SCPProperties names these two types of the access administration contract only in its using
    // aliases; no member of them is read.

    /// <summary>The authentication templates of a Mercury controller.</summary>
    public enum MercuryAuthenticationTemplate
    {
    }

    /// <summary>A yes/no answer of the access administration service.</summary>
    public enum YesNoAdmin
    {
    }
}
