/*
 * Two key types identify a transaction by short fields. Each has a nested IEqualityComparer that
 * matches all fields and XORs their hashes. Neither class overrides Equals or GetHashCode, so
 * hash-based collections compare by value only when given that comparer. ToString joins the fields
 * with " - ".
 */
using System.Collections.Generic;
using System.ComponentModel;

namespace TelmeVan.AccessUI
{
   public class TransactionKey
   {
      public short SourceTypeId { get; set; }
      public short TransactionTypeId { get; set; }
      public short TransactionCode { get; set; }
    
      [Localizable(false)]
      public override string ToString() 
      {
         // With SourceTypeId 1, TransactionTypeId 2 and TransactionCode 3 this gives "1 - 2 - 3".
         var key = string.Format("{0} - {1} - {2}",
                                 SourceTypeId,
                                 TransactionTypeId,
                                 TransactionCode);
         return key;
      }

      public class TransactionKeyComparer : IEqualityComparer<TransactionKey>
      {
         public bool Equals(TransactionKey x, TransactionKey y)
         {

            // Both arguments must be non-null, since their fields are read without a check.
            return x.SourceTypeId == y.SourceTypeId
                && x.TransactionTypeId == y.TransactionTypeId
                && x.TransactionCode == y.TransactionCode;
         }

         public int GetHashCode(TransactionKey obj)
         {
            // XOR ignores field order, so (1,2,3) and (3,2,1) share a hash, and Equals tells them
            // apart.
            return obj.SourceTypeId.GetHashCode()
                ^ obj.TransactionTypeId.GetHashCode()
                ^ obj.TransactionCode.GetHashCode();
         }
      }
   }

   public class TransactionFilterKey
   {
      public short SourceTypeId { get; set; }      
      public short NameSpaceID { get; set; }
      public short DataBaseID { get; set; }
      public short TransCode { get; set; }
      public short TransTypeId { get; set; }
      [Localizable(false)]
      public override string ToString()
      {
         // Fields appear in declaration order, e.g. "1 - 4 - 7 - 2 - 3".
         var key = string.Format("{0} - {1} - {2} - {3} - {4}",
                                 SourceTypeId,
                                 NameSpaceID,
                                 DataBaseID,
                                 TransCode,
                                 TransTypeId);
         return key;
      }

      public class TransactionFilterKeyComparer : IEqualityComparer<TransactionFilterKey>
      {
         public bool Equals(TransactionFilterKey x, TransactionFilterKey y)
         {

            // All five fields must match, and neither argument may be null.
            return x.SourceTypeId == y.SourceTypeId
                && x.NameSpaceID == y.NameSpaceID
                && x.DataBaseID == y.DataBaseID
                && x.TransCode == y.TransCode
                && x.TransTypeId == y.TransTypeId;
         }

         public int GetHashCode(TransactionFilterKey obj)
         {
            // Equal fields cancel under XOR: with NameSpaceID and DataBaseID both 5, those two add
            // nothing to the hash.
            return obj.SourceTypeId.GetHashCode()
                ^ obj.NameSpaceID.GetHashCode()
                ^ obj.DataBaseID.GetHashCode()
                ^ obj.TransCode.GetHashCode()
                ^ obj.TransTypeId.GetHashCode();
         }
      }

   }
}
