/*
 * Checks the publisher queue framing and the event filters. Alarm builds a raw GMS_ALMMSG of
 * MessageLen bytes with only the function code, site and priority set. The tests feed it to the
 * queue message, the three filters and the point-call event. The last test checks how filter
 * ranges merge and combine.
 */
using System;
using System.Linq;
using System.Text;
using Solrovia.Gms.EventDispatching;
using Xunit;

public class EventDispatchingTests
{
    /// <summary>
    /// Byte 1 holds the function code, bytes 2 and 3 the site with the high byte first, and byte 27
    /// the priority; all other bytes stay zero. Site reads signed, so high 0x80 and low 1 give
    /// 0x8001, which is -32767.
    /// </summary>
    static GMS_ALMMSG Alarm(byte fc, byte siteHigh, byte siteLow, byte priority)
    {
        var bytes = new byte[GMS_ALMMSG.MessageLen];
        bytes[1] = fc;
        bytes[2] = siteHigh;
        bytes[3] = siteLow;
        bytes[27] = priority;
        return new GMS_ALMMSG(bytes);
    }

    [Fact]
    public void QueueMessageFramesHeaderSenderAndPayload()
    {
        var payload = Alarm(5, 0, 12, 3);
        var header = new PublisherQueueMessageHeader(PublisherQueueMessage.PublisherQueueMessageType._GMS_EVENT_, new byte[] { 9, 8, 7 });
        byte[] wire = new PublisherQueueMessage(header, payload).CreateQueueMessage();

        // The header comes first. Its length byte is 5 (length byte, type byte and three sender
        // bytes), followed by the type and then the sender. The payload comes after it, and
        // parsing returns the same header and payload bytes.
        Assert.Equal(new byte[] { 5, (byte)PublisherQueueMessage.PublisherQueueMessageType._GMS_EVENT_, 9, 8, 7 }, wire.Take(5));
        var back = new PublisherQueueMessage(wire);
        Assert.Equal(PublisherQueueMessage.PublisherQueueMessageType._GMS_EVENT_, back.Header.MessageType);
        Assert.Equal(new byte[] { 9, 8, 7 }, back.Header.SenderInfo);
        Assert.Equal(payload.ToByteArray(), back.RawPayload);
        Assert.Equal(12, new GMS_ALMMSG(back.RawPayload).Site);
    }

    [Fact]
    public void QueueMessageRulesForMissingParts()
    {
        var noSender = new PublisherQueueMessageHeader(PublisherQueueMessage.PublisherQueueMessageType._CARDACCESS_EVENT_, null);
        // Without a sender the header is three bytes: length 3, type value 6 and one zero byte in
        // the sender's place. A message without a payload is refused.
        Assert.Equal(new byte[] { 3, 6, 0 }, noSender.GetBytes());
        Assert.Throws<ApplicationException>(() => new PublisherQueueMessage(noSender, null));
    }

    [Fact]
    public void AlarmFilterChecksPrioritySiteAndFunctionCode()
    {
        // Priorities 1..5, sites 10..20, and a null third set that passes every value.
        var filter = new ALMMSG_FilterData(new[] { new Range(1, 5) }, new[] { new Range(10, 20) }, null);
        Assert.True(ALMMSG_Filter.Pass(Alarm(3, 0, 15, 2), filter));
        Assert.False(ALMMSG_Filter.Pass(Alarm(3, 0, 15, 9), filter));   // priority out of range
        Assert.False(ALMMSG_Filter.Pass(Alarm(3, 0, 30, 2), filter));   // site out of range
        Assert.True(ALMMSG_Filter.Pass(Alarm(18, 0, 30, 2), filter));   // alarm state: site not filtered
        Assert.False(ALMMSG_Filter.Pass(Alarm(3, 0x80, 1, 2), filter)); // negative site
        Assert.True(ALMMSG_Filter.Pass(Alarm(3, 0, 30, 9), null));      // no filter passes all
        Assert.False(new ALMMSG_FilterData(new Range[0], null, null).ContainsPriority(1)); // empty set passes nothing

        var actioned = new OperatorActionedEventInfo(Alarm(3, 0, 15, 2).ToByteArray());
        // The site set 15..15 accepts this event, while a third set of 4..4 rejects it, since it
        // holds none of the event's values 3, 15 and 2.
        Assert.True(OperatorActionedEventFilter.Pass(actioned, new OperatorActionedEventFilterData(null, new[] { new Range(15, 15) }, null)));
        Assert.False(OperatorActionedEventFilter.Pass(actioned, new OperatorActionedEventFilterData(null, null, new[] { new Range(4, 4) })));
    }

    [Fact]
    public void PointCallPassesOnlyItsDestination()
    {
        var text = Encoding.Unicode.GetBytes("Guard");
        // The point-call buffer is the alarm bytes, then one destination byte 42, then the text in
        // UTF-16; the filter passes it only for destination 42.
        var buffer = Alarm(3, 0, 1, 1).ToByteArray().Concat(new byte[] { 42 }).Concat(text).ToArray();
        var call = new PointCallEventInfo(buffer);
        Assert.Equal("Guard", call.CallInfo.Text);
        Assert.True(PointCallEventFilter.Pass(call, new PointCallEventFilterData(42, null)));
        Assert.False(PointCallEventFilter.Pass(call, new PointCallEventFilterData(41, null)));
    }

    [Fact]
    public void RangesMergeIntoTheirUnion()
    {
        var merged = Range.MergeTwoSetsOfRanges(new[] { new Range(1, 5), new Range(3, 9) }, new[] { new Range(10, 12), new Range(20, 30), new Range(22, 25) });
        // 1..5 and 3..9 overlap and 9 and 10 are adjacent, so 1..12 forms; 22..25 lies inside
        // 20..30. ToString lists the start and end of each merged range.
        Assert.Equal("1,12,20,30", Range.ToString(merged));

        // Combining takes the union of each set, and a null set serializes as []. Combining with
        // an all-null filter turns every set into pass-all.
        var combined = new OperatorInactionedEventFilterData(new[] { new Range(1, 2) }, null, null);
        combined.CombineWithOtherFilter(new OperatorInactionedEventFilterData(new[] { new Range(3, 4) }, new[] { new Range(7, 7) }, null));
        Assert.Equal("[1,4][][]", combined.ToSerializedString()); // a null (pass-all) set stays pass-all
        combined.CombineWithOtherFilter(new OperatorInactionedEventFilterData(null, null, null));
        Assert.Equal("[][][]", combined.ToSerializedString());
    }
}
