/*
 * Records software-generated transactions of several kinds in the database, each through its own
 * stored procedure. TypeCustomBase passes the panel, source and transaction identifiers to the
 * base transaction. Its CreateCommandWithParameters then turns a subclass's CommandText and
 * ParameterPairs into a SqlCommand. Each subclass keeps its values in properties with private
 * setters and builds a fresh ParameterPairs array on every read. The SQL type and setter for each
 * parameter come from the shared TypeMapping table, chosen by the runtime type of the value.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Linq.SqlClient;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes.Custom
{
    /// <summary>
    /// Base class for transactions that have some properties with default serialization.  Just provide an implementation
    /// for <see cref="ParameterPairs"/>, <see cref="CommandText"/> and add some constructor parameters (pass to the base).
    /// <para/>NOTE: For consistent behavior, must keep things immutable, otherwise can violate expectations of delegate.
    /// </summary>
    [Serializable]
    public abstract class TypeCustomBase : SCPReplyTransaction
    {
        protected TypeCustomBase(short scpNumber, MercurySCPTransSrcType sourceType
            , short sourceNumber, MercurySCPTransType transactionType
            , short transactionCode)
        {
            SetSoftwareTransactionProperties(scpNumber, sourceType, sourceNumber
                , transactionType, transactionCode);
        }

        /// <summary>
        /// Adds one SqlParameter per pair, in the order the subclass lists them. Because the value
        /// is boxed, the lookup uses its runtime type: a short FloorNumber of 3 maps to SmallInt
        /// and is set through SqlParamHelper.SetShort. Every value must be non-null, since GetType
        /// is called on it. It must also be exactly short, string, Guid or long; an int has no
        /// entry, and the dictionary indexer throws KeyNotFoundException.
        /// </summary>
        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            var sqlCmd = new SqlCommand(CommandText, connection);
            sqlCmd.Parameters.AddRange(ParameterPairs.Select(pp =>
            {
                var dbTypeSetPair = TypeMapping[pp.Value.GetType()];
                var param = new SqlParameter(pp.Name, dbTypeSetPair.DbType);
                dbTypeSetPair.SetMethod(param, pp.Value);
                return param;
            }).ToArray());
            return sqlCmd;
        }

        /// <summary>
        /// Name and value of each stored procedure parameter; read once each time a command is
        /// built.
        /// </summary>
        protected abstract ParameterPair[] ParameterPairs { get; }

        /// <summary>
        /// Used as the SqlCommand text; every subclass here returns a stored procedure name.
        /// </summary>
        protected abstract string CommandText { get; }

        /// <summary>
        /// Shared by all subclasses. A parameter of any other C# type needs an entry here with its
        /// SqlDbType and a setter that casts the boxed value back.
        /// </summary>
        private static readonly Dictionary<Type, DbTypeSetPair> TypeMapping = new Dictionary<Type, DbTypeSetPair>()
        {
            { typeof(short), new DbTypeSetPair(SqlDbType.SmallInt, (sp, v) => SqlParamHelper.SetShort(sp, (short)v)) },
            { typeof(string), new DbTypeSetPair(SqlDbType.NVarChar, (sp, v) => SqlParamHelper.SetString(sp, (string)v)) },
            { typeof(Guid), new DbTypeSetPair(SqlDbType.UniqueIdentifier, (sp, v) => SqlParamHelper.SetGuid(sp, (Guid)v)) },
            { typeof(long), new DbTypeSetPair(SqlDbType.BigInt, (sp, v) => SqlParamHelper.SetLong(sp, (long)v)) },
        };

        /// <summary>
        /// Type for holding details of a SQL column and the C# type that setting it.
        /// </summary>
        private class DbTypeSetPair
        {
            public DbTypeSetPair(SqlDbType dbType, Action<SqlParameter, object> setMethod)
            {
                DbType = dbType;
                SetMethod = setMethod;
            }

            public SqlDbType DbType { get; private set; }
            public Action<SqlParameter, object> SetMethod { get; private set; }
        }

        /// <summary>
        /// Type for holding a run-time name value pair, constructable at call site with type safety.
        /// </summary>
        protected class ParameterPair
        {
            /// <summary>
            /// Value is held as object, so its runtime type picks the mapping. Passing the literal
            /// 5 gives an int and fails the lookup; pass a short or long variable instead.
            /// </summary>
            public ParameterPair(string name, object value)
            {
                Name = name;
                Value = value;
            }

            public string Name { get; private set; }
            public object Value { get; private set; }
        }
    }

    /// <summary>
    /// Takes transactionCode before transType but hands them to the base in the opposite order.
    /// CardNumber goes to ID_TransNdeCreate as a BigInt.
    /// </summary>
    [Serializable]
    public class TypeNde : TypeCustomBase
    {
        public long CardNumber { get; private set; }

        public TypeNde(short scpNumber, MercurySCPTransSrcType sourceType, short sourceNumber
            , short transactionCode, MercurySCPTransType transType, long cardNumber)
            : base(scpNumber, sourceType, sourceNumber, transType, transactionCode)
        {
            CardNumber = cardNumber;
        }

        protected override ParameterPair[] ParameterPairs
        {
            get { return new[] { new ParameterPair("@CardNumber", CardNumber) }; }
        }

        protected override string CommandText
        {
            get { return "ID_TransNdeCreate"; }
        }
    }

    /// <summary>
    /// Fixes the transaction type to tranTypeSecurityRisk, so callers pass no type; FloorNumber is
    /// sent as SmallInt.
    /// </summary>
    [Serializable]
    public class TypeSecurityRisk : TypeCustomBase
    {
        public short FloorNumber { get; private set; }

        public TypeSecurityRisk(short scpNumber, MercurySCPTransSrcType sourceType, short sourceNumber
            , short transactionCode, short floorNumber)
            : base(scpNumber, sourceType, sourceNumber, MercurySCPTransType.tranTypeSecurityRisk, transactionCode)
        {
            FloorNumber = floorNumber;
        }

        protected override ParameterPair[] ParameterPairs
        {
            get { return new[] { new ParameterPair("@FloorNumber", FloorNumber) }; }
        }

        protected override string CommandText
        {
            get { return "ID_TransSecurityRiskCreate"; }
        }
    }

    /// <summary>
    /// Same argument reordering as TypeNde; CardNumber goes to ID_TransCheckInCreate as a BigInt.
    /// </summary>
    [Serializable]
    public class TypeCheckIn : TypeCustomBase
    {
        public long CardNumber
        {
            get;
            private set;
        }

        public TypeCheckIn(short scpNumber, MercurySCPTransSrcType sourceType, short sourceNumber
            , short transactionCode, MercurySCPTransType transType, long cardNumber)
            : base(scpNumber, sourceType, sourceNumber, transType, transactionCode)
        {
            CardNumber = cardNumber;
        }

        protected override ParameterPair[] ParameterPairs
        {
            get { return new[] { new ParameterPair("@CardNumber", CardNumber) }; }
        }

        protected override string CommandText
        {
            get { return "ID_TransCheckInCreate"; }
        }
    }

    /// <summary>
    /// Same argument reordering as TypeNde; CardNumber goes to ID_TransRalvariaCreate as a BigInt.
    /// </summary>
    [Serializable]
    public class TypeRalvaria : TypeCustomBase
    {
        public long CardNumber
        {
            get;
            private set;
        }

        public TypeRalvaria(short scpNumber, MercurySCPTransSrcType sourceType, short sourceNumber
            , short transactionCode, MercurySCPTransType transType, long cardNumber)
            : base(scpNumber, sourceType, sourceNumber, transType, transactionCode)
        {
            CardNumber = cardNumber;
        }

        protected override ParameterPair[] ParameterPairs
        {
            get { return new[] { new ParameterPair("@CardNumber", CardNumber) }; }
        }

        protected override string CommandText
        {
            get { return "ID_TransRalvariaCreate"; }
        }
    }

    [Serializable]
    public class TypeUserAction : TypeCustomBase
    {
        public Guid UserId { get; private set; }
        public string ComputerName { get; private set; }
        public string Reason { get; private set; }
        public short FloorNumber { get; private set; }

        /// <summary>
        /// FloorNumber defaults to -1 and Reason to an empty string, so all four parameters are
        /// always sent. ComputerName has no default and must not be null, because the mapping reads
        /// the runtime type of every value.
        /// </summary>
        public TypeUserAction(short scpNumber, MercurySCPTransSrcType sourceType, short sourceNumber
            , short transactionCode, Guid userId, string computerName, short floorNumber = -1, string reason = "")
            : base(scpNumber, sourceType, sourceNumber, MercurySCPTransType.tranTypeUserAction, transactionCode)
        {
            UserId = userId;
            ComputerName = computerName;
            Reason = reason;
            FloorNumber = floorNumber;
        }

        protected override ParameterPair[] ParameterPairs
        {
            // Parameters are added in this order: the user Guid as UniqueIdentifier, both strings
            // as NVarChar, then the floor as SmallInt.
            get { return new[] { new ParameterPair("@User_ID", UserId), new ParameterPair("@Computer_Name", ComputerName)
                , new ParameterPair("@Reason", Reason), new ParameterPair("@FloorNumber", FloorNumber), }; }
        }

        protected override string CommandText
        {
            get { return "ID_TransUserActionCreate"; }
        }
    }
}
