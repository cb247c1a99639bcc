// Stand-in for the ProWatch SDK's comm server event types (DravoVia.ProWatch.PWCommServer):
// the fields that PWCommon reads and writes, as plain data.
using System;

namespace DravoVia.ProWatch.PWCommServer
{
    /// <summary>
    /// Plain data for a server event and its disposition: public fields only, with no defaults or
    /// checks, so readers get whatever the caller set.
    /// </summary>
    public class PWServerEvent
    {
        public byte[] EventID;
        public byte[] EventTypeID;
        public byte[] LogDevID;
        public DateTime EventDate;
        public DateTime SystemDate;
        public DateTime IssueDate;
        public DateTime ExpireDate;
        public string EventDesc;
        public string EventTypeDesc;
        public string HardwareID;
        public string Message;
        public string LogDevDesc;
        public string LogDevAltDesc;
        public string LogDevLocation;
        public string CardNo;
        public string CardStatus;
        public string CompanyName;
        public string LastName;
        public string FirstName;
        public string MiddleInitial;
        public int TrxCode;
        public int HardwareType;
        public bool IsAlarm;
        public bool IsReturn;
    }

    public class PWServerEventDisposition
    {
        public byte[] EventID;
        public byte[] DispID;
        public byte[] AlarmTypeID;
        public byte[] UserID;
        public byte[] WorkstationID;
        public DateTime EventDate;
        public int TrxCode;
        public int TransactionCode;
        public int HardwareType;
        public int EventProcessingFlags;
        public string AlarmTypeDesc;
        public string HardwareID;
        public string UserName;
        public string WrkstName;
        public bool WaitIndefinitelyFlag;
        public long WaitTime;
    }
}
