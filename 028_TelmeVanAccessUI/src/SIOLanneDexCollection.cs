/*
 * Holds the SIO boards under one node, taken from Nodes rows whose Parent_UI_ID names this
 * collection's type. The status report type is set to LanneDex after reading.
 */
using System;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Data;
using Constant = TelmeVan.Access.Common.Constant;

namespace TelmeVan.AccessUI
{
	public class SIOLanneDexCollection : SIOCollection
	{
		public SIOLanneDexCollection(LinkNode nodeCurrent, int maxIndex)
			: base(nodeCurrent, maxIndex)
		{
			Read();
			_ReportType = StatusReportType.LanneDex;
		}

		public SIOLanneDexCollection(LinkNode parent)
			: base(parent)
		{
			Read();
			// After Read, a timestamp still equal to the default start time is taken to mean no
			// record exists, so Create writes one.
			if (Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
			{
				Create();
			}
			_ReportType = StatusReportType.LanneDex;
		}

		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			using (var dataContext =
				new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				var sioNodes = (
					from s in dataContext.Nodes
					where (s.Parent_UI_ID == "TelmeVan.AccessUI.SIOLanneDexCollection"
							&& s.Parent_Node_ID == Node_ID)
					select s.Node_ID).ToList();
				foreach (var node in sioNodes)
				{
					// Each board is built as a plain SIO from its node ID.
					Add(new SIO(node));
				}
			}
		}
	}
}
