/*
 * Checks EventHelper's conversions between the comm server's records (PWServerEvent,
 * PWServerEventDisposition and an event-log DataRow) and the data-model contracts PwEvent and
 * PwEventDisposition. On the server side IDs are 20-byte arrays, while in the data model they are
 * strings. Padded builds the server form from the GUID type's BinaryID, so expected values on both
 * sides come from the same constants.
 */
using System;
using System.Data;
using DravoVia.ProWatch.BadManDB;
using DravoVia.ProWatch.PWCommon;
using DravoVia.ProWatch.PWCommServer;
using DravoVia.ProWatch.PWDataModel.DataContracts;
using Xunit;

public class EventHelperTests
{
    // An 18-byte ProWatch ID as the comm server sends it: padded with zeros to 20 bytes.
    private static byte[] Padded(string id)
    {
        var bytes = new byte[20];
        var binary = new GUID(id).BinaryID;
        // new byte[20] starts zeroed, so the bytes past BinaryID stay 0; a BinaryID longer than 20
        // bytes would make Array.Copy throw.
        Array.Copy(binary, bytes, binary.Length);
        return bytes;
    }

    /// <summary>
    /// "L" is expected to map to pwLost, while "Q", a code the helper does not know, falls back to
    /// pwUnknown.
    /// </summary>
    [Theory]
    [InlineData("L", PwCard.pwCardStatus.pwLost)]
    [InlineData("Q", PwCard.pwCardStatus.pwUnknown)]
    public void ServerEventBecomesDataModelEvent(string statusCode, PwCard.pwCardStatus expected)
    {
        var serverEvent = new PWServerEvent
        {
            EventID = Padded(PwConstants.ALL_SYSTEM_EVENTS),
            TrxCode = 401,
            HardwareType = 1,
            CardNo = "1001",
            CardStatus = statusCode,
            CompanyName = "Acme",
            LastName = "Smith",
            LogDevDesc = "Front door"
        };

        PwEvent pwEvent = EventHelper.FormatServerEvent(serverEvent);

        Assert.Equal(PwConstants.ALL_SYSTEM_EVENTS, pwEvent.EventID);
        Assert.Equal(401, pwEvent.EventCode);
        Assert.Equal((PwDeviceType.pwCategory)1, pwEvent.HardwareType);
        Assert.Equal(expected, pwEvent.Card.CardStatus);
        Assert.Equal("Acme", pwEvent.Card.Company.Description);
        Assert.Equal("Smith", pwEvent.Badge.LastName);
        Assert.Equal("Front door", pwEvent.LogicalDevice.Description);
        // The cast picks the PWServerEvent overload, because a bare null would match the DataRow
        // overload as well; a null event gives a null result.
        Assert.Null(EventHelper.FormatServerEvent((PWServerEvent)null));
    }

    [Fact]
    public void DispositionGoesToTheServerAndComesBack()
    {
        var disposition = new PwEventDisposition
        {
            EventID = PwConstants.ALL_SYSTEM_EVENTS,
            EventCode = 900,
            AlarmState = pwAlarmState.ACK,
            EventTypeID = PwConstants.ALL_WRKST,
            HardwareID = "HW1",
            User = new PwUser { Description = "nobody" },
            WaitTime = 30
        };

        PWServerEventDisposition serverDisp = EventHelper.FormatServerEventDisp(disposition);

        // AlarmState ACK travels as a DispID equal to the padded DISP_ACK ID, and Assert.Equal
        // compares the two arrays byte by byte.
        Assert.Equal(Padded(PwConstants.DISP_ACK), serverDisp.DispID);
        Assert.Equal(900, serverDisp.TransactionCode);
        Assert.Equal(30, serverDisp.WaitTime);

        // Converting back must recover the alarm state from the DispID and keep the IDs that went
        // out.
        PwEventDisposition back = EventHelper.FormatServerEventDisp(serverDisp);

        Assert.Equal(pwAlarmState.ACK, back.AlarmState);
        Assert.Equal(PwConstants.ALL_SYSTEM_EVENTS, back.EventID);
        Assert.Equal(PwConstants.ALL_WRKST, back.EventTypeID);
        Assert.Equal("HW1", back.HardwareID);
    }

    [Fact]
    public void DatabaseRowBecomesEventWithMissingValuesLeftUnset()
    {
        // Columns are declared with their types, but only some get values below; the rest stay
        // DBNull, which is the case under test.
        var table = new DataTable();
        foreach (var name in new[] { "EVLOG_RID", "ALTYP_ID", "LOGDEVID", "COMP_ID" })
            table.Columns.Add(name, typeof(byte[]));
        foreach (var name in new[] { "EVNT_DAT", "REC_DAT", "ISSUE_DAT", "EXPIRE_DAT" })
            table.Columns.Add(name, typeof(DateTime));
        table.Columns.Add("EVNT_ADDR", typeof(int));
        table.Columns.Add("HARDWARE_TYPE", typeof(int));
        foreach (var name in new[] { "EVNT_DESCRP", "ALTYP_DESC", "HARDWARE_ID", "MSG", "LOGDEVDESCRP", "LOGDEVADESCRP",
                                     "LOCATION", "CARDNO", "STAT_COD", "COMP_NAME", "LNAME", "FNAME", "MI" })
            table.Columns.Add(name, typeof(string));
        var id = new GUID(PwConstants.ALL_SYSTEM_EVENTS).BinaryID;
        DataRow row = table.NewRow();
        row["EVLOG_RID"] = id;
        row["ALTYP_ID"] = id;
        row["LOGDEVID"] = id;
        row["EVNT_DAT"] = row["REC_DAT"] = new DateTime(2024, 5, 1);
        // A row with event address 10900 is expected to come out with IsReturn set.
        row["EVNT_ADDR"] = 10900;
        row["HARDWARE_TYPE"] = 2;
        row["CARDNO"] = "1001";
        // An empty status code maps to pwValid, unlike the unknown "Q" above, which gives
        // pwUnknown.
        row["STAT_COD"] = "";

        PwEvent pwEvent = EventHelper.FormatServerEvent(row);

        Assert.Equal(PwConstants.ALL_SYSTEM_EVENTS, pwEvent.EventID);
        Assert.True(pwEvent.IsReturn);
        Assert.Equal(PwCard.pwCardStatus.pwValid, pwEvent.Card.CardStatus);
        // DBNull dates become DateTime.MinValue, and a DBNull COMP_ID becomes a null CompanyID
        // rather than an exception.
        Assert.Equal(DateTime.MinValue, pwEvent.Card.IssueDate);
        Assert.Null(pwEvent.Card.Company.CompanyID);

        // A door or panel alarm carries no card.
        row["CARDNO"] = DBNull.Value;
        Assert.Equal("", EventHelper.FormatServerEvent(row).Card.CardNumber);
    }
}
