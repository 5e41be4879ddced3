/*
 * Runs the XML merge program through its assembly's entry point with a source folder and an output
 * path. The first test writes three files that each hold building B1 with a shared room R0 and one
 * room of its own. It expects a single room list holding R0 once plus R1 to R3. The second test
 * expects no output file when the folder holds no XML.
 */
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Xunit;

namespace CSharpTests
{
    public class XmlMergeTests
    {
        static readonly XNamespace ns = "http://www.fi2992.se/bygginfo_001";

        [Fact]
        public void RoomsOfAllFilesAreMergedUnderTheirBuilding()
        {
            string dir = TestFolder.Create();
            for (int i = 1; i <= 3; i++)
                new XDocument(new XElement(ns + "FI2002",
                    new XElement(ns + "BYGGNADSVERKET", new XAttribute("XMLID", "B1"),
                        new XElement(ns + "UTRYMMEN",
                            new XElement(ns + "UTRYMME", new XAttribute("XMLID", "R0")),
                            new XElement(ns + "UTRYMME", new XAttribute("XMLID", "R" + i))))))
                    .Save(Path.Combine(dir, "part" + i + ".xml"));
            // The output goes to a separate temp folder, keeping it out of the folder being
            // merged.
            string output = Path.Combine(TestFolder.Create(), "merged.xml");

            typeof(Torvirio.Lanmelix.XmlMerge.MainForm).Assembly.EntryPoint.Invoke(null, new object[] { new[] { dir, output } });

            // Single throws if the merged output holds more than one UTRYMMEN element, so the
            // rooms must end up under one building.
            var rooms = XDocument.Load(output).Descendants(ns + "UTRYMMEN").Single()
                .Elements(ns + "UTRYMME").Select(r => (string)r.Attribute("XMLID")).OrderBy(id => id);
            Assert.Equal(new[] { "R0", "R1", "R2", "R3" }, rooms);
        }

        [Fact]
        public void AFolderWithoutXmlFilesWritesNoOutput()
        {
            string output = Path.Combine(TestFolder.Create(), "merged.xml");

            typeof(Torvirio.Lanmelix.XmlMerge.MainForm).Assembly.EntryPoint.Invoke(null, new object[] { new[] { TestFolder.Create(), output } });

            Assert.False(File.Exists(output));
        }
    }
}
