// Stand-in for FTDI's D2XX .NET wrapper (FTD2XX_NET.dll) and the USB CAN analyser behind it.
// It answers nothing by itself: when the environment variable FTD2XX_STANDIN names a folder it
// lists one analyser; bytes written to it are appended to the file "tx" in that folder, and bytes
// that someone appends to the file "rx" there are what the analyser sends. Without the variable
// it lists no device. Only the members that CalnoLin's IxbedorCAN calls are here.
using System;
using System.IO;

namespace FTD2XX_NET
{
    public class FTDI
    {
        public enum FT_STATUS { FT_OK, FT_INVALID_HANDLE, FT_DEVICE_NOT_FOUND, FT_DEVICE_NOT_OPENED, FT_IO_ERROR }
        public enum FT_DEVICE { FT_DEVICE_BM, FT_DEVICE_AM, FT_DEVICE_100AX, FT_DEVICE_UNKNOWN, FT_DEVICE_2232, FT_DEVICE_232R }
        public enum FT_DATA_BITS : byte { FT_BITS_7 = 7, FT_BITS_8 = 8 }
        public enum FT_STOP_BITS : byte { FT_STOP_BITS_1 = 0, FT_STOP_BITS_2 = 2 }
        public enum FT_PARITY : byte { FT_PARITY_NONE = 0 }
        public enum FT_FLOW_CONTROL : ushort { FT_FLOW_NONE = 0 }
        public enum FT_PURGE : uint { FT_PURGE_RX = 1, FT_PURGE_TX = 2 }

        public class FT_DEVICE_INFO_NODE
        {
            public FT_DEVICE Type;
            public string SerialNumber;
            public string Description;
        }

        const string Serial = "STANDIN1";
        string folder;
        long rxOffset;

        static string StandInFolder => Environment.GetEnvironmentVariable("FTD2XX_STANDIN");

        public bool IsOpen => folder != null;

        public FT_STATUS GetNumberOfDevices(ref uint devcount)
        {
            devcount = Directory.Exists(StandInFolder) ? 1u : 0u; // an unplugged analyser is not listed
            return FT_STATUS.FT_OK;
        }

        public FT_STATUS GetDeviceList(FT_DEVICE_INFO_NODE[] devicelist)
        {
            if (string.IsNullOrEmpty(StandInFolder)) return FT_STATUS.FT_DEVICE_NOT_FOUND;
            devicelist[0] = new FT_DEVICE_INFO_NODE { Type = FT_DEVICE.FT_DEVICE_232R, SerialNumber = Serial, Description = "Ixbedor CAN Analyser" };
            return FT_STATUS.FT_OK;
        }

        public FT_STATUS OpenBySerialNumber(string serialnumber)
        {
            if (string.IsNullOrEmpty(StandInFolder) || serialnumber != Serial) return FT_STATUS.FT_DEVICE_NOT_FOUND;
            folder = StandInFolder;
            rxOffset = 0;
            return FT_STATUS.FT_OK;
        }

        FT_STATUS Opened() => IsOpen ? FT_STATUS.FT_OK : FT_STATUS.FT_DEVICE_NOT_OPENED;

        public FT_STATUS SetBaudRate(uint BaudRate) => Opened();
        public FT_STATUS SetDataCharacteristics(FT_DATA_BITS DataBits, FT_STOP_BITS StopBits, FT_PARITY Parity) => Opened();
        public FT_STATUS SetFlowControl(FT_FLOW_CONTROL FlowControl, byte Xon, byte Xoff) => Opened();
        public FT_STATUS SetTimeouts(uint ReadTimeout, uint WriteTimeout) => Opened();
        public FT_STATUS SetLatency(byte Latency) => Opened();

        // There is no virtual COM port behind the stand-in.
        public FT_STATUS GetCOMPort(out string ComPortName)
        {
            ComPortName = "";
            return Opened();
        }

        // Purging the receive side drops what the analyser has sent so far.
        public FT_STATUS Purge(FT_PURGE purgemask)
        {
            if (!IsOpen) return FT_STATUS.FT_DEVICE_NOT_OPENED;
            if ((purgemask & FT_PURGE.FT_PURGE_RX) != 0) rxOffset = Math.Max(rxOffset, RxLength());
            return FT_STATUS.FT_OK;
        }

        long RxLength()
        {
            var rx = new FileInfo(Path.Combine(folder, "rx"));
            return rx.Exists ? rx.Length : 0;
        }

        // The folder going away is the analyser being unplugged.
        public FT_STATUS GetRxBytesAvailable(ref uint RxQueue)
        {
            RxQueue = 0;
            if (!IsOpen) return FT_STATUS.FT_DEVICE_NOT_OPENED;
            if (!Directory.Exists(folder)) return FT_STATUS.FT_IO_ERROR;
            RxQueue = (uint)Math.Max(0, RxLength() - rxOffset);
            return FT_STATUS.FT_OK;
        }

        public FT_STATUS Read(byte[] dataBuffer, uint numBytesToRead, ref uint numBytesRead)
        {
            numBytesRead = 0;
            if (!IsOpen) return FT_STATUS.FT_DEVICE_NOT_OPENED;
            try
            {
                using (var rx = new FileStream(Path.Combine(folder, "rx"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite | FileShare.Delete))
                {
                    rx.Position = rxOffset;
                    numBytesRead = (uint)rx.Read(dataBuffer, 0, (int)Math.Min(numBytesToRead, (uint)dataBuffer.Length));
                    rxOffset += numBytesRead;
                }
                return FT_STATUS.FT_OK;
            }
            catch (IOException) { return FT_STATUS.FT_IO_ERROR; }
        }

        public FT_STATUS Write(byte[] dataBuffer, int numBytesToWrite, ref uint numBytesWritten)
        {
            numBytesWritten = 0;
            if (!IsOpen) return FT_STATUS.FT_DEVICE_NOT_OPENED;
            try
            {
                using (var tx = new FileStream(Path.Combine(folder, "tx"), FileMode.Append, FileAccess.Write, FileShare.ReadWrite | FileShare.Delete))
                    tx.Write(dataBuffer, 0, numBytesToWrite);
                numBytesWritten = (uint)numBytesToWrite;
                return FT_STATUS.FT_OK;
            }
            catch (IOException) { return FT_STATUS.FT_IO_ERROR; }
        }

        public FT_STATUS Close()
        {
            folder = null;
            return FT_STATUS.FT_OK;
        }
    }
}
