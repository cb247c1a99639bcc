/*
 * Holds one change-of-state door row as four values that the constructor sets once, and the
 * private setters leave no other way to change them.
 */
namespace TelmeVan.LookupTables
{
    public class ChangeOfStateDoorTable
    {
        /// <summary>
        /// valueId and transactionCode are adjacent int parameters, so swapping them at a call site
        /// still compiles.
        /// </summary>
        public ChangeOfStateDoorTable(
            int changeOfStateDoorId,
            int valueId,
            int transactionCode,
            string coSDoorDescription)
        {
            ChangeOfStateDoorId = changeOfStateDoorId;
            ValueId = valueId;
            TransactionCode = transactionCode;
            CoSDoorDescription = coSDoorDescription;
        }

        public int ChangeOfStateDoorId { get; private set; }
        public int ValueId { get; private set; }
        public int TransactionCode { get; private set; }
        public string CoSDoorDescription { get; private set; }
    }
}
