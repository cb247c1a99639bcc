/*
 * Flags for two modules, badging and site, each with Query, Add, Update and Delete switches,
 * serialized as data contracts. The constructor builds both module objects and sets every flag to
 * false, so a new PwPrograms starts with all eight flags off. The outer class exposes the modules
 * through Badging and Site, which callers can replace, including with null.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
	/// <summary>
	/// Program Data Contract
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
	public class PwPrograms
	{
        #region Fields

        private BadgeModule mBadgeModule;
        private SiteModule mSiteModule;

        #endregion

		#region Constructors

        /// <summary>
        /// The false assignments only repeat the bool defaults; the constructor's real effect is
        /// that Badging and Site are non-null. The data contract serializer does not run
        /// constructors when deserializing, so a received PwPrograms has null modules if the
        /// message leaves them out.
        /// </summary>
        public PwPrograms()
        {
            mBadgeModule = new BadgeModule();
            mBadgeModule.Query = false;
            mBadgeModule.Add = false;
            mBadgeModule.Update = false;
            mBadgeModule.Delete = false;

            mSiteModule = new SiteModule();
            mSiteModule.Query = false;
            mSiteModule.Add = false;
            mSiteModule.Update = false;
            mSiteModule.Delete = false;
        }

		#endregion

		#region Properties

        /// <summary>
        /// No Order is given, so members serialize alphabetically: Badging before Site, and in each
        /// module Add, Delete, Query, Update.
        /// </summary>
        [DataMember]
        public BadgeModule Badging
        {
            get { return mBadgeModule; }
            set { mBadgeModule = value; }
        }

        [DataMember]
        public SiteModule Site
        {
            get { return mSiteModule; }
            set { mSiteModule = value; }
        }

        [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
        public class BadgeModule
        {
            private bool mbQuery;
            private bool mbAdd;
            private bool mbUpdate;
            private bool mbDelete;

            [DataMember]
            public bool Query
            {
                get { return mbQuery; }
                set { mbQuery = value; }
            }

            [DataMember]
            public bool Add
            {
                get { return mbAdd; }
                set { mbAdd = value; }
            }

            [DataMember]
            public bool Update
            {
                get { return mbUpdate; }
                set { mbUpdate = value; }
            }

            [DataMember]
            public bool Delete
            {
                get { return mbDelete; }
                set { mbDelete = value; }
            }
        }

        /// <summary>
        /// SiteModule has the same shape as BadgeModule but is a separate contract type, so either
        /// can change without altering the other's wire format.
        /// </summary>
        [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
        public class SiteModule
        {
            private bool mbQuery;
            private bool mbAdd;
            private bool mbUpdate;
            private bool mbDelete;

            [DataMember]
            public bool Query
            {
                get { return mbQuery; }
                set { mbQuery = value; }
            }

            [DataMember]
            public bool Add
            {
                get { return mbAdd; }
                set { mbAdd = value; }
            }

            [DataMember]
            public bool Update
            {
                get { return mbUpdate; }
                set { mbUpdate = value; }
            }

            [DataMember]
            public bool Delete
            {
                get { return mbDelete; }
                set { mbDelete = value; }
            }
        }
		#endregion

		#region Methods

		#endregion
	}


}
