/*
 * Declares the callback signature that receives a transaction's details and its timestamp.
 */
using TelmeVan.API.Objects;
using TelmeVan.APIClient.TransactionAPI;
using System;

namespace TelmeVan.APIClient
{
    public delegate void TransactionEventHandler( TransactionDetails transaction, DateTime timestamp );
}
