/*
 * Holds one LINQ to SQL result row of permissions for a node: a SmallInt NodeId and four NOT NULL
 * int values for view, delete, add and view-actions. Each value is filled into its Storage field.
 */
namespace TelmeVan.Premisys {

	public class ID_UserNamespacePermissionResult
	{
		private short _NodeId;
		
		private int _EffectiveView;
		
		private int _EffectiveDelete;
		
		private int _EffectiveAdd;
		
		private int _EffectiveViewActions;
		
		public ID_UserNamespacePermissionResult()
		{
		}
		
		/// <summary>
		/// NodeId is SmallInt NOT NULL, so it maps to short and an unset instance reads 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NodeId", DbType="SmallInt NOT NULL")]
		public short NodeId
		{
			get
			{
				return this._NodeId;
			}
			set
			{
				if ((this._NodeId != value))
				{
					this._NodeId = value;
				}
			}
		}
		
		/// <summary>
		/// The four Effective values are ints, not bools, and are held as read; the class does no
		/// combining, masking or range check on them.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EffectiveView", DbType="Int NOT NULL")]
		public int EffectiveView
		{
			get
			{
				return this._EffectiveView;
			}
			set
			{
				if ((this._EffectiveView != value))
				{
					this._EffectiveView = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EffectiveDelete", DbType="Int NOT NULL")]
		public int EffectiveDelete
		{
			get
			{
				return this._EffectiveDelete;
			}
			set
			{
				if ((this._EffectiveDelete != value))
				{
					this._EffectiveDelete = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EffectiveAdd", DbType="Int NOT NULL")]
		public int EffectiveAdd
		{
			get
			{
				return this._EffectiveAdd;
			}
			set
			{
				if ((this._EffectiveAdd != value))
				{
					this._EffectiveAdd = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EffectiveViewActions", DbType="Int NOT NULL")]
		public int EffectiveViewActions
		{
			get
			{
				return this._EffectiveViewActions;
			}
			set
			{
				if ((this._EffectiveViewActions != value))
				{
					this._EffectiveViewActions = value;
				}
			}
		}
	}
}
