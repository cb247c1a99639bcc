using System;
using System.Runtime.Serialization;
using System.ComponentModel;

using TelmeVan.Text;

namespace TelmeVan
{
	[Serializable]
	public class StringArgs : EventArgs
	{
		string _s;

		public StringArgs(string s)
		{
			_s = s;
		}

		public string String
		{
			get { return _s; }
		}
	}


	[Serializable]
    public class TelmeVanException : System.ApplicationException 
	{
		/// <summary>
		/// GetObjectData and the serialization constructor both use this key, so it must stay the
		/// same text in both.
		/// </summary>
		private const string WAS_LOGGED = "WasLogged";

		private bool _WasLogged = false;

		public bool WasLogged { get { return _WasLogged; } set { _WasLogged = value; } }

		/// <summary>
		/// Initializes a new instance of the TelmevanException class
		/// </summary>
		public TelmeVanException()
		{

		}

		/// <summary>
		/// Initializes a new instance of the TelmevanException class
		/// with a specified error message.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		public TelmeVanException([Localizable(false)] string message)
			: base(message)
		{
		}

		/// <summary>
		/// Initializes a new instance of the TelmevanException class
		/// with the specified format and the specified inner exception.
		/// <seealso cref="System.String.Format(String, Object[])"/>
		/// </summary>
		/// <param name="format">The format message that describes the error.</param>
		/// <param name="args">Arguments required by the format.</param>
		public TelmeVanException(string format, params object[] args) : base(TextHelper.Instance.SafeFormat(format, args))
		{
		}
		

		/// <summary>
		/// Initializes a new instance of the TelmevanException class
		/// with a specified error message and a reference to the inner exception
		/// that is the cause of this exception.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		/// <param name="ex">The inner exception</param>
		public TelmeVanException(string message, Exception ex) : base(message, ex)
		{
			// A wrapper built from another TelmeVanException takes over its WasLogged flag. Any
			// other inner exception, or null, leaves the flag false. A call with a string and an
			// Exception binds here, not to the format overload.
			if(ex is TelmeVanException)
			{
				_WasLogged = ((TelmeVanException)ex).WasLogged;
			}
		}


		/// <summary>
		/// Initializes a new instance of the TelmevanException class
		/// with the specified format including inner exception.
		/// <seealso cref="System.String.Format(String, Object[])"/>
		/// </summary>
		/// <param name="innerException">The inner exception</param>
		/// <param name="format">The format message that describes the error.</param>
		/// <param name="args">Arguments required by the format.</param>
		public TelmeVanException(Exception innerException, string format, params object[] args)
			: base(TextHelper.Instance.SafeFormat(format, args), innerException)
		{
			// Same flag hand-over as the message-and-inner constructor, done after the base has
			// built the formatted message.
			if(innerException is TelmeVanException)
			{
				_WasLogged = ((TelmeVanException)innerException).WasLogged;
			}
		}

		/// <summary>
		/// Initializes a new instance of the TelmevanException class
		/// </summary>
		/// <param name="info">Holds the serialized object data</param>
		/// <param name="context">Serialize-in/Serialize-out object that specifies the source and destinated of a serialized stream</param>
		protected TelmeVanException(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// Throws if the stream holds no entry under WAS_LOGGED, so data written without the
			// flag cannot be read back.
			this._WasLogged = info.GetBoolean(WAS_LOGGED);
		}

		/// <summary>
		/// Serializes the class data
		/// </summary>
		/// <param name="info">Holds the serialized object data</param>
		/// <param name="context">Describes the destination and source of a stream</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue(WAS_LOGGED, this._WasLogged);

			// The base call adds the message, inner exception and stack data next to the flag.
			base.GetObjectData(info, context);
		}
	}
}
