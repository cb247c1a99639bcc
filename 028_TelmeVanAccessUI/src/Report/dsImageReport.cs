using System;
using System.ComponentModel;
using System.Data;

namespace TelmeVan.Report.GenericReportBuilder
{
    /// <summary>
    /// The report builder's image data set, which the properties dialogs place beside their
    /// image pickers; none of them reads a table of it.
    /// </summary>
    [Serializable]
    [DesignerCategory("code")]
    public class dsImageReport : DataSet
    {
        public dsImageReport()
        {
            DataSetName = "dsImageReport";
        }
    }
}
