/*
 * Parses a VAL_ line such as VAL_ 100 Gear 0 "Park" 1 "Drive" ; into a message id, a name and a
 * list of value and description pairs. The id and name are the second and third space-separated
 * tokens. The pairs are found by walking the characters between spaces and double quotes.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ZalviRio;

namespace DBC_ReadWriter
{
    public class ValueType
    {
        // Members
        private string m_Name;
        private string m_MsgID;
        private List<ValTable_t> m_ValTable;


        // Properties
        public string Name
        {
            get => m_Name;
            set => m_Name = value;
        }
        public string MsgID
        {
            get => m_MsgID;
            set => m_MsgID = value;
        }
        public List<ValTable_t> ValTable
        {
            get => m_ValTable;
            set => m_ValTable = value;
        }


        // Structs
        public struct ValTable_t
        {
            public string Value;
            public string Description;
        }


        /// <summary>
        /// If the second token is not an unsigned number, the constructor returns with an empty
        /// table and no name or id. Other errors are logged and rethrown.
        /// </summary>
        public ValueType(string ValueTableString)
        {
            m_ValTable = new List<ValTable_t>();
            try
            {
                // Parse name and id
                string[] temp = Strings.Split(ValueTableString, " ");
                if (uint.TryParse(temp[1], out uint canId))
                {
                    m_MsgID = temp[1].Replace(" ", "");
                }
                else
                {
                    return;
                }
                m_Name = temp[2].Replace(" ", "");

                // Parse value table
                char[] Chars = ValueTableString.ToCharArray();
                int firstPos = 0;
                int lastPos = 0;
                int SpaceCount = 0;
                // 32, 34 and 59 in the comparisons below are the character codes of space, double
                // quote and semicolon. This loop stops at the third space, the one before the
                // first value; in the example above firstPos is 13.
                for (int j = 0; j < Chars.Length; j++)
                {
                    if (Chars[j] == 32)
                        SpaceCount++;

                    if (SpaceCount == 3)
                    {
                        firstPos = j;
                        break;
                    }
                }


                bool foundItem = true;
                // Each pass takes one pair: the value runs from firstPos to the next space, and
                // the description lies between the next two quotes. In the example, lastPos is 15,
                // so Value is the two characters from 13, the space and the 0, and Description is
                // Park.
                while (foundItem)
                {
                    foundItem = false;
                    for (int k = firstPos + 1; k < Chars.Length; k++)
                    {
                        if (Chars[k] == 32)
                        {
                            lastPos = k;
                            break;
                        }
                    }

                    for (int l = lastPos + 1; l < Chars.Length && !foundItem; l++)
                    {
                        if (Chars[l] == 34)
                        {
                            int firstStrPos = l + 1;
                            l++;
                            // The scan for the closing quote stops at a semicolon, the end marker
                            // of a VAL_ line.
                            while (!(Chars[l] == 59))
                            {
                                if (Chars[l] == 34)
                                {
                                    int lastStrPos = l;

                                    ValTable_t newItem;
                                    newItem.Value = ValueTableString.Substring(firstPos, (lastPos - firstPos));
                                    newItem.Description = ValueTableString.Substring(firstStrPos, lastStrPos - firstStrPos);
                                    m_ValTable.Add(newItem);

                                    // The next search starts just past the closing quote. After
                                    // the last pair no further quote follows, so foundItem stays
                                    // false and the loop stops.
                                    firstPos = lastStrPos + 1;
                                    lastPos = firstPos;
                                    foundItem = true;
                                    break;
                                }
                                l++;
                            }
                        }
                    }
                }
            }
            catch (Exception ex2)
            {
                ProjectData.SetProjectError(ex2);
                DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex2);
                throw ex2;
            }
        }
    }
}
