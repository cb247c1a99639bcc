/*
 * Represents a procedure reply that carries no payload of its own. It only builds an
 * ID_TransProcedureCreate command with three parameters: whether the panel number marks a global
 * trigger, whether the user ignored the transaction, and an output flag that the procedure fills
 * in.
 */
using System;
using System.Data.SqlClient;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    [Serializable]
    public class TypeProcedure : SCPReplyTransaction
    {
        public TypeProcedure() : this(-1, new byte[120])
        {
        }

        public TypeProcedure(Int16 Panel, byte[] baRawData) : base(Panel, baRawData)
        {
        }

        /// <summary>
        /// True only when the inherited PanelNumber equals GLOBAL_TRIGGER_INDICATOR.
        /// </summary>
        private bool IsGlobalProcedure()
        {
            return PanelNumber == GLOBAL_TRIGGER_INDICATOR;
        }

        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            SqlCommand cmd = new SqlCommand("ID_TransProcedureCreate", connection);

            SqlParameter param = new SqlParameter("@IsGlobal", System.Data.SqlDbType.Bit);
            SqlParamHelper.SetBool(param, IsGlobalProcedure());
            cmd.Parameters.Add(param);

            param = new SqlParameter("@IgnoredByUser", System.Data.SqlDbType.Bit);
            SqlParamHelper.SetBool(param, _ignoredByUser);
            cmd.Parameters.Add(param);

            param = new SqlParameter("@SystemGeneratedFlag", System.Data.SqlDbType.SmallInt);
            // Output direction means no value is sent; the procedure's value can be read from this
            // parameter after the command executes.
            param.Direction = System.Data.ParameterDirection.Output;
            cmd.Parameters.Add(param);

            return cmd;
        }
    }
}
