/*
 * Pairs a panel's status report with that panel's database id for data-contract serialization;
 * these two properties are the only members the serializer writes.
 */
using TelmeVan.Access.Common.ReplyClasses;
using System.Runtime.Serialization;


namespace TelmeVan.Access.Common
{
   [DataContractAttribute]
   public class MobileHardwareStatusReply
   {
      [DataMemberAttribute]
      public SCPReplyStatusReportBase statusReport { get; set; }
      [DataMemberAttribute]
      public short panelDatabaseId { get; set; }

      public MobileHardwareStatusReply(SCPReplyStatusReportBase statusmessage, short paneldatabaseid)
      {
         statusReport = statusmessage;
         panelDatabaseId = paneldatabaseid;
      }
   }
}
