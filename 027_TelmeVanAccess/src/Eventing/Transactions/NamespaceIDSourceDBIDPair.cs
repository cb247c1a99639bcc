namespace TelmeVan.Access.Eventing.Transactions
{
    using System;
    using System.ComponentModel;
    using TelmeVan.Access.Common.Services;

    /// <summary>
    /// A namespace and source database id pair; a transaction matches only when both ids are equal.
    /// </summary>
    [Serializable]
    public class NamespaceIDSourceDBIDPair : INamespaceIDSourceDBIDPair
    {
        #region Instance Initialization
        #region Constructors & Destructor
        /// <summary>
        /// Initializes a new instance of the <see cref="NamespaceIDSourceDBIDPair"/> class.
        /// </summary>
        public NamespaceIDSourceDBIDPair(short namespaceID, short sourceDBID)
        {
            this._namespaceID = namespaceID;
            this._sourceDBID = sourceDBID;
        }
        #endregion Constructors & Destructor
        #endregion Instance Initialization

        #region Instance Fields
        private short _namespaceID;
        private short _sourceDBID;
        #endregion Instance Fields

        #region Instance Properties
        /// <summary>
        /// <see cref="INamespaceIDSourceDBIDPair.NamespaceID"/>
        /// </summary>
        public short NamespaceID => this._namespaceID;

        /// <summary>
        /// <see cref="INamespaceIDSourceDBIDPair.SourceDBID"/>
        /// </summary>
        public short SourceDBID => this._sourceDBID;
        #endregion Instance Properties

        #region Instance Methods

        /// <summary>
        /// <see cref="INamespaceIDSourceDBIDPair.Matches"/>
        /// </summary>
        public bool Matches(IAccessTransactionFilterFields fields)
        {
            if (fields == null)
            {
                return false;
            }
            return (this.NamespaceID == fields.NamespaceID &&
                this.SourceDBID == fields.SourceDBID);
        }

        #region Object Overrides
        /// <summary>
        /// This returns a string containing a description of the pair.
        /// </summary>
        /// <returns>string</returns>
        [Localizable(false)]
        public override string ToString()
        {
            // Writes the form Parse reads back, for example namespace 5 and source 12 give
            // "(5,12)".
            return string.Format("({0},{1})", this.NamespaceID, this.SourceDBID);
        }

        /// <summary>
        /// This parses a string that should appear as <see cref="ToString"/> makes
        /// it, returning a corresponding <see cref="NamespaceIDSourceDBIDPair"/>.
        /// </summary>
        /// <param name="pairString">String that contains the pair values.</param>
        /// <returns>null if there is no match.</returns>
        [Localizable(false)]
        public static NamespaceIDSourceDBIDPair Parse(string pairString)
        {
            // "(,)" is shorter than any valid form, so strings under 3 characters cannot hold two
            // numbers.
            if (pairString == null || pairString.Length < 3)
            {
                return null;
            }
            // Every parenthesis is removed wherever it appears, so "5,12" and "((5),12)" parse the
            // same as "(5,12)".
            pairString = pairString.Replace("(", string.Empty).Replace(")", string.Empty);
            string[] s = pairString.Split(',');
            if (s.Length != 2)
            {
                return null;
            }
            // Non-numeric or out-of-range parts, such as "40000", end in null instead of an
            // exception.
            try
            {
                return new NamespaceIDSourceDBIDPair(
                short.Parse(s[0]), short.Parse(s[1]));
            }
            catch
            {
                return null;
            }
        }
        #endregion Object Overrides
        #endregion Instance Methods
    }
}
