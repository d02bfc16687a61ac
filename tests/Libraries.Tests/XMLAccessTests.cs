using System.IO;
using ZalviRio;
using Xunit;

namespace Libraries.Tests
{
    public class XMLAccessTests
    {
        /// <summary>Write stores a Single value's type as "Single"; Read gives that type back.</summary>
        [Fact]
        public void SingleValueReadsBackAsSingle()
        {
            string file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".xml");
            var xml = new XMLAccess("Root");
            var result = XMLAccess.enumXMLAccessResult.OK;
            xml.CreateXMLDocument(file, ref result);
            var doc = xml.OpenXMLDocument(file);
            xml.WriteValue(doc, "Entry.Gain", "1.5", XMLAccess.enumXMLValueType.Single);
            xml.SaveXMLDocument(file, doc);

            var type = XMLAccess.enumXMLValueType.Null;
            Assert.Equal("1.5", xml.ReadValue(xml.OpenXMLDocument(file), "Entry.Gain", ref type));
            Assert.Equal(XMLAccess.enumXMLValueType.Single, type);
            File.Delete(file);
        }
    }
}
