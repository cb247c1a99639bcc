/*
 * Sorts a reply transaction into access granted, access denied or neither. It does this by exact
 * lookup of the transaction's source type, transaction type and transaction code in two fixed
 * tables. The tables are built during type initialization and nothing in the class changes them
 * afterwards, so the two public predicates share no other state and can be called in any order.
 * Each predicate checks only its own table. Because no triple appears in both tables, at most one
 * predicate returns true, and a transaction matching neither table gets false from both.
 */
using System;
using System.Linq;
using TelmeVan.Access.Common.ReplyClasses;

namespace TelmeVan.Access.Common.Helper
{
    /// <summary>
    /// Both tables share one layout: every entry has source type Panel, and the transaction types
    /// fall into two groups with shared code sets. GeneralAccess, RequestToExit, IntrusionShun and
    /// ActiveCardStatus list codes 2, 7 and 8 as granted and 1, 3 to 6, 9 and 11 to 13 as denied.
    /// DenyAccess, RequestToDeny and IntrusionTerminateShun list 7, 8, 10 to 13, 21, 31 and 32 as
    /// granted and 1 to 6, 9, 14 to 20, 22, 23 and 29 as denied. Codes 2 and 11 to 13 therefore
    /// land on opposite sides in the two groups.
    /// </summary>
    public static class AccessHelper
    {
        /// <summary>
        /// Granted lookup table with 39 entries: the four types of the first group times three
        /// codes give 12, and the three types of the second group times nine codes give 27. The
        /// getter-only property returns the one array built at type initialization, and nothing in
        /// the class writes to it. The (short) casts make new[] infer a short third element; with
        /// bare int literals the array type would not convert to the declared tuple type. To treat
        /// a further triple as granted, add it here and make sure it is not also in the denied
        /// table.
        /// </summary>
        private static ValueTuple<MercurySCPTransSrcType, MercurySCPTransType, short>[] AccessGrantedSourceTypeTransTypeTransCode { get; } = new[]
        {
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.GeneralAccess, (short)2),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.GeneralAccess, (short)7),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.GeneralAccess, (short)8),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)7),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)8),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)10),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)11),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)12),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)13),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)21),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)31),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)32),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToExit, (short)2),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToExit, (short)7),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToExit, (short)8),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)7),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)8),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)10),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)11),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)12),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)13),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)21),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)31),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)32),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionShun, (short)2),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionShun, (short)7),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionShun, (short)8),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)7),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)8),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)10),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)11),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)12),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)13),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)21),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)31),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)32),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.ActiveCardStatus, (short)2),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.ActiveCardStatus, (short)7),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.ActiveCardStatus, (short)8)
        };

        /// <summary>
        /// Denied lookup table with 90 entries. CardNotOnFile with code 1 and Anti with codes 1 and
        /// 2 appear only here, so those types are never reported as granted. The first group adds
        /// four types times nine codes, 36 entries, and the second group adds three types times
        /// seventeen codes, 51 entries. No triple here is also in the granted table. Codes missing
        /// from both tables for a listed type, such as GeneralAccess 10, DenyAccess 24 or Anti 3,
        /// make both predicates return false.
        /// </summary>
        private static ValueTuple<MercurySCPTransSrcType, MercurySCPTransType, short>[] AccessDeniedSourceTypeTransTypeTransCode { get; } = new[]
        {
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.CardNotOnFile, (short)1),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.Anti, (short)1),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.Anti, (short)2),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.GeneralAccess, (short)1),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.GeneralAccess, (short)3),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.GeneralAccess, (short)4),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.GeneralAccess, (short)5),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.GeneralAccess, (short)6),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.GeneralAccess, (short)9),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.GeneralAccess, (short)11),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.GeneralAccess, (short)12),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.GeneralAccess, (short)13),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)1),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)2),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)3),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)4),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)5),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)6),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)9),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)14),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)15),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)16),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)17),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)18),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)19),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)20),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)22),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)23),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.DenyAccess, (short)29),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToExit, (short)1),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToExit, (short)3),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToExit, (short)4),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToExit, (short)5),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToExit, (short)6),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToExit, (short)9),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToExit, (short)11),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToExit, (short)12),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToExit, (short)13),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)1),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)2),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)3),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)4),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)5),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)6),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)9),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)14),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)15),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)16),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)17),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)18),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)19),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)20),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)22),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)23),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.RequestToDeny, (short)29),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionShun, (short)1),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionShun, (short)3),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionShun, (short)4),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionShun, (short)5),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionShun, (short)6),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionShun, (short)9),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionShun, (short)11),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionShun, (short)12),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionShun, (short)13),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)1),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)2),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)3),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)4),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)5),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)6),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)9),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)14),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)15),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)16),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)17),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)18),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)19),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)20),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)22),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)23),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.IntrusionTerminateShun, (short)29),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.ActiveCardStatus, (short)1),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.ActiveCardStatus, (short)3),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.ActiveCardStatus, (short)4),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.ActiveCardStatus, (short)5),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.ActiveCardStatus, (short)6),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.ActiveCardStatus, (short)9),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.ActiveCardStatus, (short)11),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.ActiveCardStatus, (short)12),
            (MercurySCPTransSrcType.Panel, MercurySCPTransType.ActiveCardStatus, (short)13)
        };

        /// <summary>
        /// Packs the transaction's source type, transaction type and code into one value tuple and
        /// scans the table with Contains. Contains compares tuples field by field with default
        /// equality, so all three fields must match. Examples: Panel, GeneralAccess, 2 gives true;
        /// Panel, DenyAccess, 11 also gives true, since 11 is a granted code for that type's group;
        /// Panel, GeneralAccess, 11 gives false. Any source type other than Panel always gives
        /// false. The scan runs linearly over 39 entries on every call.
        /// </summary>
        public static bool IsAccessGrantedTransaction(SCPReplyTransaction trans) => 
            AccessGrantedSourceTypeTransTypeTransCode.Contains((trans.SourceType, trans.TransType, trans.TransCode));

        /// <summary>
        /// Same lookup against the 90-entry denied table. Panel, GeneralAccess, 11 and Panel,
        /// CardNotOnFile, 1 give true; Panel, GeneralAccess, 2 gives false. A false result here
        /// does not mean granted: Panel, GeneralAccess, 10 and any non-Panel source are false from
        /// both predicates, so callers that need three outcomes must test both.
        /// </summary>
        public static bool IsAccessDeniedTransaction(SCPReplyTransaction trans) => 
            AccessDeniedSourceTypeTransTypeTransCode.Contains((trans.SourceType, trans.TransType, trans.TransCode));
    }
}
