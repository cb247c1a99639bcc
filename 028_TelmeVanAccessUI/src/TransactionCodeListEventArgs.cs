/*
 * Wraps a list of transaction code describers for the new-code-list event; the list is passed by
 * reference, so handlers see the sender's live list.
 */
using System;
using System.Collections.Generic;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
	[Serializable]
	public class TransactionCodeListEventArgs : EventArgs
	{
		private IList<TransactionCodeDescriber> _listTransCodes;

		public IList<TransactionCodeDescriber> TransactionCodes
		{
			get { return _listTransCodes; }
		}

		public TransactionCodeListEventArgs(IList<TransactionCodeDescriber> transCodesList)
		{
			_listTransCodes = transCodesList;
		}
	}
}
