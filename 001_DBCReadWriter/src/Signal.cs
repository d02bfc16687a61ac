/*
 * Holds one signal's bit position, length, byte order, sign, scaling, range and unit, parsed from
 * an SG_ line. The constructor reads tokens by position from a single-space split. It stores a big
 * endian start bit turned around within its byte, and WriteDBC undoes that with TurnInByte.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Globalization;
using System.Reflection;
using ZalviRio;

namespace DBC_ReadWriter
{
    public class Signal
    {
        // Private Fields
        private string m_SignalName;
        private int m_StartBit;
        private int m_Length;
        private double m_Min;
        private double m_Max;
        private double m_Gain;
        private double m_Offset;
        private string m_Unit;
        private bool m_BigEndian;
        private bool m_Signed;

        // Properties
        public string SignalName {
            get { return m_SignalName; }
            set { m_SignalName = value; }
        }
        public int StartBit {
            get { return m_StartBit; }
            set { m_StartBit = value; }
        }
        public int Length {
            get { return m_Length; }
            set { m_Length = value; }
        }
        public double Min {
            get { return m_Min; }
            set { m_Min = value; }
        }
        public double Max {
            get { return m_Max; }
            set { m_Max = value; }
        }
        public double Gain {
            get { return m_Gain; }
            set { m_Gain = value; }
        }
        public double Offset {
            get { return m_Offset; }
            set { m_Offset = value; }
        }
        public string Unit {
            get { return m_Unit; }
            set { m_Unit = value; }
        }
        public bool BigEndian {
            get { return m_BigEndian; }
            set { m_BigEndian = value; }
        }
        public bool Signed {
            get { return m_Signed; }
            set { m_Signed = value; }
        }    

        public Signal() { }

        /// <summary>
        /// Turns a bit number around within its byte (bit 7 of a byte becomes bit 0 and 0 becomes
        /// 7). Turning twice gives the number back, so WriteDBC uses it to undo the conversion.
        /// </summary>
        internal static int TurnInByte(int Bit)
        {
            // Bit 20 sits in byte 2 at position 4, giving 16 + 7 - 4 = 19, and 19 gives 20 again.
            return Bit / 8 * 8 + 7 - Bit % 8;
        }
        public Signal(string SignalLine)
        {
            try
            {
                // In " SG_ Speed : 0|16@1+ (0.1,0) [0|250] "km/h" Node" the leading space yields
                // an empty first token. That places the name at index 2, the bit layout at 4,
                // scaling at 5, range at 6 and unit at 7. A line without exactly that one leading
                // space shifts every index.
                string[] parts = SignalLine.Split(' ');
                
                // set signal name
                m_SignalName = parts[2].Replace(" ", "");
                // set unit of measurement
                m_Unit = parts[7].Replace(" ", "").Replace("\"", "");
                // set StartBit and Length
                string[] CSplit = parts[4].Split('|');
                // A start bit or length that is not a number throws; the catch below logs and
                // drops the error, leaving the remaining fields at their defaults.
                if (Int32.TryParse(CSplit[0], out int result1))
                {
                    m_StartBit = result1;
                }
                else
                {
                    throw new Exception("Start bit not a valid number");
                }
                string[] PartsSplit = CSplit[1].Split('@');
                if (Int32.TryParse(PartsSplit[0], out int result2))
                {
                    m_Length = result2;
                }
                else
                {
                    throw new Exception("Length not a valid number");
                }
                // set signed
                if (PartsSplit[1].Contains("-"))
                {
                    m_Signed = true;
                }
                // set endianness
                if (PartsSplit[1].Contains("0"))
                {
                    m_BigEndian = true;
                }

                // A big endian start bit is turned around within its byte, so 15 becomes 8 and 7
                // becomes 0; a start bit of 0 becomes 7.
                if (m_BigEndian)
                {
                    m_StartBit = TurnInByte(m_StartBit);
                }

                // Gain and offset come from "(gain,offset)" parsed with invariant culture; a value
                // that fails to parse stays 0.
                string[] DSplit = parts[5].Split(',');
                if (Double.TryParse(DSplit[0].Replace("(", ""), NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out double result3))
                {
                    m_Gain = result3;
                }
                if (Double.TryParse(DSplit[1].Replace(")", ""), NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out double result4))
                {
                    m_Offset = result4;
                }

                // Min and max come from "[min|max]" the same way, so "[0|250]" gives 0 and 250.
                string[] ESplit = parts[6].Split('|');
                if (Double.TryParse(ESplit[0].Replace("[", ""), NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out double result5))
                {
                    m_Min = result5;
                }
                if (Double.TryParse(ESplit[1].Replace("]", ""), NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out double result6))
                {
                    m_Max = result6;
                }
            }
            catch (Exception ex)
            {
                // The Visual Basic error state is cleared again after logging and the exception is
                // not passed on, so the caller gets a Signal filled only up to the step that
                // failed.
                ProjectData.SetProjectError(ex);
                DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex);
                ProjectData.ClearProjectError();
            }
        }
    }
}
