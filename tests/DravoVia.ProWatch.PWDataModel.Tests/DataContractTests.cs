/*
 * Round-trips data contracts through DataContractSerializer as UTF-8 XML text, checking both the
 * text on the wire and the values read back.
 */
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using DravoVia.ProWatch.PWDataModel.DataContracts;
using DravoVia.ProWatch.PWDataModel.StatusContracts;
using Xunit;

public class DataContractTests
{
    private static string Write<T>(T value)
    {
        using (var stream = new MemoryStream())
        {
            // The serializer is built for T, the declared type, so the root element and contract
            // are those of that type.
            new DataContractSerializer(typeof(T)).WriteObject(stream, value);
            return Encoding.UTF8.GetString(stream.ToArray());
        }
    }

    private static T Read<T>(string xml)
    {
        using (var stream = new MemoryStream(Encoding.UTF8.GetBytes(xml)))
            return (T)new DataContractSerializer(typeof(T)).ReadObject(stream);
    }

    [Fact]
    public void StatusReplyWithCardsTravelsAndReadsBack()
    {
        var reply = new PwStatusQueryCards
        {
            TransStatus = PwStatus.pwTransStatus.Fail,
            QueryCount = 1,
            Cards = new List<PwCard>
            {
                new PwCard { CardNumber = "1001", CardStatus = PwCard.pwCardStatus.pwLost, Company = new PwCompany { Description = "Acme" } }
            }
        };

        var xml = Write(reply);
        var back = Read<PwStatusQueryCards>(xml);

        // Enum values are written by member name, so the raw XML must contain those names as
        // element text.
        Assert.Contains(">Fail<", xml);
        Assert.Contains(">pwLost<", xml);
        Assert.Equal(PwStatus.pwTransStatus.Fail, back.TransStatus);
        Assert.Equal("1001", back.Cards[0].CardNumber);
        Assert.Equal(PwCard.pwCardStatus.pwLost, back.Cards[0].CardStatus);
        Assert.Equal("Acme", back.Cards[0].Company.Description);
    }

    [Fact]
    public void AlarmStateAliasGoesOnTheWireUnderTheContractName()
    {
        // Only EventID and AlarmState are set; the alias pwStillUnackWait is expected to be
        // written as WAIT and to read back as WAIT.
        var disposition = new PwEventDisposition { EventID = "0x01", AlarmState = pwAlarmState.pwStillUnackWait };

        var xml = Write(disposition);

        Assert.Contains("<AlarmState>WAIT</AlarmState>", xml);
        Assert.Equal(pwAlarmState.WAIT, Read<PwEventDisposition>(xml).AlarmState);
    }
}
