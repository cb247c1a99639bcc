/*
 * User record with ID, description and e-mail, serialized as a data contract; with no Order given,
 * members are written alphabetically as Description, EMail, UserID.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
	/// <summary>
	/// User Data Contract
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
	public class PwUser
	{
        private string mUserID;
        private string mDescription;
        private string mEMail;

		[DataMember]
        public string UserID
		{
			get { return mUserID; }
			set { mUserID = value; }
		}

		[DataMember]
		public string Description
		{
			get { return mDescription; }
			set { mDescription = value; }
		}

        /// <summary>
        /// No EmitDefaultValue is set, so a null EMail is still written as a nil element.
        /// </summary>
        [DataMember]
        public string EMail
        {
            get { return mEMail; }
            set { mEMail = value; }
        }
    #region Fields

    #endregion

    #region Constructors

    #endregion

    #region Properties

    #endregion

    #region Methods

        #endregion
    }
}
