// The stored procedures of the PremiSys database that the TelmeVan code calls through
// PremisysDataContext, mapped the LINQ to SQL way (one method a procedure).
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Reflection;

namespace TelmeVan.Premisys
{
    public partial class PremisysDataContext
    {
        /// <summary>
        /// Every wrapper below goes through Run. It hands this context, the wrapper's MethodInfo
        /// and the argument values to DataContext.ExecuteMethodCall. That call reads the [Function]
        /// and [Parameter] attributes on the MethodInfo, then builds and runs the stored procedure
        /// call at once, with no SubmitChanges needed. The arguments are matched to the method's
        /// parameters by position, so each wrapper must pass them in the same order as it declares
        /// them.
        /// </summary>
        private IExecuteResult Run(MethodInfo method, params object[] args)
        {
            // The IExecuteResult carries two things: the RETURN status or result set, in
            // ReturnValue, and any output parameter values, which GetParameterValue reads back.
            // The two wrappers with ref parameters keep the whole result for that reason instead
            // of taking only ReturnValue.
            return ExecuteMethodCall(this, method, args);
        }

        /// <summary>
        /// Name must match the procedure in the database exactly, including the dbo schema. Each
        /// [Parameter] Name is the procedure's own parameter name, and DbType is its SQL type. A
        /// null argument, such as a short? with no value, is sent to the procedure as NULL.
        /// </summary>
        [Function(Name = "dbo.ID_AccessGroupDelete")]
        public int ID_AccessGroupDelete([Parameter(Name = "AccessGroup_ID", DbType = "SmallInt")] short? accessGroup_ID)
        {
            // GetCurrentMethod is evaluated here, inside the wrapper, so it yields this wrapper's
            // MethodInfo and its [Function] attribute. Evaluated inside Run, it would yield Run,
            // which carries no mapping. For a procedure that returns no rows, ReturnValue holds
            // the integer RETURN status, unboxed here to int.
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), accessGroup_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_AccessGroupRemoveCardAccessGroup")]
        public int ID_AccessGroupRemoveCardAccessGroup([Parameter(Name = "AccessGroup_ID", DbType = "SmallInt")] short? accessGroup_ID)
        {
            // This wrapper takes the same single SmallInt as ID_AccessGroupDelete but names a
            // different procedure. The two wrappers differ only in the [Function] Name, so a
            // wrapper copied from another must have that Name changed too.
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), accessGroup_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_AccessGroupDoorAssignments")]
        public ISingleResult<ID_AccessGroupDoorAssignmentsResult> ID_AccessGroupDoorAssignments([Parameter(Name = "AccessGroup_ID", DbType = "SmallInt")] short? accessGroup_ID)
        {
            // For a procedure that returns rows, ReturnValue is a sequence of the result class,
            // one object per row, with columns mapped by that class's own attributes. The rows are
            // read as the sequence is enumerated, and it can be enumerated only once. A second
            // pass throws, so copy it with ToList if it is needed twice.
            return (ISingleResult<ID_AccessGroupDoorAssignmentsResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), accessGroup_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_AccessGroupRalvariaReaderAssignments")]
        public ISingleResult<ID_AccessGroupRalvariaReaderAssignmentsResult> ID_AccessGroupRalvariaReaderAssignments([Parameter(Name = "AccessGroup_ID", DbType = "SmallInt")] short? accessGroup_ID)
        {
            return (ISingleResult<ID_AccessGroupRalvariaReaderAssignmentsResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), accessGroup_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_AccessGroupElevatorAssignments")]
        public ISingleResult<ID_AccessGroupElevatorAssignmentsResult> ID_AccessGroupElevatorAssignments([Parameter(Name = "AccessGroup_ID", DbType = "SmallInt")] short? accessGroup_ID)
        {
            return (ISingleResult<ID_AccessGroupElevatorAssignmentsResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), accessGroup_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_AccessGroupLevelCreate")]
        public int ID_AccessGroupLevelCreate([Parameter(Name = "AccessGroup_ID", DbType = "SmallInt")] short? accessGroup_ID, [Parameter(Name = "AccessLvl_ID", DbType = "SmallInt")] short? accessLvl_ID)
        {
            // The two SmallInt keys are bound in the order given. Swapping accessGroup_ID and
            // accessLvl_ID here would still compile, but each value would reach the other
            // procedure parameter.
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), accessGroup_ID, accessLvl_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_AccessLevelCreate")]
        public int ID_AccessLevelCreate([Parameter(Name = "AccessLvl_ID", DbType = "SmallInt")] short? accessLvl_ID, [Parameter(Name = "SCP_ID", DbType = "SmallInt")] short? sCP_ID, [Parameter(Name = "Activate_Date", DbType = "DateTime")] DateTime? activate_Date, [Parameter(Name = "Deactivate_Date", DbType = "DateTime")] DateTime? deactivate_Date, [Parameter(Name = "Name", DbType = "NVarChar(50)")] string name, [Parameter(Name = "Mercury_AccessLvl_Index", DbType = "SmallInt")] short? mercury_AccessLvl_Index)
        {
            // The six arguments follow the declared order. name is sent as NVarChar(50), and the
            // two DateTime? values go as DateTime, where a missing date reaches the procedure as
            // NULL.
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), accessLvl_ID, sCP_ID, activate_Date, deactivate_Date, name, mercury_AccessLvl_Index).ReturnValue;
        }

        [Function(Name = "dbo.ID_AccessLevelTimeZoneCreate")]
        public int ID_AccessLevelTimeZoneCreate([Parameter(Name = "AccessLvl_ID", DbType = "SmallInt")] short? accessLvl_ID, [Parameter(Name = "ACR_ID", DbType = "SmallInt")] short? aCR_ID, [Parameter(Name = "TimeZone_ID", DbType = "SmallInt")] short? timeZone_ID)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), accessLvl_ID, aCR_ID, timeZone_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_ElevAccessLevelDelete")]
        public int ID_ElevAccessLevelDelete([Parameter(Name = "ElevAccessLevel_ID", DbType = "SmallInt")] short? elevAccessLevel_ID)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), elevAccessLevel_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_AccessLevelDelete")]
        public int ID_AccessLevelDelete([Parameter(Name = "AccessLvl_ID", DbType = "SmallInt")] short? accessLvl_ID)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), accessLvl_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_GlobalGroupChildren")]
        public ISingleResult<Node> ID_GlobalGroupChildren([Parameter(Name = "Node_ID", DbType = "SmallInt")] short? node_ID, [Parameter(Name = "NameSpace_ID", DbType = "SmallInt")] short? nameSpace_ID)
        {
            // The rows are materialised as Node, the same entity class behind the Nodes table,
            // instead of as a separate result class. Columns are therefore read through Node's own
            // column mapping.
            return (ISingleResult<Node>)Run((MethodInfo)MethodBase.GetCurrentMethod(), node_ID, nameSpace_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_GlobalGroupIsGlobal")]
        public ISingleResult<ID_GlobalGroupIsGlobalResult> ID_GlobalGroupIsGlobal([Parameter(Name = "Node_ID", DbType = "SmallInt")] short? node_ID, [Parameter(Name = "NameSpace_ID", DbType = "SmallInt")] short? nameSpace_ID)
        {
            return (ISingleResult<ID_GlobalGroupIsGlobalResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), node_ID, nameSpace_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_HardwareTemplateRead")]
        public ISingleResult<ID_HardwareTemplateReadResult> ID_HardwareTemplateRead([Parameter(Name = "NameSpace_ID", DbType = "SmallInt")] short? nameSpace_ID, [Parameter(Name = "SIOTypeFlag", DbType = "Int")] int? sIOTypeFlag)
        {
            return (ISingleResult<ID_HardwareTemplateReadResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), nameSpace_ID, sIOTypeFlag).ReturnValue;
        }

        [Function(Name = "dbo.ID_HardwareTemplateDelete")]
        public int ID_HardwareTemplateDelete([Parameter(Name = "NameSpace_ID", DbType = "SmallInt")] short? nameSpace_ID, [Parameter(Name = "Node_ID", DbType = "SmallInt")] short? node_ID)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), nameSpace_ID, node_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_HardwareTemplateCreateUpdate")]
        public int ID_HardwareTemplateCreateUpdate([Parameter(Name = "NameSpace_ID", DbType = "SmallInt")] short? nameSpace_ID, [Parameter(Name = "Node_ID", DbType = "SmallInt")] short? node_ID, [Parameter(Name = "SIOTypeFlag", DbType = "Int")] int? sIOTypeFlag)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), nameSpace_ID, node_ID, sIOTypeFlag).ReturnValue;
        }

        [Function(Name = "dbo.ID_LanguageLookup")]
        public ISingleResult<ID_LanguageLookupResult> ID_LanguageLookup()
        {
            // The call takes no arguments, so Run receives an empty params array and the procedure
            // is called with no parameters.
            return (ISingleResult<ID_LanguageLookupResult>)Run((MethodInfo)MethodBase.GetCurrentMethod()).ReturnValue;
        }

        [Function(Name = "dbo.ID_MercuryCommandQueueDeleteByIndex")]
        public int ID_MercuryCommandQueueDeleteByIndex([Parameter(Name = "QueueIndex", DbType = "BigInt")] long? queueIndex)
        {
            // QueueIndex is a BigInt, hence long? instead of short? as in most wrappers here. The
            // wrapper below passes a controller's SCP_ID instead of a queue index.
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), queueIndex).ReturnValue;
        }

        [Function(Name = "dbo.ID_MercuryCommandQueueDeleteByController")]
        public int ID_MercuryCommandQueueDeleteByController([Parameter(Name = "SCP_ID", DbType = "SmallInt")] short? sCP_ID)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), sCP_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_PluginPointDeviceLinkRead")]
        public ISingleResult<ID_PluginPointDeviceLinkReadResult> ID_PluginPointDeviceLinkRead([Parameter(Name = "PluginPointDeviceLink_Id", DbType = "Int")] int? linkId, [Parameter(Name = "PointNamespace_Id", DbType = "SmallInt")] short? pointNamespace_Id, [Parameter(Name = "PointNode_Id", DbType = "SmallInt")] short? pointNode_Id, [Parameter(Name = "PluginDeviceNamespace_Id", DbType = "SmallInt")] short? deviceNamespace_Id, [Parameter(Name = "PluginDeviceNode_Id", DbType = "SmallInt")] short? deviceNode_Id)
        {
            return (ISingleResult<ID_PluginPointDeviceLinkReadResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), linkId, pointNamespace_Id, pointNode_Id, deviceNamespace_Id, deviceNode_Id).ReturnValue;
        }

        [Function(Name = "dbo.ID_PluginPointDeviceLinkCreateUpdate")]
        public int ID_PluginPointDeviceLinkCreateUpdate([Parameter(Name = "PluginPointDeviceLink_Id", DbType = "Int")] int? linkId, [Parameter(Name = "PointNamespace_Id", DbType = "SmallInt")] short? pointNamespace_Id, [Parameter(Name = "PointNode_Id", DbType = "SmallInt")] short? pointNode_Id, [Parameter(Name = "PluginDeviceNamespace_Id", DbType = "SmallInt")] short? deviceNamespace_Id, [Parameter(Name = "PluginDeviceNode_Id", DbType = "SmallInt")] short? deviceNode_Id, [Parameter(Name = "IsDefault", DbType = "Bit")] bool? isDefault)
        {
            // IsDefault is a Bit, so it is a bool?, and null is sent as NULL. The link id and the
            // four namespace and node ids come in the same order as in the read wrapper above.
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), linkId, pointNamespace_Id, pointNode_Id, deviceNamespace_Id, deviceNode_Id, isDefault).ReturnValue;
        }

        [Function(Name = "dbo.ID_PluginPointDeviceLinkDelete")]
        public int ID_PluginPointDeviceLinkDelete([Parameter(Name = "PluginPointDeviceLink_Id", DbType = "Int")] int? linkId)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), linkId).ReturnValue;
        }

        [Function(Name = "dbo.ID_SystemLevelSpecificationRead")]
        public int ID_SystemLevelSpecificationRead([Parameter(Name = "Name", DbType = "NVarChar(50)")] string name, [Parameter(Name = "Value", DbType = "Int")] ref int? value)
        {
            // value is both sent and read back, because a ref parameter maps to an input/output
            // procedure parameter. Example: a call with a name and a null value sends NULL, and
            // whatever the procedure writes to @Value comes back in value.
            IExecuteResult result = Run((MethodInfo)MethodBase.GetCurrentMethod(), name, value);
            // Index 1 is the position of value among this method's parameters, with name at 0, not
            // among the procedure's parameters. Reordering the method's parameters means changing
            // this index.
            value = (int?)result.GetParameterValue(1);
            return (int)result.ReturnValue;
        }
        [Function(Name = "dbo.ID_CardJournalEntryCreate")]
        public ISingleResult<ID_CardJournalEntryCreateResult> ID_CardJournalEntryCreate([Parameter(Name = "Card_Number", DbType = "BigInt")] long? card_Number, [Parameter(Name = "CardHolder_ID", DbType = "BigInt")] long? cardHolder_ID, [Parameter(Name = "User_ID", DbType = "UniqueIdentifier")] Guid? user_ID, [Parameter(Name = "User_Name", DbType = "NVarChar(256)")] string user_Name, [Parameter(Name = "ModDate", DbType = "DateTime")] DateTime? modDate, [Parameter(Name = "ChangeDetail", DbType = "NVarChar(MAX)")] string changeDetail)
        {
            // This procedure returns rows rather than an int status. Whatever it selects comes
            // back as ID_CardJournalEntryCreateResult objects through the same one-pass sequence
            // as the other row-returning wrappers.
            return (ISingleResult<ID_CardJournalEntryCreateResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), card_Number, cardHolder_ID, user_ID, user_Name, modDate, changeDetail).ReturnValue;
        }

        [Function(Name = "dbo.ID_AccessGroupJournalEntryCreate")]
        public ISingleResult<ID_AccessGroupJournalEntryCreateResult> ID_AccessGroupJournalEntryCreate([Parameter(Name = "AccessGroup_Name", DbType = "NVarChar(50)")] string accessGroup_Name, [Parameter(Name = "AccessGroup_ID", DbType = "SmallInt")] short? accessGroup_ID, [Parameter(Name = "User_ID", DbType = "UniqueIdentifier")] Guid? user_ID, [Parameter(Name = "User_Name", DbType = "NVarChar(256)")] string user_Name, [Parameter(Name = "ModDate", DbType = "DateTime")] DateTime? modDate, [Parameter(Name = "ChangeDetail", DbType = "NVarChar(MAX)")] string changeDetail)
        {
            return (ISingleResult<ID_AccessGroupJournalEntryCreateResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), accessGroup_Name, accessGroup_ID, user_ID, user_Name, modDate, changeDetail).ReturnValue;
        }

        [Function(Name = "dbo.ID_UserNamespacePermission")]
        public ISingleResult<ID_UserNamespacePermissionResult> ID_UserNamespacePermission([Parameter(Name = "User_Name", DbType = "NVarChar(256)")] string user_Name, [Parameter(Name = "TypeFullNamespace", DbType = "NVarChar(255)")] string typeFullNamespace)
        {
            return (ISingleResult<ID_UserNamespacePermissionResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), user_Name, typeFullNamespace).ReturnValue;
        }

        [Function(Name = "dbo.ID_UserGroupCreate")]
        public int ID_UserGroupCreate([Parameter(Name = "Group_ID", DbType = "Int")] int? group_ID, [Parameter(Name = "User_ID", DbType = "UniqueIdentifier")] Guid? user_ID)
        {
            // Group_ID is an Int and User_ID a uniqueidentifier. ID_UserGroupDelete below takes
            // the same two values in the same order.
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), group_ID, user_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_UserGroupDelete")]
        public int ID_UserGroupDelete([Parameter(Name = "Group_ID", DbType = "Int")] int? group_ID, [Parameter(Name = "User_ID", DbType = "UniqueIdentifier")] Guid? user_ID)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), group_ID, user_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_AddGroup")]
        public int ID_AddGroup([Parameter(Name = "display_name", DbType = "NVarChar(50)")] string display_name, [Parameter(Name = "description", DbType = "NVarChar(255)")] string description, [Parameter(Name = "time_period", DbType = "NVarChar(50)")] string time_period, [Parameter(Name = "group_id", DbType = "Int")] ref int? group_id)
        {
            // group_id goes in with whatever value the caller holds, possibly null, and is
            // overwritten with the procedure's output value on the next line.
            IExecuteResult result = Run((MethodInfo)MethodBase.GetCurrentMethod(), display_name, description, time_period, group_id);
            // Index 3 counts this method's parameters from zero: display_name 0, description 1,
            // time_period 2, group_id 3. A caller that passes a null group_id reads back, in the
            // same variable, whatever id the procedure set.
            group_id = (int?)result.GetParameterValue(3);
            return (int)result.ReturnValue;
        }

        [Function(Name = "dbo.ID_EditGroup")]
        public int ID_EditGroup([Parameter(Name = "group_id", DbType = "Int")] int? group_id, [Parameter(Name = "display_name", DbType = "NVarChar(50)")] string display_name, [Parameter(Name = "description", DbType = "NVarChar(255)")] string description, [Parameter(Name = "time_period", DbType = "NVarChar(50)")] string time_period)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), group_id, display_name, description, time_period).ReturnValue;
        }

        [Function(Name = "dbo.ClearGroupRulesById")]
        public int ClearGroupRulesById([Parameter(Name = "group_id", DbType = "Int")] int? group_id)
        {
            // Unlike the other procedures here, this one's database name has no ID_ prefix. The
            // Name must stay exactly as the database has it.
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), group_id).ReturnValue;
        }

        [Function(Name = "dbo.ID_ClearGroupLayoutsById")]
        public int ID_ClearGroupLayoutsById([Parameter(Name = "group_id", DbType = "Int")] int? group_id)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), group_id).ReturnValue;
        }

        [Function(Name = "dbo.ID_AddGroupLayoutById")]
        public int ID_AddGroupLayoutById([Parameter(Name = "group_id", DbType = "Int")] int? group_id, [Parameter(Name = "layout_name", DbType = "NVarChar(50)")] string layout_name)
        {
            // The call takes the group id and a layout name sent as NVarChar(50).
            // ID_ClearGroupLayoutsById above takes only the id.
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), group_id, layout_name).ReturnValue;
        }
    }
}
