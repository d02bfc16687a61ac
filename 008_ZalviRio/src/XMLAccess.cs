// Imports
using System;
using System.Xml;
using System.Text;
using System.Threading;
using System.IO;

namespace ZalviRio
{
    /// <summary>
    /// Reads and writes typed values in an XML file whose root element is named at construction,
    /// addressing them by dot-separated paths such as "Cfg.Port" that map to nested elements, each
    /// ending in a Value element holding "text~Type". An AllowAccess attribute on the root serves
    /// as an open/closed flag for the file. Most operations first try the instance mutex with
    /// repeated short waits and skip their work if it is never obtained.
    /// </summary>
    public class XMLAccess
    {
        // Constants
        private Mutex m_oXMLAxcessMutex;
        private const int m_iMutexWaitInterval = 100;
        /// <summary>
        /// Each retry loop calls WaitOne this many times with the 100 ms interval, so a caller
        /// waits roughly 5 seconds at most before the operation is skipped.
        /// </summary>
        private const int m_iMutexNumTrysBeforFail = 50;

        // Schnittstelleneigenschaften
        public object My { get; private set; }

        // Variablen
        private string m_sDocumentElementName = "";
        /// <summary>
        /// Splits stored text from its type name, as in "80~Int32"; a value that itself contains
        /// "~" splits into three parts, and Read then returns null for it.
        /// </summary>
        private readonly string m_sValueTypeSeperator = "~";
        /// <summary>
        /// Joins array cells, so {"a","b"} is stored as "a^b"; a cell containing "^" comes back
        /// split into extra cells.
        /// </summary>
        private readonly string m_sArraySeperator_1D = "^";
        /// <summary>
        /// Separates the rows of a two-dimensional array, e.g. "a^b|c^d" for a 2×2 array.
        /// </summary>
        private readonly string m_sArraySeperator_2D = "|";

        // Enum
        public enum enumXMLValueType : int
        {
            /// <summary>
            /// Write stores the member name via ToString and Read maps names back, so renaming a
            /// member changes the stored format; the numeric values are never written. Read reports
            /// Null for missing values and unknown type names.
            /// </summary>
            Null = -1,
            String = 0,
            Byte = 1,
            Int16 = 2,
            UInt16 = 3,
            Int32 = 4,
            UInt32 = 5,
            Int64 = 6,
            UInt64 = 7,
            Single = 8,
            Double = 9,
        }      

        /// <summary>
        /// Outcome codes for CreateXMLDocument and CheckXMLAccess; Mutex means the lock was not
        /// obtained within the retry limit, AttributeMissing that the root has no AllowAccess
        /// attribute.
        /// </summary>
        public enum enumXMLAccessResult : int
        {
            Mutex = -1,
            OK = 0,
            IOException = 1,
            XMLException = 2,
            AttributeMissing = 3,
        }

        /// <summary>
        /// The name is both the root element CreateXMLDocument writes and the first step of every
        /// XPath this class builds, so a file with a different root yields no matches.
        /// </summary>
        public XMLAccess(string sDocumentElementName)
        {
            // Unnamed mutex, not initially owned; it is private to this instance, so it orders
            // calls only among threads sharing this object, not across instances or processes.
            m_oXMLAxcessMutex = new Mutex(false);
            m_sDocumentElementName = sDocumentElementName;
        }

        public bool CheckXMLDocumentExists(string strFilename)
        {
            // File.Exists also returns false for a null, empty or malformed path and when the
            // caller lacks permission.
            if (File.Exists(strFilename))
                return true;
            else
                return false;
        }

        public bool DeleteXMLDocument(string strFilename)
        {
            // Returns false without touching anything when the file is absent; errors from
            // File.Delete, such as a file in use, reach the caller.
            if (File.Exists(strFilename))
            {
                File.Delete(strFilename);
                return true;
            }
            else
                return false;
        }

        public void CreateXMLDocument(string strFilename, ref enumXMLAccessResult eXMLAccessResult)
        {
            eXMLAccessResult = enumXMLAccessResult.OK;

            try
            {
                // Creates or overwrites the file with an XML declaration and an empty root
                // element, with no AllowAccess attribute yet; CheckXMLAccess reports
                // AttributeMissing until OpenXMLDocument or CloseXMLDocument adds it.
                XmlTextWriter xmlWriter = new XmlTextWriter(strFilename, Encoding.UTF8);
                xmlWriter.Formatting = Formatting.Indented;
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement(m_sDocumentElementName);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndDocument();
                xmlWriter.Flush();
                xmlWriter.Close();
            }
            catch (IOException e)
            {
                // I/O and XML errors are reported through the result code; any other exception is
                // rethrown to the caller.
                eXMLAccessResult = enumXMLAccessResult.IOException;
            }
            catch (XmlException e)
            {
                eXMLAccessResult = enumXMLAccessResult.XMLException;
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// Loads the file and writes AllowAccess="False" back to it before returning, so that
        /// CheckXMLAccess returns false until CloseXMLDocument. Returns null only if the lock is
        /// never obtained.
        /// </summary>
        public XmlDocument OpenXMLDocument(string strFilename)
        {            
            // The returned document already holds AllowAccess="False", so saving it with
            // SaveXMLDocument keeps the flag; save before CloseXMLDocument, which reloads the file
            // from disk.
            return AccessXMLDocument(strFilename, false);
        }

        /// <summary>
        /// Writes AllowAccess="True" to the file. Any unsaved changes in a loaded document are not
        /// part of this write.
        /// </summary>
        public void CloseXMLDocument(string strFilename)
        {
            AccessXMLDocument(strFilename, true);
        }

        public void SaveXMLDocument(string strFilename, XmlDocument oXmlDoc)
        {
            // Saves without taking the mutex, so it is not ordered against the other methods of
            // this class.
            oXmlDoc.Save(strFilename);
        }

        /// <summary>
        /// Loads the file, sets the root's AllowAccess attribute to "True" or "False"
        /// (Convert.ToString of the flag) and saves it straight back, all while holding the mutex.
        /// True comes from CloseXMLDocument and marks the file free; False comes from
        /// OpenXMLDocument and marks it in use.
        /// </summary>
        private XmlDocument AccessXMLDocument(string strFilename, bool blnOpenDocument)
        {
            XmlDocument xmlDoc = null;
            bool blnXMLOK = false;
            DateTime oStartWaitTime = DateTime.Now;
            TimeSpan iWaitTimeSpan = new TimeSpan(0);
            
            for (int i = 1; i <= m_iMutexNumTrysBeforFail; i++)
            {
                // WaitOne returns false after 100 ms without the lock; the loop then tries again,
                // up to 50 times.
                if (m_oXMLAxcessMutex.WaitOne(m_iMutexWaitInterval, false))
                {                    
                    xmlDoc = new XmlDocument();
                    // A null resolver keeps Load from fetching external resources, such as a DTD
                    // the file refers to.
                    xmlDoc.XmlResolver = null;
                    xmlDoc.Load(strFilename);

                    XmlElement xmlElement = xmlDoc.DocumentElement;
                    XmlAttribute xmlAttr = null;
                    xmlAttr = xmlElement.Attributes["AllowAccess"];
                    // Files made by CreateXMLDocument have no AllowAccess attribute yet, so it is
                    // added on first use.
                    if (xmlAttr == null){
                        xmlAttr = xmlDoc.CreateAttribute("AllowAccess");
                        xmlElement.SetAttributeNode(xmlAttr);
                    }
                    xmlAttr.Value = Convert.ToString(blnOpenDocument);
                    xmlDoc.Save(strFilename);
                    
                    m_oXMLAxcessMutex.ReleaseMutex();
                    blnXMLOK = true;                    
                    break;
                }
                else
                {
                    iWaitTimeSpan = DateTime.Now - oStartWaitTime;
                }
            }
            if (!blnXMLOK)
            {                
                iWaitTimeSpan = DateTime.Now - oStartWaitTime;                
            }

            // Null means the mutex was never obtained; load and save errors are not caught here
            // and reach the caller.
            if(blnXMLOK)
                return xmlDoc;
            else
                return null;
        }

        /// <summary>
        /// Returns the AllowAccess flag, where true means the file is closed and free to open.
        /// False is returned both when the file is in use and on failure, so callers must also
        /// check eXMLAccessResult for AttributeMissing, IOException, XMLException or Mutex.
        /// </summary>
        public bool CheckXMLAccess(string strFilename, ref enumXMLAccessResult eXMLAccessResult)
        {
            eXMLAccessResult = enumXMLAccessResult.OK;
            bool blnOpen = false;
            DateTime oStartWaitTime = DateTime.Now;
            TimeSpan iWaitTimeSpan = new TimeSpan(0);
            bool blnMutexOK = false;

            for (int i = 1; i <= m_iMutexNumTrysBeforFail; i++)
            {
                if (m_oXMLAxcessMutex.WaitOne(m_iMutexWaitInterval, false))
                {
                    try
                    {                        
                        XmlDocument xmlDoc = new XmlDocument();
                        xmlDoc.XmlResolver = null;
                        xmlDoc.Load(strFilename);

                        XmlElement xmlElement = xmlDoc.DocumentElement;
                        XmlAttribute xmlAttr = null;
                        xmlAttr = xmlElement.Attributes["AllowAccess"];
                        if (xmlAttr != null){
                            // Convert.ToBoolean accepts "True" or "False" in any letter case;
                            // other text throws FormatException, which the general catch rethrows.
                            blnOpen = Convert.ToBoolean(xmlAttr.Value);
                        }
                        else{
                            eXMLAccessResult = enumXMLAccessResult.AttributeMissing;
                        }
                    }
                    catch (IOException e)
                    {
                        // A missing file also lands here, since FileNotFoundException derives from
                        // IOException.
                        eXMLAccessResult = enumXMLAccessResult.IOException;
                    }
                    catch (XmlException e)
                    {
                        // Reached when the file is not well-formed XML.
                        eXMLAccessResult = enumXMLAccessResult.XMLException;                        
                    }
                    catch (Exception e){                        
                        throw e;
                    }
                    finally
                    {
                        // Runs on every path out of the try, including the rethrow, so the mutex
                        // is released before any exception leaves.
                        m_oXMLAxcessMutex.ReleaseMutex();
                    }

                    blnMutexOK = true;
                    break;                    
                }
                else{
                    iWaitTimeSpan = DateTime.Now - oStartWaitTime;                    
                }
            }
            if (!blnMutexOK)
            {                
                iWaitTimeSpan = DateTime.Now - oStartWaitTime;
                // All attempts failed; blnOpen stays false.
                eXMLAccessResult = enumXMLAccessResult.Mutex;
            }
            return blnOpen;
        }

        public void WriteValue(XmlDocument oXmlDoc, string sLocation, string sValue, enumXMLValueType eValueType)
        {            
            Write(oXmlDoc, sLocation, sValue, eValueType);
        }

        public void WriteValue(XmlDocument oXmlDoc, string sLocation, string sValue)
        {
            // Stored with the type tag String, e.g. "abc~String".
            Write(oXmlDoc, sLocation, sValue, enumXMLValueType.String);
        }

        public void WriteArray_1D(XmlDocument oXmlDoc, string sLocation, string[] sValue)
        {
            WriteArray_1D(oXmlDoc, sLocation, sValue, enumXMLValueType.String);
        }

        public void WriteArray_1D(XmlDocument oXmlDoc, string sLocation, string[]sValue, enumXMLValueType eValueType)
        {
            // String.Join gives "" for an empty array, which ReadArray_1D returns as one empty
            // cell, not an empty array.
            string sSingleValue = String.Join(m_sArraySeperator_1D, sValue);
            Write(oXmlDoc, sLocation, sSingleValue, eValueType);
        }

        /// <summary>
        /// Flattens rows with "|" and the cells of each row with "^": a 2×3 array {{a,b,c},{d,e,f}}
        /// becomes "a^b^c|d^e^f".
        /// </summary>
        public void WriteArray_2D(XmlDocument oXmlDoc, string sLocation, string[,] sValue, enumXMLValueType eValueType)
        {
            string sSingleValue = "";
            // iUpper1 is the last row index (dimension 0) and iUpper0 the last column index
            // (dimension 1).
            int iUpper1 = sValue.GetUpperBound(0);
            int iUpper0 = sValue.GetUpperBound(1);

            for (int i1 = 0; i1 <= iUpper1; i1++)
            {                
                for (int i0 = 0; i0 <= iUpper0; i0++)
                {
                    // A null cell adds nothing to the string, so it reads back as an empty string.
                    sSingleValue = sSingleValue + sValue[i1,i0];
                    // Separators go only between cells and between rows, never after the last one.
                    if (i0 != iUpper0)
                    {
                        sSingleValue = sSingleValue + m_sArraySeperator_1D;
                    }
                }
                if (i1 != iUpper1)
                {
                    sSingleValue = sSingleValue + m_sArraySeperator_2D;
                }
            }
            Write(oXmlDoc, sLocation, sSingleValue, eValueType);
        }

        public string ReadValue(XmlDocument oXmlDoc, string sLocation, ref enumXMLValueType eValueType)
        {
            return Read(oXmlDoc, sLocation, ref eValueType);
        }

        /// <summary>
        /// The type is discarded; use the ref overload to learn it.
        /// </summary>
        public string ReadValue(XmlDocument oXmlDoc, string sLocation)
        {
            enumXMLValueType eValueType = enumXMLValueType.Null;
            return Read(oXmlDoc, sLocation, ref eValueType);
        }

        public string[] ReadArray_1D(XmlDocument oXmlDoc, string sLocation)
        {
            enumXMLValueType eValueType = enumXMLValueType.Null;
            return ReadArray_1D(oXmlDoc, sLocation, ref eValueType);
        }

        public string[] ReadArray_1D(XmlDocument oXmlDoc, string sLocation, ref enumXMLValueType eValueType)
        {
            string sRead = Read(oXmlDoc, sLocation, ref eValueType);
            if (sRead != null)
            {
                // Splitting "a^b" gives {"a","b"}; an empty stored value gives {""}.
                return sRead.Split(Convert.ToChar(m_sArraySeperator_1D));
            }
            else
            {
                return null;
            }
        }

        public string[,] ReadArray_2D(XmlDocument oXmlDoc, string sLocation, ref enumXMLValueType eValueType)
        {
            string sRead = Read(oXmlDoc, sLocation, ref eValueType);
            if (sRead != null)
            {
                // The column count is taken from the first row, so a later row with fewer cells
                // throws IndexOutOfRangeException and extra cells in later rows are ignored.
                string[] sRead2D = sRead.Split(Convert.ToChar(m_sArraySeperator_2D));
                int iUpper1 = sRead2D.GetUpperBound(0);
                int iUpper0 = sRead2D[0].Split(Convert.ToChar(m_sArraySeperator_1D)).GetUpperBound(0);

                // GetUpperBound gives the last index, so adding one gives the sizes: "a^b^c|d^e^f"
                // yields a 2×3 array.
                string[,] sReturn = new string[iUpper1 + 1, iUpper0 + 1];

                for (int i1 = 0; i1 <= iUpper1; i1++)
                {
                    string[] sReadSingle = sRead2D[i1].Split(Convert.ToChar(m_sArraySeperator_1D));
                    for (int i0 = 0; i0 <= iUpper0; i0++)
                    {
                        sReturn[i1,i0] = sReadSingle[i0];
                    }
                }
                return sReturn;
            }
            else
            {
                return null;
            }
        }
        

        /// <summary>
        /// Checks every prefix of the dotted path, e.g. "A.B" tests /Root/A and then /Root/A/B, and
        /// returns false if any of them is missing. Unlike Read and Write it does not strip spaces
        /// from the path.
        /// </summary>
        public bool CheckLocationExists(XmlDocument oXmlDoc, string sLocation)
        {
            bool blnMissingLocation = false;
            bool blnMutexOK = false;
            DateTime oStartWaitTime = DateTime.Now;
            TimeSpan iWaitTimeSpan = new TimeSpan(0);

            for (int i = 1; i <= m_iMutexNumTrysBeforFail; i++)
            {
                if (m_oXMLAxcessMutex.WaitOne(m_iMutexWaitInterval, false))
                {                    
                    XmlElement xmlDocRoot = oXmlDoc.DocumentElement;
                    string[] sLocationParts = sLocation.Split(Convert.ToChar("."));
                    string sSelectLocation = "/" + m_sDocumentElementName;

                    for (int i1 = 0; i1 <= sLocationParts.GetUpperBound(0); i1++)
                    {
                        sSelectLocation = sSelectLocation + "/" + sLocationParts[i1];
                        // An XPath starting with "/" is evaluated from the document root even
                        // though it is called on the root element.
                        if (xmlDocRoot.SelectSingleNode(sSelectLocation) == null)                        
                                blnMissingLocation = true;                        
                    }

                    m_oXMLAxcessMutex.ReleaseMutex();
                    blnMutexOK = true;
                    break;
                }
                else{
                    iWaitTimeSpan = DateTime.Now - oStartWaitTime;                    
                }
            }
            if (!blnMutexOK)
            {                
                iWaitTimeSpan = DateTime.Now - oStartWaitTime;                
            }

            return !blnMissingLocation;
        }

        /// <summary>
        /// Creates each missing element along the dotted path without adding a Value element;
        /// existing elements are reused, and where several siblings share a name the first in
        /// document order is followed.
        /// </summary>
        public void AddLocation(XmlDocument oXmlDoc, string sLocation)
        {
            bool blnMutexOK = false;
            DateTime oStartWaitTime = DateTime.Now;
            TimeSpan iWaitTimeSpan = new TimeSpan(0);

            for (int i = 1; i <= m_iMutexNumTrysBeforFail; i++)
            {
                if (m_oXMLAxcessMutex.WaitOne(m_iMutexWaitInterval, false))
                {
                    XmlElement xmlDocRoot = oXmlDoc.DocumentElement;
                    string[] sLocationParts = sLocation.Split(Convert.ToChar("."));
                    string sSelectLocation = "/" + m_sDocumentElementName;

                    XmlNode xmlCurrentNode = xmlDocRoot;
                    for (int i1 = 0; i1 <= sLocationParts.GetUpperBound(0); i1++)
                    {
                        sSelectLocation = sSelectLocation + "/" + sLocationParts[i1];
                        XmlNode xmlSelectedNode = null;
                        xmlSelectedNode = xmlDocRoot.SelectSingleNode(sSelectLocation);
                        // Once one step is missing every later step is too, so the rest of the
                        // path nests under the element just created: "A.B.C" on an empty root
                        // builds A, then B inside A, then C inside B.
                        if (xmlSelectedNode == null)
                        {
                            XmlElement xmlNewNode = oXmlDoc.CreateElement(sLocationParts[i1]);
                            xmlCurrentNode.AppendChild(xmlNewNode);
                            xmlCurrentNode = xmlNewNode;                          
                        }
                        else
                        {
                            xmlCurrentNode = xmlSelectedNode;                            
                        }
                    }

                    m_oXMLAxcessMutex.ReleaseMutex();
                    blnMutexOK = true;
                    break;
                }
                else{
                    iWaitTimeSpan = DateTime.Now - oStartWaitTime;
                }
            }
            if (!blnMutexOK)
            {                
                iWaitTimeSpan = DateTime.Now - oStartWaitTime;                
            }
        }

        public void RemoveLocation(XmlDocument oXmlDoc, string sLocation)
        {
            bool blnMutexOK = false;
            DateTime oStartWaitTime = DateTime.Now;
            TimeSpan iWaitTimeSpan = new TimeSpan(0);

            for (int i = 1; i <= m_iMutexNumTrysBeforFail; i++)
            {
                if (m_oXMLAxcessMutex.WaitOne(m_iMutexWaitInterval, false))
                {                    
                    XmlElement xmlDocRoot = oXmlDoc.DocumentElement;
                    string[] sLocationParts = sLocation.Split(Convert.ToChar("."));
                    string sSelectLocation = "/" + m_sDocumentElementName;

                    for (int i1 = 0; i1 <= sLocationParts.GetUpperBound(0); i1++)
                    {
                        sSelectLocation = sSelectLocation + "/" + sLocationParts[i1];
                    }
                    XmlNode xmlNode = null;
                    xmlNode = xmlDocRoot.SelectSingleNode(sSelectLocation);
                    // Only the full path is looked up; if it is missing the document is left
                    // unchanged.
                    if (xmlNode != null)
                    {
                        // RemoveAll clears the element's children and attributes but keeps the
                        // element itself, so CheckLocationExists still returns true for the path
                        // while Read returns null.
                        xmlNode.RemoveAll();
                    }

                    m_oXMLAxcessMutex.ReleaseMutex();
                    blnMutexOK = true;
                    break;
                }
                else{
                    iWaitTimeSpan = DateTime.Now - oStartWaitTime;                    
                }
            }
            if (!blnMutexOK)
            {                
                iWaitTimeSpan = DateTime.Now - oStartWaitTime;                
            }
        }

        /// <summary>
        /// Reads the Value element under the dotted path and splits its text on "~": "80~Int32"
        /// returns "80" with eValueType Int32. Returns null with type Null when the path or Value
        /// element is missing, the Value element is empty, or the text does not split into exactly
        /// two parts.
        /// </summary>
        private string Read(XmlDocument oXmlDoc, string sLocation, ref enumXMLValueType eValueType)
        {
            string sValue = null;
            // Reset first so every exit without a recognised value leaves the type as Null.
            eValueType = enumXMLValueType.Null;
            bool blnMutexOK = false;
            DateTime oStartWaitTime = DateTime.Now;
            TimeSpan iWaitTimeSpan = new TimeSpan(0);
            
                for (int i = 1; i <= m_iMutexNumTrysBeforFail; i++)
                {
                    if (m_oXMLAxcessMutex.WaitOne(m_iMutexWaitInterval, false))
                    {                        
                        XmlElement xmlDocRoot = oXmlDoc.DocumentElement;
                        // All spaces are removed, so "Cfg. Port" and "Cfg.Port" address the same
                        // element.
                        sLocation = sLocation.Replace(" ", "");
                        string[] sLocationParts = sLocation.Split(Convert.ToChar("."));
                        string sSelectLocation = "/" + m_sDocumentElementName;

                        for (int i1 = 0; i1 <= sLocationParts.GetUpperBound(0); i1++)
                        {
                            sSelectLocation = sSelectLocation + "/" + sLocationParts[i1];
                        }
                        // With root "Config", location "Cfg.Port" becomes
                        // "/Config/Cfg/Port/Value".
                        sSelectLocation = sSelectLocation + "/Value";
                        XmlNode xmlNode = null;
                        xmlNode = xmlDocRoot.SelectSingleNode(sSelectLocation);
                        string sSingleValue = null;
                        if (xmlNode != null)
                        {
                            if (xmlNode.HasChildNodes)
                            {
                                // Only the first child is read; a Value element written by Write
                                // holds a single text node.
                                sSingleValue = xmlNode.FirstChild.Value;
                            }
                        }
                        else
                        {
                            sSingleValue = null;
                        }
                        if (sSingleValue != null)
                        {
                            string[] sSplit = sSingleValue.Split(Convert.ToChar(m_sValueTypeSeperator));
                            if (sSplit.GetUpperBound(0) == 1)
                            {
                                sValue = sSplit[0];
                                switch(sSplit[1]){
                                case "String":
                                    eValueType = enumXMLValueType.String;
                                    break;
                                case "Byte":
                                    eValueType = enumXMLValueType.Byte;
                                    break;
                                case "Int16":
                                    eValueType = enumXMLValueType.Int16;
                                    break;
                                case "UInt16":
                                    eValueType = enumXMLValueType.UInt16;
                                    break;
                                case "Int32":
                                    eValueType = enumXMLValueType.Int32;
                                    break;
                                case "UInt32":
                                    eValueType = enumXMLValueType.UInt32;
                                    break;
                                case "Int64":
                                    eValueType = enumXMLValueType.Int64;
                                    break;
                                case "UInt64":
                                    eValueType = enumXMLValueType.UInt64;
                                    break;
                                case "Single":
                                // "Float" is also read as Single, though Write itself only emits
                                // enum member names.
                                case "Float":
                                    eValueType = enumXMLValueType.Single;
                                    break;
                                case "Double":
                                    eValueType = enumXMLValueType.Double;
                                    break;
                                // An unknown type name still returns the text, with type Null.
                                default:
                                    eValueType = enumXMLValueType.Null;
                                    break;
                                }
                            }
                        }

                        m_oXMLAxcessMutex.ReleaseMutex();
                        blnMutexOK = true;                        
                        break;
                    }
                    else
                    {
                        iWaitTimeSpan = DateTime.Now - oStartWaitTime;
                    }
                }
                if (!blnMutexOK)
                {                    
                    iWaitTimeSpan = DateTime.Now - oStartWaitTime;                    
                }
            
            return sValue;
        }

        /// <summary>
        /// Builds missing elements along the dotted path as AddLocation does, then puts "text~Type"
        /// into the Value element, creating it when needed: "Cfg.Port", "80", Int32 yields
        /// &lt;Cfg&gt;&lt;Port&gt;&lt;Value&gt;80~Int32&lt;/Value&gt;&lt;/Port&gt;&lt;/Cfg&gt;
        /// under the root. Only the in-memory document changes; SaveXMLDocument writes it out.
        /// </summary>
        private void Write(XmlDocument oXmlDoc, string sLocation, object oValue, enumXMLValueType eValueType)
        {
            bool blnMutexOK = false;
            DateTime oStartWaitTime = DateTime.Now;
            TimeSpan iWaitTimeSpan = new TimeSpan(0);
            
            for (int i = 1; i <= m_iMutexNumTrysBeforFail; i++)
            {
                if (m_oXMLAxcessMutex.WaitOne(m_iMutexWaitInterval, false))
                {                    
                    XmlElement xmlDocRoot = oXmlDoc.DocumentElement;
                    sLocation = sLocation.Replace(" ", "");
                    string[] sLocationParts = sLocation.Split(Convert.ToChar("."));
                    string sSelectLocation = "/" + m_sDocumentElementName;

                    // xmlCurrentNode tracks the deepest element reached so far, which is where a
                    // missing child gets appended.
                    XmlNode xmlCurrentNode = xmlDocRoot;
                    for (int i1 = 0; i1 <= sLocationParts.GetUpperBound(0); i1++)
                    {
                        sSelectLocation = sSelectLocation + "/" + sLocationParts[i1];
                        XmlNode xmlSelectedNode = null;
                        // Each step is looked up by its full path from the root, not relative to
                        // xmlCurrentNode.
                        xmlSelectedNode = xmlDocRoot.SelectSingleNode(sSelectLocation);
                        if (xmlSelectedNode == null)
                        {
                            XmlElement xmlNewNode = oXmlDoc.CreateElement(sLocationParts[i1]);
                            xmlCurrentNode.AppendChild(xmlNewNode);
                            xmlCurrentNode = xmlNewNode;
                        }
                        else
                        {
                            xmlCurrentNode = xmlSelectedNode;                            
                        }                        
                    }                    

                    XmlNode xmlNode;                    
                    // If the path has no Value element yet, one is created inside the last path
                    // element.
                    xmlNode = xmlDocRoot.SelectSingleNode(sSelectLocation + "/Value");
                    if (xmlNode == null)
                    {                        
                        XmlElement xmlNewNode = oXmlDoc.CreateElement("Value");
                        xmlCurrentNode.AppendChild(xmlNewNode);
                        xmlNode = xmlNewNode;
                    }
                    string sValue1 = "";
                    // A null value is stored as empty text, giving e.g. "~String".
                    if (oValue != null)
                    {
                        sValue1 = oValue.ToString();
                    }
                    // An existing text node is overwritten in place, so repeated writes replace
                    // the value instead of adding to it.
                    if (xmlNode.HasChildNodes)
                    {
                        xmlNode.FirstChild.Value = sValue1 + m_sValueTypeSeperator + eValueType.ToString();
                    }
                    else
                    {
                        // The text passed to CreateTextNode is replaced on the next line before
                        // the node is attached.
                        XmlText xmltext = oXmlDoc.CreateTextNode("Value");
                        xmltext.Value = sValue1 + m_sValueTypeSeperator + eValueType.ToString();
                        xmlNode.AppendChild(xmltext);
                    }
                    m_oXMLAxcessMutex.ReleaseMutex();
                    blnMutexOK = true;
                    break;
                }
                else{
                    iWaitTimeSpan = DateTime.Now - oStartWaitTime;                    
                }
            }
            if (!blnMutexOK)
            {                
                iWaitTimeSpan = DateTime.Now - oStartWaitTime;                
            }
        }
    }
}
