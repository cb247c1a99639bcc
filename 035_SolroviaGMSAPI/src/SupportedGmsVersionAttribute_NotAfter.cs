/*
 * Assembly-only attribute that stores one version string from its constructor and returns it
 * unchanged through GmsVersion. By default it can be applied at most once per assembly.
 */
using System;

[AttributeUsage(AttributeTargets.Assembly, Inherited = false)]
public sealed class SupportedGmsVersionAttribute_NotAfter : System.Attribute
{
    private string m_gmsVersionNotAfter;

    // This is a positional argument
    public SupportedGmsVersionAttribute_NotAfter(string NotBefore)
    {
        this.m_gmsVersionNotAfter = NotBefore;
    }

    public string GmsVersion
    {
        get { return this.m_gmsVersionNotAfter; }
    }
}
