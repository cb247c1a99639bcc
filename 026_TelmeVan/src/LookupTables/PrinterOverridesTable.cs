/*
 * Holds one printer override row: an id, a printer model, a driver version, a description and an
 * override class name, each copied in by the constructor.
 */
namespace TelmeVan.LookupTables
{
    public class PrinterOverridesTable
    {
        /// <summary>
        /// The four strings follow the id in a fixed order and are not checked, so null or empty
        /// values pass straight into the properties.
        /// </summary>
        public PrinterOverridesTable(
            int printerOverridesId, 
            string printerModel, 
            string printerDriverVersion, 
            string description,
            string printerOverrideClass)
        {
            PrinterOverridesId = printerOverridesId;
            PrinterModel = printerModel;
            PrinterDriverVersion = printerDriverVersion;
            Description = description;
            PrinterOverrideClass = printerOverrideClass;
        }

        public int PrinterOverridesId { get; private set; }
        public string PrinterModel { get; private set; }
        public string PrinterDriverVersion { get; private set; }
        public string Description { get; private set; }
        public string PrinterOverrideClass { get; private set; }
    }
}
