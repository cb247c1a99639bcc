/*
 * An exception that carries a list of other exceptions, gathered at construction or added later
 * through Add, and keeps that list through runtime serialization under one shared key.
 */
#region using Directives
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Security.Permissions;
#endregion using Directives

namespace TelmeVan.Collections
	{
	[Serializable]
	public class ExceptionCollectionException : TelmeVanException
		{
		private readonly List<Exception> _list;

		#region Constructors
		public ExceptionCollectionException()
			{
			_list = new List<Exception>();
			}

		public ExceptionCollectionException(string message, IEnumerable<Exception> exceptionCollection) : base(message)
			{
			// The sequence is copied into a new list, so later changes to the caller's collection
			// don't reach this exception; a null sequence makes the List constructor throw.
			_list = new List<Exception>(exceptionCollection);
			}
		#endregion Constructors

		protected ExceptionCollectionException(SerializationInfo info, StreamingContext context) : base(info, context)
			{
			// Reads back the list that GetObjectData stored under the same key; a stored null
			// becomes an empty list so Add never meets null.
			_list = (List<Exception>)info.GetValue("ExceptionCollection", typeof(List<Exception>)) ?? new List<Exception>();
			}

		[SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
			{
			base.GetObjectData(info, context);
			info.AddValue("ExceptionCollection", _list);
			}

    #region Properties
    /// <summary>
    /// Returns the live list, not a copy, so exceptions added later show through it.
    /// </summary>
    public ICollection ExceptionCollection
			{
			get { return _list; }
			}
    #endregion Properties

    public void Add(Exception ex)
			{
			_list.Add(ex);
			}
		}
  }
