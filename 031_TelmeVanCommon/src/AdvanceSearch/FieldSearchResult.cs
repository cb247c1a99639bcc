/*
 * Holds one search hit: a cardholder id and the expression that matched, which ToString returns.
 */
using System;

namespace TelmeVan.Common.AdvanceSearch
{
	public class FieldSearchResult
	{
		public FieldSearchResult()
		{
			// An empty result starts with id -1 rather than 0.
			CardholderId = -1;
			MatchExpression = String.Empty;
		}

		public FieldSearchResult(long cardholderId, string matchExpression)
		{
			CardholderId = cardholderId;
			MatchExpression = matchExpression;
		}

		public long CardholderId { get; set; }

		public string MatchExpression { get; set; }

		public override string ToString()
		{
			return MatchExpression;
		}
	}
}
