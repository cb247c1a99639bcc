namespace TelmeVan.Premisys.Nde
{
    /// <summary>What a credential does at an NDE/Engage lock.</summary>
    public enum CardFunction
    {
        Normal,
        Freeze,
        Toggle,
        PassThrough,
        Lockdown,
        OneTimeUse,
        DeleteWithAlarm,
        UpdateFromServer,
        CtAuxUnlock,
        CtMainAuxUnlock,
        CtAuxToggle,
        CtMainAuxToggle,
        CtMainAuxPassThru,
    }
}
