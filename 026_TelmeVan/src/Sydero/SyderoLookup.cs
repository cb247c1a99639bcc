/*
 * Maps each card function name shown to users to its CardFunction value, so a name picked in the
 * interface can be turned back into a function.
 */
using System.Collections.Generic;
using TelmeVan.Premisys.Nde;

namespace TelmeVan.Sydero 
{
    /// <summary> 
    /// Maps the displayed NDE card function names to card functions. 
    /// </summary> 
    public static class SyderoLookup
    {

        /// <summary>
        /// Keys are the TelmeVanResources strings read once, when the class is first initialized,
        /// and they are compared case-sensitively. If two resources share the same text, the type
        /// initializer throws, and a name that is not present makes the indexer throw
        /// KeyNotFoundException.
        /// </summary>
        public static readonly Dictionary<string, CardFunction> NdeFunctions =
            new Dictionary<string, CardFunction>
            {
                {TelmeVanResources.SyderoLookup_NdeFunctions_Normal, CardFunction.Normal},
                {TelmeVanResources.SyderoLookup_NdeFunctions_Freeze, CardFunction.Freeze},
                {TelmeVanResources.SyderoLookup_NdeFunctions_Toggle, CardFunction.Toggle},
                {TelmeVanResources.SyderoLookup_NdeFunctions_Pass_Through, CardFunction.PassThrough},
                {TelmeVanResources.SyderoLookup_NdeFunctions_Lockdown, CardFunction.Lockdown},
                {TelmeVanResources.SyderoLookup_NdeFunctions_One_Time_Use, CardFunction.OneTimeUse},
                {TelmeVanResources.SyderoLookup_NdeFunctions_Delete_With_Alarm, CardFunction.DeleteWithAlarm},
                {TelmeVanResources.SyderoLookup_NdeFunctions_Update_From_Server, CardFunction.UpdateFromServer},
                {TelmeVanResources.SyderoLookup_NdeFunctions_CtAuxUnlock, CardFunction.CtAuxUnlock},
                {TelmeVanResources.SyderoLookup_NdeFunctions_CtMainAuxUnlock, CardFunction.CtMainAuxUnlock},
                {TelmeVanResources.SyderoLookup_NdeFunctions_CtAuxToggle, CardFunction.CtAuxToggle},
                {TelmeVanResources.SyderoLookup_NdeFunctions_CtMainAuxToggle, CardFunction.CtMainAuxToggle},
                {TelmeVanResources.SyderoLookup_NdeFunctions_CtMainAuxPassThru, CardFunction.CtMainAuxPassThru},
            };
    }
}
