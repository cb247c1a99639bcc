/*
 * Wraps transaction filter fields for photo recall filtering; the wrapped value is set only by the
 * constructor and cannot be changed from outside.
 */
using System;
using TelmeVan.Access.Eventing.Transactions;

namespace TelmeVan.Access.Eventing.PhotoRecall
{
  [Serializable]
  public class AccessPhotoRecallFilterFields
  {
    public AccessTransactionFilterFields TransactionFilterFields { get; private set; }

    public AccessPhotoRecallFilterFields(AccessTransactionFilterFields transactionFilterFields)
    {
      TransactionFilterFields = transactionFilterFields;
    }
  } 
}
