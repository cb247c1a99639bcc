/*
 * Shows live access transactions in a five-column grid with the newest row first. Load starts the
 * local ASI through TransactionDialogBase, and each transaction handed to the ReadTransaction
 * override becomes a new row 0.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common.ReplyClasses;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The transaction monitoring window: each transaction the access event service sends is
    /// added at the top of the grid.
    /// </summary>
    public class MonitorTrans : TransactionDialogBase
    {
        public MonitorTrans()
        {
            Name = "MonitorTrans";
            Text = "Monitor Transactions";
            FlexGrid.Columns.Add("Time", "Time");
            FlexGrid.Columns.Add("Source", "Source");
            FlexGrid.Columns.Add("Type", "Type");
            FlexGrid.Columns.Add("Description", "Description");
            FlexGrid.Columns.Add("Cardholder", "Cardholder");
            FlexGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            Load += (sender, e) => InitializeLocalASI();
        }

        protected override void ReadTransaction(SCPReplyTransaction transaction)
        {
            if (InvokeRequired)
            {
                // A transaction can arrive off the UI thread. BeginInvoke queues the same call on
                // the form's thread without blocking the sender, and there InvokeRequired is
                // false.
                BeginInvoke(new Action<SCPReplyTransaction>(ReadTransaction), transaction);
                return;
            }

            // The cells are given in the order the constructor added the columns.
            FlexGrid.Rows.Insert(0, transaction.LocalTransactionTime, transaction.SourceName,
                transaction.TypeDescription, transaction.TranCodeDescription, transaction.CardholderName);
        }
    }
}
