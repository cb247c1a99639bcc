/*
 * Provides shared string helpers: joining a collection with a delimiter, and formatting with
 * String.Format while turning any formatting exception into a fallback string. Defaults for the
 * delimiter and the failure prefix are set in the constructor and can be changed per instance. The
 * shorter overloads feed those instance values into the full ones.
 */
using System;
using System.Collections;
using System.ComponentModel;

namespace TelmeVan.Text
{
    public class TextHelper
    {
		#region Constructor
		public TextHelper()
		{
			#region set default member properties
			this.Delimeter = DefaultDelimeter;
			this.FailedSafeFormatPrefixMessage = DefaultFailedSafeFormatPrefixMessage;
			#endregion
        }
		#endregion
		
		#region Delimeter
		public string Delimeter { get; set; }
        private const string DefaultDelimeter = ",";
		#endregion
		
		#region FailedSafeFormatPrefixMessage
		public string FailedSafeFormatPrefixMessage { get; set; }
        private const string DefaultFailedSafeFormatPrefixMessage = "Could not format arguments for: ";
		#endregion
		
		#region Instance
		public static readonly TextHelper Instance = Embedded.Instance;

		private class Embedded
		{
			internal static readonly TextHelper Instance = new TextHelper();
		}
		#endregion
        /// <summary>
        /// An explicit delimiter wins. A null one falls back to the instance's Delimeter, and then
        /// to ",". A null collection returns an empty string.
        /// </summary>
        public string Delimit(ICollection objectsToString,[Localizable(false)] string delimeter)
        {
            if (objectsToString == null)
            {
                return string.Empty;/* returns an empty string */
            }

            if (delimeter == null)
            {
                delimeter = this.Delimeter;/*use the member default */
                if (delimeter == null)
                {
                    delimeter = DefaultDelimeter;
                }
            }

            /*setup*/
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            foreach(object obj in objectsToString)
            {
                // A separator is added only once the builder has text. Leading null or empty items
                // therefore add no separator: [null, "a", "b"] gives "a,b".
                if (sb.Length > 0)
                {
                    sb.Append(delimeter);
                }

                if(obj != null)
                {
                    sb.Append(obj.ToString());
                }
                else
                {
                    sb.Append(string.Empty);
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Passing a null Delimeter here still ends at "," through the fallback in the full
        /// overload.
        /// </summary>
        public string Delimit(ICollection objectsToString)
        {
            return this.Delimit(objectsToString, this.Delimeter);
        }
        public string SafeFormat(string failedFormatPrefixMessage, string format, params object[] args)
        {
            try
            {
                // String.Format throws for a malformed format or a null format string. Every such
                // exception is caught below.
                return String.Format(format, args);
            }
            catch
            {
                if (failedFormatPrefixMessage != null)
                {
                    // The unformatted template is returned, not the arguments. For example, "{0"
                    // gives "Could not format arguments for: {0" with the default prefix.
                    return failedFormatPrefixMessage + format;
                }
                else
                {
                    return format;
                }
            }
        }

        public string SafeFormat(string format, params object[] args)
        {
           
            // Uses this instance's prefix. Setting FailedSafeFormatPrefixMessage to null makes
            // failures return the bare format.
            return this.SafeFormat(this.FailedSafeFormatPrefixMessage, format, args);
        }
    }
}
