/*
 * Wraps the delegate that runs a panel status request asynchronously, so that collecting its
 * result never throws: EndInvoke returns the result list, and any failure is traced and kept in
 * Error.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Resources;

using TelmeVan.Common.ObjectModel;
using TelmeVan.Common.Security;
using TelmeVan.Extensions;

using TelmeVan.Access.ObjectModel.Objects;

using TelmeVan.Common;
using System.ServiceModel;
using TelmeVan.Access.Common.Entities;
using System.Runtime.CompilerServices;
using TelmeVan.Access.Common.StagingRestoreConversion;

namespace TelmeVan.Access.Common
{
	[Serializable]
	public class PanelStatusResultsAsyncState
	{
		private ListObjectSignatureHandler _asyncHandler;
		private Exception _exEndInvokeError;
		public Exception Error
		{
			get
			{
				return _exEndInvokeError;
			}
		}

		public PanelStatusResultsAsyncState(ListObjectSignatureHandler asyncHandler)
		{
			_asyncHandler = asyncHandler;
			_exEndInvokeError = null;
		}

		[Localizable(false)]
		public List<PanelStatusResult> EndInvoke(IAsyncResult result)
		{
			List<PanelStatusResult> objs = new List<PanelStatusResult>();

			try
			{
				// If EndInvoke or the cast throws, the empty list created above is returned
				// instead, so an empty result alone does not mean failure; check Error.
				objs = (List<PanelStatusResult>)_asyncHandler.EndInvoke(result);
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				_exEndInvokeError = ex;
			}

			return objs;
		}
	}
}
