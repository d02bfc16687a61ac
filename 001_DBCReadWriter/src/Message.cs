/*
 * Holds one CAN message's id, name, data length, sending node and signals, and builds them from a
 * BO_ line split on single spaces. The DBC reader adds SG_ lines to it through AddSignal, and the
 * writer reads the properties back.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Microsoft.VisualBasic.CompilerServices;
using ZalviRio;

namespace DBC_ReadWriter
{
    public class Message
    {
        private List<Signal> m_Signals = new List<Signal>();
        private int m_DLC;
        private string m_Name;
        private string m_Node;
        private bool m_ExtendedID;
        private int m_MessageId;

        public List<Signal> Signals
        {
            get { return m_Signals; }
            set { m_Signals = value; }
        }
        public int DLC
        {
            get { return m_DLC; }
            set { m_DLC = value; }
        }
        public string Name
        {
            get { return m_Name; }
            set { m_Name = value; }
        }
        public string Node
        {
            get { return m_Node; }
            set { m_Node = value; }
        }
        public bool ExtendedID
        {
            get { return m_ExtendedID; }
            set { m_ExtendedID = value; }
        }
        public int MessageId
        {
            get { return m_MessageId; }
            set { m_MessageId = value; }
        }

        public Message() { }
        /// <summary>
        /// Reads "BO_ id name: dlc node" by token position, so the colon must be joined to the
        /// name. An id that fails to parse leaves MessageId at 0, and a DLC that fails leaves DLC
        /// at 0. A line with fewer than four tokens throws, and the error is logged and rethrown.
        /// </summary>
        public Message(string MessageLine)
        {
            try
            {
                string[] parts = MessageLine.Split(' ');
                if (uint.TryParse(parts[1], out uint canId))
                {
                    // check for extended Id
                    if ((canId & 0x80000000) != 0)
                    {
                        m_ExtendedID = true;
                    }
                    m_MessageId = (int)(canId & 0x1FFFFFFF);
                }
                m_Name = parts[2].Replace(":", "").Replace(" ", "");
                if (uint.TryParse(parts[3], out uint dlc))
                {
                    m_DLC = (int)dlc;
                }
                if (parts.Length >= 5)
                {
                    m_Node = parts[4].Replace(" ", "");
                }
                else
                {
                    // Used when the line has no fifth token naming the sender.
                    m_Node = "Vector__XXX";
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex);
                throw;
            }
        }

        /// <summary>
        /// Signal's constructor logs and swallows its own parse errors, so a malformed line still
        /// adds a Signal holding only the fields parsed before the error.
        /// </summary>
        public void AddSignal(string SignalLine)
        {
            try
            {
                Signal newSignal = new Signal(SignalLine);
                m_Signals.Add(newSignal);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex);
                throw;
            }
        }
    }
}
