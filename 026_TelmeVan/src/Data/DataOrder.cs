using System;
using System.Collections;
using System.ComponentModel;

namespace TelmeVan.Data
{
    /// <summary>
    /// This is the structure that defines an ORDER BY element.
    /// </summary>
    [Serializable]
    struct OrderByElement
    {
        #region Member Variables
        private string m_sColumnName;
        private DataOrder.Order m_SortSequence;
        #endregion

        #region Properties
        public string ColumnName
        {
            set { m_sColumnName = value; }
            get { return m_sColumnName; }
        }

        public DataOrder.Order SortOrder
        {
            set { m_SortSequence = value; }
            get { return m_SortSequence; }
        }
        #endregion
    }

    /// <summary>
    /// This is the class that defines the SQL ORDER BY clause data structure.
    /// </summary>
    [Serializable]
    [Localizable(false)]
    public class DataOrder : CollectionBase
    {
        #region Enumerations
        public enum Order
        {
            Ascending,
            Descending
        }
        #endregion
        #region SQL Constants
        private const string SQL_ORDERBY = "ORDER BY";
        private const string SQL_ASCENDING = "ASC";
        private const string SQL_DESCENDING = "DESC";
        #endregion

        #region Member Variables
        private string m_sQuoteChar;
        #endregion

        #region Public Properties
        public string QuoteCharacter
        {
            set { m_sQuoteChar = value; }
            get { return m_sQuoteChar; }
        }

        public string OrderByStatement
        {
            get
            {
                // Message returned to calling procedure...
                string strMessage = string.Empty;
                // Set up the select statement if there are columns to select...
                if (InnerList.Count > 0)
                {
                    strMessage = "ORDER BY ";
                    // Create the column list first using a loop over the collection.
                    foreach (OrderByElement objOrder in this.InnerList)
                    {
                        strMessage += m_sQuoteChar + objOrder.ColumnName + m_sQuoteChar;
                        if (objOrder.SortOrder == Order.Ascending)
                        {
                            strMessage += " ASC";
                        }
                        else
                        {
                            strMessage += " DESC";
                        }
                        strMessage += ", ";
                    }
                    // Get rid of the trailing comma and space.
                    strMessage = strMessage.Substring(0, strMessage.Length - 2);
                }
                // Return message...
                return strMessage;
            }
        }
        #endregion

        #region Constructor
        /// <summary>
        /// This is the constructor for this class
        /// </summary>
        public DataOrder()
        {
            m_sQuoteChar = string.Empty;
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// This method adds a column to the collection.
        /// </summary>
        /// <param name="ColumnName">The name of the column to add with the default sort order of ascending.</param>
        public void Add(string ColumnName)
        {
            // Add a new element to the collection....
            OrderByElement Element = new OrderByElement();
            Element.ColumnName = ColumnName;
            Element.SortOrder = Order.Ascending;
            this.InnerList.Add(Element);
        }

        /// <summary>
        /// This method adds a column to the collection.
        /// </summary>
        /// <param name="ColumnName">The name of the column to add.</param>
        /// <param name="SortOrder">The sort order for the column.</param>
        public void Add(string ColumnName, Order SortOrder)
        {
            // Add a new element to the collection....
            OrderByElement Element = new OrderByElement();
            Element.ColumnName = ColumnName;
            Element.SortOrder = SortOrder;
            this.InnerList.Add(Element);
        }
        #endregion
    }
}
