/*
 * Pairs an SCP number with a transaction index and renders them as two text lines, giving fixed
 * wording to the values -2 and -1. A factory fills both fields.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using TelmeVan;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common
{
    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_TRANINDEX
    {
        public short SCPNumber;                         // Numero di SCP
        public int TransactionIndex;                    // Contenuto degli indici per pointare nella lista degli eventi
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1305:SpecifyIFormatProvider", MessageId = "System.Int16.ToString", Justification = "System Resource Information :: Current Culture Specific"), System.ComponentModel.Localizable(false)]
        public override string ToString()
        {
            // For example, SCPNumber 5 with TransactionIndex -1 gives 'SCPID: 5', a newline,
            // 'Transaction Index: Disabled' and a final newline.
            StringBuilder tranIndex = new StringBuilder("SCPID: " + this.SCPNumber.ToString());
            tranIndex.AppendLine();

            switch (this.TransactionIndex)
            {
                case -2:
                    tranIndex.AppendLine("Transaction Index: Enabled From Last");
                    break;
                case -1:
                    tranIndex.AppendLine("Transaction Index: Disabled");
                    break;
                // Any other value, including other negatives such as -3, prints as its number in
                // the current culture.
                default:
                    tranIndex.AppendLine("Transaction Index: " + this.TransactionIndex.ToString());
                    break;
            }

            return tranIndex.ToString();
        }

        /// <summary>
        /// Creates a transaction index command for the specified panel.
        /// </summary>
        /// <param name="nPanelID">The panel ID.</param>
        /// <param name="nTransactionIndex">The transaction index.</param>
        /// <returns></returns>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:DoNotPassLiteralsAsLocalizedParameters", MessageId = "TelmeVan.Extensions.ExceptionExtensions.WriteToTrace(System.Exception)"), System.ComponentModel.Localizable(false)]
        public static MERC_CMD_TRANINDEX CreateTransIndex(short nPanelID, int nTransactionIndex)
        {
            MERC_CMD_TRANINDEX transIndex = new MERC_CMD_TRANINDEX();

            try
            {               
                transIndex.SCPNumber = nPanelID;
                transIndex.TransactionIndex = nTransactionIndex;
            }
            catch (Exception ex)
            {
                // The exception is only traced, not rethrown, so the caller still gets the struct
                // with whichever fields were already set.
                ex.WriteToTrace();
            }

            return transIndex;
        }
    }
}
