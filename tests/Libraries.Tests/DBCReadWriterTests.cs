using System.IO;
using System.Text;
using DBC_ReadWriter;
using Xunit;

namespace Libraries.Tests
{
    public class DBCReadWriterTests
    {
        const string Dbc = "VERSION \"1\"\n\nNS_ :\n\tCM_\n\nBS_:\n\nBU_: ECU DASH\n\n" +
            "BO_ 256 EngineData: 8 ECU\n SG_ RPM : 0|16@1+ (0.25,0) [0|16000] \"rpm\" DASH\n SG_ Temp : 23|8@0- (1,-40) [-40|215] \"C\" DASH\n\n" +
            "BO_ 2147484160 Status: 4 DASH\n SG_ Gear : 0|4@1+ (1,0) [0|8] \"\" ECU\n\n" +
            "VAL_ 512 Gear 0 \"Neutral\" 1 \"First\" ;\n";

        static DBCReadWriter Read(string text)
        {
            var dbc = new DBCReadWriter();
            using (var sr = new StreamReader(new MemoryStream(Encoding.ASCII.GetBytes(text))))
                dbc.ReadDBC(sr);
            return dbc;
        }

        [Fact]
        public void ReadsWritesAndReadsBackAlike()
        {
            var first = Read(Dbc);
            Assert.Equal(2, first.Messages.Count);
            var rpm = first.Messages[0].Signals[0];
            Assert.Equal("RPM", rpm.SignalName);
            Assert.Equal(0.25, rpm.Gain);
            Assert.False(rpm.BigEndian);
            var temp = first.Messages[0].Signals[1];
            Assert.True(temp.BigEndian);
            Assert.True(temp.Signed);
            Assert.Equal(-40, temp.Offset);
            Assert.True(first.Messages[1].ExtendedID);
            Assert.Single(first.valueTypes);

            var ms = new MemoryStream();
            var sw = new StreamWriter(ms);
            first.WriteDBC(sw);
            sw.Flush();
            var second = Read(Encoding.ASCII.GetString(ms.ToArray()));
            Assert.Equal(first.Messages.Count, second.Messages.Count);
            for (int m = 0; m < first.Messages.Count; m++)
            {
                Assert.Equal(first.Messages[m].MessageId, second.Messages[m].MessageId);
                Assert.Equal(first.Messages[m].ExtendedID, second.Messages[m].ExtendedID);
                for (int s = 0; s < first.Messages[m].Signals.Count; s++)
                {
                    var a = first.Messages[m].Signals[s];
                    var b = second.Messages[m].Signals[s];
                    Assert.Equal(a.SignalName, b.SignalName);
                    Assert.Equal(a.StartBit, b.StartBit);
                    Assert.Equal(a.Length, b.Length);
                    Assert.Equal(a.BigEndian, b.BigEndian);
                    Assert.Equal(a.Signed, b.Signed);
                    Assert.Equal(a.Gain, b.Gain);
                    Assert.Equal(a.Offset, b.Offset);
                }
            }
        }
    }
}
