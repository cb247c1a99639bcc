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

        // The names the access UI's card dialog uses for the functions above.
        Main = Normal,
        DeleteAndAlarm = DeleteWithAlarm,
        Aux_Latch = CtAuxUnlock,
        Aux_Momentary = CtMainAuxUnlock,
        Aux_Toggle = CtAuxToggle,
        Main_Aux_Toggle = CtMainAuxToggle,
        Main_Aux_Latch = CtMainAuxPassThru,
    }
}
