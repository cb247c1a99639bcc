/*
 * Pairs a command-status receiver with the local time it was wrapped, forwards each status reply
 * to it, and describes itself by that time.
 */
using System;

using TelmeVan;

using TelmeVan.Access.Common;

using TelmeVan.Access.Common.ReplyClasses;


namespace TelmeVan.Access.Common
{
	public class Wrapper_IMercuryCommandStatusReceiver
	{
		DateTime	_receivedAwaitingResponseDateTime	=	DateTime.MinValue;

		IMercuryCmdStatusReciever	_receiver			=	null;

		public	Wrapper_IMercuryCommandStatusReceiver(IMercuryCmdStatusReciever receiver)
		{
			_receiver								=	receiver											;
			_receivedAwaitingResponseDateTime		=	DateTime.Now										;
		}


		public	void			HandleStatus(SCPReplyCmndStatus status)
		{
			_receiver.SetCmdStatus(status);
		}

		public	DateTime		ReceivedAwaitingStatusDateTime
		{
			get{	return	_receivedAwaitingResponseDateTime;	}
		}


		[System.ComponentModel.Localizable(false)]
		public	string			Describe()
		{
			// The "/" in the pattern is the current culture's date separator, so the text can
			// differ between cultures.
			return
				_receivedAwaitingResponseDateTime.ToString("MM/dd/yyyy HH:mm:ss"	);
		}
	}
}
