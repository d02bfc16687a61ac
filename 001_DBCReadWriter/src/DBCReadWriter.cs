/*
 * Reads a DBC-style CAN description into lists of symbols, nodes, value tables and messages with
 * their signals, and writes messages and signals back out in the same text layout. ReadDBC hands
 * each line to ParseLine, which chooses a branch by the line's first space-separated token. For
 * the NS_ and BO_ blocks, ParseLine keeps reading from the same stream until a blank line.
 * WriteDBC writes a fixed header, then a BU_ line built from the messages' nodes, then one BO_
 * line per message followed by its SG_ lines. Every name written passes through ParseSigName,
 * which can set HasInvalidChars on the instance.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Reflection;
using Microsoft.VisualBasic.CompilerServices;
using ZalviRio;

namespace DBC_ReadWriter
{
    /// <summary>
    /// The lists are created once in the constructor and nothing clears them, so a second ReadDBC
    /// call on the same instance appends to what is already there.
    /// </summary>
    public class DBCReadWriter
    {
        // Constants
        private const string HeaderString =
            "VERSION \"\"" + "\r\n" +
            "\r\n" + "\r\n" +
            "NS_ :" + "\r\n" +
            "    NS_DESC_" + "\r\n" +
            "\tCM_" + "\r\n" +
            "\tBA_DEF_" + "\r\n" +
            "\tBA_" + "\r\n" +
            "\tVAL_" + "\r\n" +
            "\tCAT_DEF_" + "\r\n" +
            "\tCAT_" + "\r\n" +
            "\tFILTER" + "\r\n" +
            "\tBA_DEF_DEF_" + "\r\n" +
            "\tEV_DATA_" + "\r\n" +
            "\tENVVAR_DATA_" + "\r\n" +
            "\tSGTYPE_" + "\r\n" +
            "\tSGTYPE_VAL_" + "\r\n" +
            "\tBA_DEF_SGTYPE_" + "\r\n" +
            "\tBA_SGTYPE_" + "\r\n" +
            "\tSIG_TYPE_REF_" + "\r\n" +
            "\tVAL_TABLE_" + "\r\n" +
            "\tSIG_GROUP_" + "\r\n" +
            "\tSIG_VALTYPE_" + "\r\n" +
            "\tSIGTYPE_VALTYPE_" + "\r\n" +
            "\tBO_TX_BU_" + "\r\n" +
            "\tBA_DEF_REL_" + "\r\n" +
            "\tBA_REL_" + "\r\n" +
            "\tBA_DEF_DEF_REL_" + "\r\n" +
            "\tBU_SG_REL_" + "\r\n" +
            "\tBU_EV_REL_" + "\r\n" +
            "\tBU_BO_REL_" + "\r\n" + "\r\n" +
            "BS_:" + "\r\n" + "\r\n";

        // Members
        private string m_Version;
        private List<string> m_Symbols;
        private List<string> m_Nodes;
        private List<ValueType> m_valueTypes;
        private List<Message> m_Messages;

        /// <summary>
        /// Set by ParseSigName when a name written by WriteDBC held a character other than a
        /// letter, digit, underscore or space; nothing resets it, so it stays true for the rest of
        /// the instance's life.
        /// </summary>
        private bool m_HasInvalidChars;


        // Properties
        public string Version
        {
            get { return m_Version; }
        }
        public List<string> Symbols
        {
            get { return m_Symbols; }
        }
        public List<string> Nodes
        {
            get { return m_Nodes; }
        }
        public List<ValueType> valueTypes
        {
            get { return m_valueTypes; }
        }
        /// <summary>
        /// Returns the list itself, so messages a caller adds or removes here change what WriteDBC
        /// writes.
        /// </summary>
        public List<Message> Messages
        {
            get { return m_Messages; }
        }
        public bool HasInvalidChars
        {
            get { return m_HasInvalidChars; }
        }


        public DBCReadWriter()
        {
            m_Symbols = new List<string>();
            m_Nodes = new List<string>();
            m_valueTypes = new List<ValueType>();
            m_Messages = new List<Message>();
            m_HasInvalidChars = false;
        }


        public void ReadDBC(StreamReader FileStream)
        {
            try
            {
                while (!FileStream.EndOfStream)
                {
                    string DBCLine = FileStream.ReadLine();
                    // ParseLine may read further lines from the same stream itself, so one turn of
                    // this loop can consume a whole NS_ or BO_ block.
                    ParseLine(ref DBCLine, ref FileStream);
                }
            }
            catch (Exception ex)
            {
                // The exception is recorded in the Visual Basic runtime error state and logged
                // with the module's scope name, then rethrown with its stack trace kept.
                ProjectData.SetProjectError(ex);
                DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex);
                throw;
            }
        }


        public void WriteDBC(StreamWriter FileStream)
        {
            try
            {
                // The header is fixed text, so the written VERSION is always empty and the NS_
                // list is the built-in one, whatever ReadDBC read.
                FileStream.Write(HeaderString);


                // Write Nodes
                string nStr = "BU_:";
                // Nodes come from the messages, not from the Nodes list, and each is listed once
                // in order of first use: messages on nodes A, B, A give "BU_: A B".
                List<string> nList = new List<string>();
                foreach (Message canMessage in Messages)
                {
                    if (!(nList.Contains(canMessage.Node)))
                    {
                        nList.Add(canMessage.Node);
                    }
                }
                foreach (string node in nList)
                {
                    nStr += string.Format(" {0}", ParseSigName(node));
                }
                FileStream.WriteLine(nStr);
                FileStream.WriteLine();


                // Write messages
                foreach (Message message in Messages)
                {
                    // message line
                    string line = "BO_ ";
                    // Bit 31 marks an extended id, as Message's constructor expects when reading
                    // back: an extended MessageId of 100 is written as 2147483748, a standard one
                    // as 100.
                    line = line + ((uint)message.MessageId | (message.ExtendedID ? 0x80000000u : 0u)).ToString() + " ";
                    line = line + this.ParseSigName(message.Name) + ": ";
                    line = line + message.DLC.ToString() + " ";
                    line = line + this.ParseSigName(message.Node);
                    FileStream.WriteLine(line);

                    // signals
                    foreach (Signal signal in message.Signals)
                    {
                        // The single leading space gives an empty first token when Signal splits
                        // the line on spaces, which puts the name at the index Signal's
                        // constructor reads.
                        string SignalLine = " SG_ ";
                        SignalLine = SignalLine + this.ParseSigName(signal.SignalName) + " : ";
                        // For big endian signals the start bit is stored as counted from the top
                        // of its byte; turning it around within its byte again is the reverse of
                        // the conversion in Signal.
                        if (signal.BigEndian)
                        {
                            SignalLine = SignalLine + Signal.TurnInByte(signal.StartBit).ToString();
                        }
                        else
                        {
                            SignalLine = SignalLine + signal.StartBit.ToString();
                        }
                        SignalLine = SignalLine + "|";
                        SignalLine = SignalLine + signal.Length.ToString();
                        SignalLine = SignalLine + "@";
                        // @0 marks big endian and @1 little endian, the digit Signal's constructor
                        // tests for.
                        if (signal.BigEndian)
                        {
                            SignalLine = SignalLine + "0";
                        }
                        else
                        {
                            SignalLine = SignalLine + "1";
                        }
                        if (signal.Signed)
                        {
                            SignalLine = SignalLine + "- (";
                        }
                        else
                        {
                            SignalLine = SignalLine + "+ (";
                        }
                        // Invariant culture writes a decimal point rather than a comma, matching
                        // the invariant parsing in Signal.
                        SignalLine = SignalLine + signal.Gain.ToString(CultureInfo.InvariantCulture) + ",";
                        SignalLine = SignalLine + signal.Offset.ToString(CultureInfo.InvariantCulture) + ") [";
                        SignalLine = SignalLine + signal.Min.ToString(CultureInfo.InvariantCulture) + "|";
                        SignalLine = SignalLine + signal.Max.ToString(CultureInfo.InvariantCulture) + "] \"";
                        SignalLine = SignalLine + signal.Unit;
                        // The message's own sending node is written as the signal's receiver.
                        SignalLine = SignalLine + string.Format("\" {0}", this.ParseSigName(message.Node));
                        FileStream.WriteLine(SignalLine);
                    }
                    // The blank line ends the BO_ block, which is where ParseLine stops collecting
                    // signals for this message.
                    FileStream.WriteLine();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex);
                throw ex;
            }
        }


        private void ParseLine(ref string DBCLine, ref StreamReader FileStream)
        {
            // The comparison is case-insensitive. A line starting with a space or tab has an empty
            // first token and falls to default, so indented SG_ lines are picked up only inside
            // the BO_ branch.
            string DBCtype = DBCLine.Split(' ')[0].ToLower();
            switch (DBCtype)
            {
                case "version":
                    // Only the second token is kept, with quotes and spaces removed: VERSION "1.0"
                    // gives 1.0 and VERSION "" gives an empty string.
                    m_Version = DBCLine.Split(' ')[1].Replace("\"", "").Replace(" ", "");
                    break;


                case "ns_":
                    // Collects the following lines, with spaces and tabs removed, until a blank
                    // line or end of stream; the blank line is consumed.
                    while (!(FileStream.EndOfStream))
                    {
                        string tmpStr = FileStream.ReadLine();
                        if (tmpStr == "")
                        {
                            break;
                        }
                        m_Symbols.Add(tmpStr.Replace(" ", "").Replace("\t", ""));
                    }
                    break;


                case "bs_:":
                    break;


                case "bu_:":
                    // Every token after BU_: is added. These nodes are kept apart from the node
                    // names that WriteDBC derives from the messages.
                    string[] nodeParts = DBCLine.Split(' ');
                    var lastIndex = nodeParts.Length - 1;
                    for (int i = 1; i <= lastIndex; i++)
                    {
                        m_Nodes.Add(nodeParts[i]);
                    }
                    break;


                case "bo_":
                    Message newMessage;
                    bool nextMessage;

                    // Each pass builds one message from DBCLine and reads its SG_ lines. A
                    // following BO_ line closes the current message and restarts the loop with
                    // that line, so messages with no blank line between them are all read here. A
                    // blank line, end of stream or any other line ends the block; such another
                    // line has already been read and never reaches the switch.
                    do
                    {
                        newMessage = new Message(DBCLine);
                        nextMessage = false;
                        while (!(FileStream.EndOfStream))
                        {
                            string tmpStr = FileStream.ReadLine();
                            if (tmpStr == "")
                            {
                                break;
                            }
                            if (tmpStr.ToLower().TrimStart().StartsWith("sg_"))
                            {
                                newMessage.AddSignal(tmpStr);
                            }
                            else if (tmpStr.ToLower().TrimStart().StartsWith("bo_"))
                            {
                                // Messages whose id is 0, including ids that failed to parse, are
                                // not stored.
                                if (newMessage.MessageId != 0)
                                {
                                    m_Messages.Add(newMessage);
                                }
                                DBCLine = tmpStr;
                                nextMessage = true;
                                break;
                            }
                            else
                                break;
                        }
                    } while (nextMessage);
                    // Adds the last message of the block, or its only one. A message stored in the
                    // BO_ branch above was already replaced by a new one, so none is added twice.
                    if (newMessage.MessageId != 0)
                    {
                        m_Messages.Add(newMessage);
                    }
                    break;


                case "sg_":
                    break;


                case "val_":
                    // Each VAL_ line becomes one value table; ValueType does the parsing.
                    ValueType newValueType = new ValueType(DBCLine);
                    m_valueTypes.Add(newValueType);
                    break;


                default:
                    break;
            }
        }


        /// <summary>
        /// Maps each character outside 0-9, A-Z, a-z and underscore to an underscore: "Engine
        /// Speed" becomes "Engine_Speed" and "Temp-1" becomes "Temp_1". Only the second sets
        /// HasInvalidChars, because a space is replaced without raising the flag. Letters outside
        /// ASCII are replaced as well.
        /// </summary>
        private string ParseSigName(string SigName)
        {
            string correctedSigName = "";
            foreach (char sigChar in SigName)
            {
                char c = sigChar;
                if ( !((c >= '0' && c <= '9') || (c >= 'A' && c <= 'Z')
                    || (c >= 'a' && c <= 'z') || c == '_') )
                {
                    if (c != ' ')
                    {
                        m_HasInvalidChars = true;
                    }
                    c = '_';
                }
                correctedSigName = correctedSigName + c.ToString();
            }
            return correctedSigName;
        }    
    }
}
