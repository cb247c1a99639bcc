/*
 * Captures a controller's transaction buffer state. Four positional integers give the buffer size
 * and the oldest, last reported and last logged positions, and a separate short carries the
 * disabled flag.
 */
namespace TelmeVan.APIClient.Status;

using System.Collections.Generic;

public sealed class ControllerTransactionStatus : StatusBase
{
    public int TransactionBufferSize
    {
        get;
        private set;
    }

    public int Oldest
    {
        get;
        private set;
    }

    public int LastReported
    {
        get;
        private set;
    }

    public int LastLogged
    {
        get;
        private set;
    }

    public bool IsTransactionReportingDisabled
    {
        get;
        private set;
    }

    internal ControllerTransactionStatus(short id, short namespaceId, List<int> intStatusAttributes, short disabled)
        : base(id, namespaceId)
    {
        // intStatusAttributes needs at least four entries in this order, or indexing throws
        // ArgumentOutOfRangeException.
        this.TransactionBufferSize = intStatusAttributes[0];
        this.Oldest = intStatusAttributes[1];
        this.LastReported = intStatusAttributes[2];
        this.LastLogged = intStatusAttributes[3];
        // True when the passed value is nonzero: the controller's flag that reporting is disabled.
        this.IsTransactionReportingDisabled = disabled != 0;
    }
}
