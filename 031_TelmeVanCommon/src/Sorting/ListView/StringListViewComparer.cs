/*
 * Compares two sub-item texts as strings. SetComparerComparee converts and stores both values in
 * fields, and Compare orders them with invariant-culture rules.
 */
using System;

namespace TelmeVan.Common.Sorting.ListView
{
    public class StringListViewComparer : ListViewComparerBase
    {
        private string _StringX = string.Empty;
        private string _StringY = string.Empty;

        public override bool SetComparerComparee(object x, object y)
        {
            try
            {
                // Convert.ToString returns an empty string for null, so a null value sorts the
                // same as empty text.
                _StringX = System.Convert.ToString(x);
                _StringY = System.Convert.ToString(y);
                return true;
            }
            catch
            {
                return false;
            }
        }

        public override int Compare()
        {
            // The culture-invariant comparison gives the same order on every machine, whatever the
            // current culture.
            return System.StringComparer.InvariantCulture.Compare(this._StringX, this._StringY);
        }
    }
}
