/*
 * Records an activation transaction, adding a global-trigger flag and the base's ignored-by-user
 * flag to the stored-procedure parameters; it parses no extra bytes of its own.
 */
using System;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    /// <summary>
    /// TypeActivate
    /// </summary>
    [Serializable]
    public class TypeActivate : SCPReplyTransaction
    {
        public TypeActivate()
            : this(-1, new byte[120])
        {
        }
        public TypeActivate(short Panel, byte[] baRawData)
            : base(Panel, baRawData)
        {
        }
        /// <summary>
        /// True only when the panel number equals GLOBAL_TRIGGER_INDICATOR and the source type is a
        /// trigger; both values come from the base transaction.
        /// </summary>
        private bool IsGlobalTrigger()
        {
            return (PanelNumber == GLOBAL_TRIGGER_INDICATOR) && (SourceType == MercurySCPTransSrcType.tranSrcTrigger);
        }
        protected override System.Data.SqlClient.SqlCommand CreateCommandWithParameters(System.Data.SqlClient.SqlConnection connection)
        {
            var command = new System.Data.SqlClient.SqlCommand("ID_TransActivateCreate", connection);

            var param = new System.Data.SqlClient.SqlParameter("@IsGlobal", System.Data.SqlDbType.Bit);
            Data.SqlClient.SqlParamHelper.SetBool(param, IsGlobalTrigger());
            command.Parameters.Add(param);
            
            param = new System.Data.SqlClient.SqlParameter("@IgnoredByUser", System.Data.SqlDbType.Bit);
            Data.SqlClient.SqlParamHelper.SetBool(param, _ignoredByUser);
            command.Parameters.Add(param);

            // Output parameter left unset here; the procedure fills it and the caller may read it
            // after execution.
            param = new System.Data.SqlClient.SqlParameter("@SystemGeneratedFlag", System.Data.SqlDbType.SmallInt) {Direction = System.Data.ParameterDirection.Output};
            command.Parameters.Add(param);
            
            return command;
        }
    }
}
