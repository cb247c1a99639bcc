namespace TelmeVan.Premisys
{
    /// <summary>
    /// The SioTypeFlag values of the signal generator boards, whose inputs keep the default
    /// ICVT. No table or code numbers them: they take the next free numbers after 0 (no flag).
    /// </summary>
    public static class SioTypeFlagValue
    {
        public const int Type_SignalGen8 = 1;
        public const int Type_SignalGen16 = 2;
        public const int Type_SignalGen32 = 3;
    }
}
