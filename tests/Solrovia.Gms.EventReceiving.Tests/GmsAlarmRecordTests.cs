/*
 * Checks GMS_LOGALM records built from a user-defined alarm. Their bytes pass through
 * GmsAlmBinaryMessageFormatter unchanged and decode to the same fields. SetTime adds bits for the
 * day of month above the hour, minute and second values.
 */
using System;
using System.Messaging;
using Solrovia.Gms.EventReceiving;
using Xunit;

public class GmsAlarmRecordTests
{
    [Fact]
    public void LogAlarmSurvivesTheQueueFormatter()
    {
        var alarm = new GMS_ALMDATAMSG_USERDEFINED(7) { m_BC = 3, m_A1 = 1, m_A2 = 2, m_Port = 9 };
        alarm.SetTime(21, 13, 45, 30);
        var record = new GMS_LOGALM(alarm) { m_ConsoleNo = 4, m_EventNo = 0x01020304, Priority = 200, m_User1 = 5 };

        var formatter = new GmsAlmBinaryMessageFormatter();
        var message = new Message();
        formatter.Write(message, record.ToByteArray());
        // Write also gives the message a one-minute TimeToBeReceived, besides storing the bytes as
        // its body.
        Assert.Equal(TimeSpan.FromMinutes(1), message.TimeToBeReceived);
        message.BodyStream.Position = 0; // the queue hands the receiver the body from its start
        var bytes = (byte[])formatter.Read(message);

        Assert.Equal(GMS_LOGALM.MessageLen, bytes.Length);
        // m_EventNo 0x01020304 sits at bytes 23 to 26, most significant byte first.
        Assert.Equal(new byte[] { 1, 2, 3, 4 }, new ArraySegment<byte>(bytes, 23, 4));
        var back = new GMS_LOGALM(bytes);
        // The function code comes back as 0xFF; the user-defined alarm yields message type 5 and
        // alarm type 7, its constructor argument.
        Assert.Equal(0xFF, back.FunctionCode);
        Assert.Equal(5, back.m_almMsg.MessageType);
        Assert.Equal(7, back.m_almMsg.AlarmType);
        Assert.Equal(0x01020304u, back.m_EventNo);
        Assert.Equal(200, back.Priority);
        Assert.Equal(4, back.m_ConsoleNo);
        Assert.Equal(5, back.m_User1);
        Assert.Equal(new byte[] { 3, 1, 2, 9 }, new[] { back.m_almMsg.m_BC, back.m_almMsg.m_A1, back.m_almMsg.m_A2, back.m_almMsg.m_Port });
    }

    [Fact]
    public void DayOfMonthIsPackedIntoTheTimeBytes()
    {
        var alarm = new GMS_ALMDATAMSG();
        alarm.SetTime(21, 13, 45, 30); // 21 = 10101b
        Assert.Equal(13 | 0x20, alarm.m_hh);
        Assert.Equal(45 | 0x40, alarm.m_mm);
        Assert.Equal(30 | 0x40, alarm.m_ss);
    }
}
