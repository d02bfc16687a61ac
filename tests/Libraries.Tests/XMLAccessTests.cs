using System.IO;
using ZalviRio;
using Xunit;

namespace Libraries.Tests
{
    public class XMLAccessTests
    {
        [Fact]
        public void WritesSavesAndReadsBackWithoutTypeArgument()
        {
            string file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".xml");
            var xml = new XMLAccess("Root");
            var result = XMLAccess.enumXMLAccessResult.OK;
            xml.CreateXMLDocument(file, ref result);
            Assert.Equal(XMLAccess.enumXMLAccessResult.OK, result);
            var doc = xml.OpenXMLDocument(file);
            xml.WriteValue(doc, "Entry.Description", "hello");
            xml.WriteArray_1D(doc, "HistoryList", new[] { "a", "b" });
            xml.WriteValue(doc, "Entry.Gain", "1.5", XMLAccess.enumXMLValueType.Single);
            xml.SaveXMLDocument(file, doc);

            var back = xml.OpenXMLDocument(file);
            Assert.Equal("hello", xml.ReadValue(back, "Entry.Description"));
            Assert.Equal(new[] { "a", "b" }, xml.ReadArray_1D(back, "HistoryList"));
            var type = XMLAccess.enumXMLValueType.Null;
            Assert.Equal("1.5", xml.ReadValue(back, "Entry.Gain", ref type));
            Assert.Equal(XMLAccess.enumXMLValueType.Single, type);
            Assert.Null(xml.ReadValue(back, "Entry.Missing"));
            File.Delete(file);
        }
    }
}
