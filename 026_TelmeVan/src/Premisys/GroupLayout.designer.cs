#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.GroupLayouts")]
	public class GroupLayout
	{
		
		private int _group_id;
		
		private int _layout_id;

		public GroupLayout()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_group_id", DbType="Int NOT NULL")]
		public int group_id
		{
			get
			{
				return this._group_id;
			}
			set
			{
				if ((this._group_id != value))
				{
					this._group_id = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_layout_id", DbType="Int NOT NULL")]
		public int layout_id
		{
			get
			{
				return this._layout_id;
			}
			set
			{
				if ((this._layout_id != value))
				{
					this._layout_id = value;
				}
			}
		}
	}
}
#pragma warning restore 1591
