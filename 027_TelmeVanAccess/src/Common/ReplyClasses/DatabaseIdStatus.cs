/*
 * Serializable record pairing a database id with a second short index, a name and a status code,
 * plus a status icon value that the constructor leaves at 0 until set.
 */
using System;

namespace TelmeVan.Access.Common.ReplyClasses
{
	[Serializable]
	public class DatabaseIdStatus
	{
		private short _DatabaseId;

		private short _MercuryIndex;

		private string _Name;

		private short _Status;

		private short _StatusIcon;

		public short DatabaseId
		{
			get
			{
				return _DatabaseId;
			}
			set
			{
				_DatabaseId = value;
			}
		}

		/// <summary>
		/// Has no setter, so it keeps the value given to the constructor.
		/// </summary>
		public short MercuryIndex
		{
			get
			{
				return _MercuryIndex;
			}
		}

		public string Name
		{
			get
			{
				return _Name;
			}
			set
			{
				_Name = value;
			}
		}

		public short Status
		{
			get
			{
				return _Status;
			}
			// Only code in the same assembly can change the status after construction.
			internal set
			{
				_Status = value;
			}
		}

		public short StatusIcon
		{
			get
			{
				return _StatusIcon;
			}
			set
			{
				_StatusIcon = value;
			}
		}

		public DatabaseIdStatus(short databaseId, short mercuryIndex, string name, short status)
		{
			_DatabaseId = databaseId;
			_MercuryIndex = mercuryIndex;
			_Name = name;
			_Status = status;
		}

		/// <summary>
		/// Returns the name, which is null if the constructor was given null.
		/// </summary>
		public override string ToString()
		{
			return _Name;
		}
	}
}
