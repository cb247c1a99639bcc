#pragma warning disable 1591

namespace TelmeVan.Cardholders
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Reflection;
	using System.Linq.Expressions;
	using System;


	[global::System.Data.Linq.Mapping.DatabaseAttribute(Name="CardHolders")]
    public class CardholdersDataContext : System.Data.Linq.DataContext, ICardholdersDataContext
	{
		
		private static System.Data.Linq.Mapping.MappingSource mappingSource = new AttributeMappingSource();

		public CardholdersDataContext() : 
				base(global::TelmeVan.Properties.Settings.Default.CardHoldersConnectionString, mappingSource)
		{
		}
		
		public CardholdersDataContext(string connection) : 
				base(connection, mappingSource)
		{
		}
		
		public CardholdersDataContext(System.Data.IDbConnection connection) : 
				base(connection, mappingSource)
		{
		}

		public CardholdersDataContext(string connection, MappingSource mappingSource) : 
				base(connection, mappingSource)
		{
		}

		public CardholdersDataContext(System.Data.IDbConnection connection, MappingSource mappingSource) : 
				base(connection, mappingSource)
		{
		}

		public System.Data.Linq.Table<_CardHolder> _CardHolders
		{
			get
			{
				return this.GetTable<_CardHolder>();
			}
		}

		public System.Data.Linq.Table<Automobile> Automobiles
		{
			get
			{
				return this.GetTable<Automobile>();
			}
		}

		public System.Data.Linq.Table<State> States
		{
			get
			{
				return this.GetTable<State>();
			}
		}

		public System.Data.Linq.Table<BadgeType> BadgeTypes
		{
			get
			{
				return this.GetTable<BadgeType>();
			}
		}

		public System.Data.Linq.Table<CardholderExt> CardholderExts
		{
			get
			{
				return this.GetTable<CardholderExt>();
			}
		}

		public System.Data.Linq.Table<CardholderKey> CardholderKeys
		{
			get
			{
				return this.GetTable<CardholderKey>();
			}
		}

		public System.Data.Linq.Table<Department> Departments
		{
			get
			{
				return this.GetTable<Department>();
			}
		}

		public System.Data.Linq.Table<Property> Properties
		{
			get
			{
				return this.GetTable<Property>();
			}
		}

		public System.Data.Linq.Table<Cardholder_Card> Cardholder_Cards
		{
			get
			{
				return this.GetTable<Cardholder_Card>();
			}
		}

		public System.Data.Linq.Table<Photo> Photos
		{
			get
			{
				return this.GetTable<Photo>();
			}
		}

		public System.Data.Linq.Table<Cardholder> Cardholders
		{
			get
			{
				return this.GetTable<Cardholder>();
			}
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID__CardHolderUpdate")]
		public int ID__CardHolderUpdate([global::System.Data.Linq.Mapping.ParameterAttribute(Name="Version", DbType="SmallInt")] System.Nullable<short> version)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), version);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_UserTable_NoCascade_FKCreate")]
		public int ID_UserTable_NoCascade_FKCreate([global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string fkTableName, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string fkFieldName, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string referenceTableName, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string referenceFieldName)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), fkTableName, fkFieldName, referenceTableName, referenceFieldName);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_AddUserTableForeignKey")]
		public int ID_AddUserTableForeignKey([global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string fkTableName, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string fkFieldName, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string referenceTableName, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string referenceFieldName)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), fkTableName, fkFieldName, referenceTableName, referenceFieldName);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_AddUserTableProperties")]
		public int ID_AddUserTableProperties([global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string tableName, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(25)")] string tableType)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName, tableType);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_AlterTableForConstraints")]
		public int ID_AlterTableForConstraints([global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string fkTableName, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string fkFieldName)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), fkTableName, fkFieldName);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_CreateMaxSequenceTrigger")]
		public int ID_CreateMaxSequenceTrigger([global::System.Data.Linq.Mapping.ParameterAttribute(Name="TableName", DbType="NVarChar(255)")] string tableName, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="FieldName", DbType="NVarChar(255)")] string fieldName)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName, fieldName);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_CreateReUseTrigger")]
		public int ID_CreateReUseTrigger([global::System.Data.Linq.Mapping.ParameterAttribute(Name="TableName", DbType="NVarChar(255)")] string tableName, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="FieldName", DbType="NVarChar(255)")] string fieldName)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName, fieldName);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_DBServerInfo")]
		public ISingleResult<ID_DBServerInfoResult> ID_DBServerInfo()
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())));
			return ((ISingleResult<ID_DBServerInfoResult>)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_DeleteMaxSequenceTrigger")]
		public int ID_DeleteMaxSequenceTrigger([global::System.Data.Linq.Mapping.ParameterAttribute(Name="TableName", DbType="NVarChar(255)")] string tableName, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="FieldName", DbType="NVarChar(255)")] string fieldName)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName, fieldName);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_DeleteReUseSequenceTrigger")]
		public int ID_DeleteReUseSequenceTrigger([global::System.Data.Linq.Mapping.ParameterAttribute(Name="TableName", DbType="NVarChar(255)")] string tableName, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="FieldName", DbType="NVarChar(255)")] string fieldName)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName, fieldName);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_DropUserLookUpTable")]
		public int ID_DropUserLookUpTable([global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string tableName, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string fkConstraintName, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string fkColumnName)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName, fkConstraintName, fkColumnName);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_DropUserRelatedTable")]
		public int ID_DropUserRelatedTable([global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string tableName, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string fkConstraintName)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName, fkConstraintName);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_GetUserTableProperties")]
		public ISingleResult<ID_GetUserTablePropertiesResult> ID_GetUserTableProperties([global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string tableName)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName);
			return ((ISingleResult<ID_GetUserTablePropertiesResult>)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_RemoveUserTableProperties")]
		public int ID_RemoveUserTableProperties([global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string tableName)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_SeqFieldMaxValue")]
		public int ID_SeqFieldMaxValue([global::System.Data.Linq.Mapping.ParameterAttribute(Name="TableName", DbType="NVarChar(255)")] string tableName, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="FieldName", DbType="NVarChar(255)")] string fieldName)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName, fieldName);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_CreateCardHolder")]
		public int ID_CreateCardHolder([global::System.Data.Linq.Mapping.ParameterAttribute(Name="FirstName", DbType="NVarChar(50)")] string firstName, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="LastName", DbType="NVarChar(50)")] string lastName, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="JobTitle", DbType="NVarChar(50)")] string jobTitle, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="Company", DbType="NVarChar(50)")] string company, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="CardNumber", DbType="BigInt")] System.Nullable<long> cardNumber, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="ExpDate", DbType="DateTime")] System.Nullable<System.DateTime> expDate, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="CardHolder_ID", DbType="BigInt")] ref System.Nullable<long> cardHolder_ID)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), firstName, lastName, jobTitle, company, cardNumber, expDate, cardHolder_ID);
			cardHolder_ID = ((System.Nullable<long>)(result.GetParameterValue(6)));
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_TSPrintFieldUpdate")]
		public int ID_TSPrintFieldUpdate([global::System.Data.Linq.Mapping.ParameterAttribute(Name="TableName", DbType="NVarChar(255)")] string tableName, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="FieldName", DbType="NVarChar(255)")] string fieldName, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="CardHolder_ID", DbType="NVarChar(255)")] string cardHolder_ID)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName, fieldName, cardHolder_ID);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_TSPrintFieldRead")]
		public int ID_TSPrintFieldRead([global::System.Data.Linq.Mapping.ParameterAttribute(Name="TableName", DbType="NVarChar(255)")] string tableName, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="FieldName", DbType="NVarChar(255)")] string fieldName, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="CardHolder_ID", DbType="NVarChar(255)")] string cardHolder_ID)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName, fieldName, cardHolder_ID);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_UpdateBlob")]
		public int ID_UpdateBlob([global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string tableName, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string fieldName, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="BigInt")] System.Nullable<long> cardholderId, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="Image")] System.Data.Linq.Binary newBlob, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="Int")] ref System.Nullable<int> originalSize, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="Int")] ref System.Nullable<int> newSize)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName, fieldName, cardholderId, newBlob, originalSize, newSize);
			originalSize = ((System.Nullable<int>)(result.GetParameterValue(4)));
			newSize = ((System.Nullable<int>)(result.GetParameterValue(5)));
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_DBFileInfo")]
		public ISingleResult<ID_DBFileInfoResult> ID_DBFileInfo()
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())));
			return ((ISingleResult<ID_DBFileInfoResult>)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_UserJournalCardholdersInsert")]
		public int ID_UserJournalCardholdersInsert([global::System.Data.Linq.Mapping.ParameterAttribute(Name="CardHolder_ID", DbType="BigInt")] System.Nullable<long> cardHolder_ID, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string User_Name, [global::System.Data.Linq.Mapping.ParameterAttribute(DbType="NVarChar(255)")] string Action_Type)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), cardHolder_ID, User_Name, Action_Type);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_CardHolderExtDFConstraintDelete")]
		public int ID_CardHolderExtDFConstraintDelete([global::System.Data.Linq.Mapping.ParameterAttribute(Name="FieldName", DbType="NVarChar(255)")] string fieldName)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), fieldName);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_TSPrintCardFieldUpdate")]
		public int ID_TSPrintCardFieldUpdate([global::System.Data.Linq.Mapping.ParameterAttribute(Name="TableName", DbType="NVarChar(255)")] string tableName, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="FieldName", DbType="NVarChar(255)")] string fieldName, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="CardHolder_ID", DbType="NVarChar(255)")] string cardHolder_ID, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="Card_ID", DbType="NVarChar(255)")] string card_ID)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), tableName, fieldName, cardHolder_ID, card_ID);
			return ((int)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_CardHoldersEnumeratePage")]
		public ISingleResult<ID_CardHoldersEnumeratePageResult> ID_CardHoldersEnumeratePage([global::System.Data.Linq.Mapping.ParameterAttribute(DbType="BigInt")] System.Nullable<long> firstCardNum)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), firstCardNum);
			return ((ISingleResult<ID_CardHoldersEnumeratePageResult>)(result.ReturnValue));
		}
		
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_DeleteCardHolder")]
		public int ID_DeleteCardHolder([global::System.Data.Linq.Mapping.ParameterAttribute(Name="CardHolder_ID", DbType="BigInt")] System.Nullable<long> cardHolder_ID, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="User_Name", DbType="NVarChar(50)")] string user_Name, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="Action_Type", DbType="NVarChar(255)")] string action_Type)
		{
			IExecuteResult result = this.ExecuteMethodCall(this, ((MethodInfo)(MethodInfo.GetCurrentMethod())), cardHolder_ID, user_Name, action_Type);
			return ((int)(result.ReturnValue));
		}

        #region ICardHoldersDataContext Members

        void ICardholdersDataContext.SubmitChanges()
        {
            this.SubmitChanges();
        }

        ITable<_CardHolder> ICardholdersDataContext._CardHolders
        {
            get { return this._CardHolders; }
        }

        ITable<Automobile> ICardholdersDataContext.Automobiles
        {
            get { return this.Automobiles; }
        }

        ITable<State> ICardholdersDataContext.States
        {
            get { return this.States; }
        }

        ITable<BadgeType> ICardholdersDataContext.BadgeTypes
        {
            get { return this.BadgeTypes; }
        }

        ITable<CardholderExt> ICardholdersDataContext.CardholderExts
        {
            get { return this.CardholderExts; }
        }

        ITable<CardholderKey> ICardholdersDataContext.CardholderKeys
        {
            get { return this.CardholderKeys; }
        }

        ITable<Department> ICardholdersDataContext.Departments
        {
            get { return this.Departments; }
        }

        ITable<Property> ICardholdersDataContext.Properties
        {
            get { return this.Properties; }
        }

        ITable<Cardholder_Card> ICardholdersDataContext.Cardholder_Cards
        {
            get { return this.Cardholder_Cards; }
        }

        ITable<Photo> ICardholdersDataContext.Photos
        {
            get { return this.Photos; }
        }

        ITable<Cardholder> ICardholdersDataContext.Cardholders
        {
            get { return this.Cardholders; }
        }

        ITable<TEntity> ICardholdersDataContext.GetTable<TEntity>()
        {
            return this.GetTable<TEntity>();
        }

        #endregion
    }


    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.[_CardHolder]")]
	public class _CardHolder
	{
		
		private System.Nullable<short> _Version;

        public _CardHolder ()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Version", DbType="SmallInt")]
		public System.Nullable<short> Version
		{
			get
			{
				return this._Version;
			}
			set
			{
				if ((this._Version != value))
				{
					this._Version = value;
				}
			}
		}
    }
}
#pragma warning restore 1591
