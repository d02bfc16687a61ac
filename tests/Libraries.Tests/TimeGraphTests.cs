using System;
using System.Linq;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Arction.WinForms.Charting;
using CalnoLin;
using TimeGraphControl;
using Xunit;

namespace Libraries.Tests
{
    public class TimeGraphTests
    {
        [Fact]
        public void ReceivedFrameBecomesNewestPoint()
        {
            var param = new CANProcessorMessages.CANParameter
            {
                Name = "TimeGraphTest Speed", MsgID = 0x123, Position = 0, Len = 16, Gain = 0.5,
                Type = CANProcessorMessages.EndianType.LITTLE_ENDIAN, MinViewable = 0, MaxViewable = 10000, Unit = "rpm"
            };
            CANProcessorMessages.Instance().AddNewCANParameter(param);
            var graph = new TimeGraph { GraphTitle = "TimeGraphTest" };
            graph.GraphSeriesString = param.Name;
            graph.UpdateControl();
            var chart = (LightningChartUltimate)graph.Controls.Find("TimeGraphTest", true).Single();

            // An analyser packet 0xC1: DLC 2, standard ID 0x123, data 34 12, then the low byte of the sum.
            byte[] packet = { 0xC1, 0x02, 0x23, 0x01, 0x00, 0x00, 0x34, 0x12, 0, 0, 0, 0, 0, 0, 0 };
            packet[14] = (byte)packet.Take(14).Sum(b => b);
            // The FTD2XX stand-in plays the analyser: what is appended to its rx file is what it sends.
            string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(folder);
            Environment.SetEnvironmentVariable("FTD2XX_STANDIN", folder);
            try
            {
                CANWrapper.Instance().Connect(CANWrapper.Instance().EnumerateDevices().Single(), (int)CANWrapper.enumBaud.BAUD_500k);
                File.WriteAllBytes(Path.Combine(folder, "rx"), packet);
                var series0 = chart.ViewXY.PointLineSeries[0];
                DateTime wait = DateTime.Now.AddSeconds(5);
                while (series0.Points.Count == 0 && DateTime.Now < wait)
                {
                    Application.DoEvents();
                    Thread.Sleep(10);
                }
            }
            finally
            {
                CANWrapper.Instance().Disconnect();
                CANProcessorMessages.Instance().RemoveCANParameter(param);
                Thread.Sleep(300);
                Environment.SetEnvironmentVariable("FTD2XX_STANDIN", null);
            }

            // The graph's UI timer moves queued points on to the chart.
            var series = chart.ViewXY.PointLineSeries[0];
            DateTime until = DateTime.Now.AddSeconds(5);
            while (series.Points.Count == 0 && DateTime.Now < until)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
            graph.Dispose();
            Assert.Equal(0x1234 * 0.5, series.Points.Last().Y);
        }
    }
}
