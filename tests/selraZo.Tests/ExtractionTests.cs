/*
 * Exercises extract and extractEx directly, without request routing. Each takes a deck path, a
 * thumbnail root and a box size, and returns XML bytes with one slide element per slide. Parse and
 * Texts read that XML, and ImageSize opens the written PNGs to check their dimensions.
 * ThumbnailRoot is the class fixture: it creates the two-letter folder tree the thumbnails land in
 * and deletes it afterwards, so all facts in a class share one tree.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.IO.Packaging;
using System.Linq;
using System.Xml.Linq;
using Xunit;

namespace selraZo.Tests
{
    /// <summary>A thumbnail root prepared as a deployment prepares it: the folders AA to YY.</summary>
    public class ThumbnailRoot : IDisposable
    {
        /// <summary>
        /// A fresh GUID in N form keeps separate runs from colliding in the temp folder.
        /// System.IO.Path is written out in full because this field is itself named Path.
        /// </summary>
        public readonly string Path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "thumbs-" + Guid.NewGuid().ToString("N"));

        public ThumbnailRoot()
        {
            // Both letters run from A to Y inclusive, which gives 25 × 25 = 625 folders, AA
            // through YY; no Z folder is made.
            for (char first = 'A'; first <= 'Y'; first++)
                for (char second = 'A'; second <= 'Y'; second++)
                    Directory.CreateDirectory(System.IO.Path.Combine(Path, first.ToString() + second));
        }

        public void Dispose()
        {
            // The recursive delete also removes the thumbnails the tests wrote into the folders.
            Directory.Delete(Path, true);
        }
    }

    public class ExtractionTests : IClassFixture<ThumbnailRoot>
    {
        internal static readonly string Deck = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "deck.pptx");
        static readonly string WideDeck = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "deck2.pptx");
        readonly string thRoot;

        public ExtractionTests(ThumbnailRoot root)
        {
            thRoot = root.Path;
        }

        /// <summary>
        /// Loading from a stream lets the XML reader detect the encoding from the bytes, so
        /// non-Latin text needs no separate decode.
        /// </summary>
        internal static XElement Parse(byte[] reply)
        {
            return XDocument.Load(new MemoryStream(reply)).Root;
        }

        /// <summary>
        /// Returns one value per slide, in document order; a slide without that child element gives
        /// null rather than throwing.
        /// </summary>
        static string[] Texts(XElement reply, string name)
        {
            return reply.Elements("slide").Select(s => (string)s.Element(name)).ToArray();
        }

        Size ImageSize(string relative)
        {
            // The relative path must be a fixture folder name, a slash, a 36-character dashed GUID
            // and .png. The match is checked before the path is joined to the root.
            Assert.Matches("^[A-Y]{2}/[0-9a-f-]{36}\\.png$", relative);
            // Image.FromFile keeps the file open until the image is disposed, hence the using.
            using (var image = Image.FromFile(Path.Combine(thRoot, relative)))
                return image.Size;
        }

        [Fact]
        public void ExtractReadsPropertiesSlidesTextNotesAndThumbnails()
        {
            XElement reply = Parse(Extractor.extract(Deck, thRoot, 1024));

            Assert.Equal(Deck, (string)reply.Attribute("path"));
            // On success, extract leaves status empty, whereas extractEx writes OK.
            Assert.Equal("", (string)reply.Attribute("status"));
            Assert.Equal("Ines Varga", (string)reply.Attribute("author"));
            Assert.Equal("Quarterly Review", (string)reply.Attribute("title"));
            Assert.Equal("Harbour budget", (string)reply.Attribute("subject"));
            Assert.Equal("ferries", (string)reply.Attribute("keywords"));
            Assert.Equal("Draft for the board", (string)reply.Attribute("comments"));
            // The old engine reads no content status.
            Assert.Equal("", (string)reply.Attribute("contentstatus"));
            Assert.Equal(new[] { "1", "2", "3" }, Texts(reply, "position"));
            Assert.Equal(new[] { "256", "257", "258" }, Texts(reply, "id"));
            string[] text = Texts(reply, "text");
            Assert.Equal("Harbour Budget 2027  Ferry fares rise four percent New pier opens in May", text[0]);
            // The second slide holds only table text, which extract skips; extractEx returns it in
            // the next test.
            Assert.Equal("", text[1]);
            Assert.Equal("Tide gauge  Crane lease   Open questions", text[2]);
            Assert.Equal(new[] { "Mention the storm repairs", "Numbers from October", "" }, Texts(reply, "notes"));
            XElement first = reply.Element("slide");
            // With a 1024 box, the 4:3 slide fills the width at 1024 × 768. The small thumbnail is
            // 200 × 150 here and also with the 2048 box below.
            Assert.Equal(new Size(1024, 768), ImageSize((string)first.Element("thumb")));
            Assert.Equal(new Size(200, 150), ImageSize((string)first.Element("thumb_small")));
        }

        [Fact]
        public void ExtractExAlsoReadsTablesAndContentStatus()
        {
            XElement reply = Parse(Extractor.extractEx(Deck, thRoot, 1024));

            Assert.Equal("OK", (string)reply.Attribute("status"));
            Assert.Equal("Draft", (string)reply.Attribute("contentstatus"));
            Assert.Equal(new[] { "1", "2", "3" }, Texts(reply, "position"));
            Assert.Equal(new[] { "256", "257", "258" }, Texts(reply, "id"));
            string[] text = Texts(reply, "text");
            Assert.Equal("Harbour Budget 2027  Ferry fares rise four percent New pier opens in May", text[0]);
            Assert.Equal("Route Riders Northbank 41200", text[1]);
            Assert.Equal("Tide gauge  Crane lease   Open questions", text[2]);
            Assert.Equal(new[] { "Mention the storm repairs", "Numbers from October", "" }, Texts(reply, "notes"));
        }

        [Fact]
        public void NonLatinTextIsKept()
        {
            string deck = Path.Combine(thRoot, "russian.pptx");
            // The test edits a copy inside the fixture folder, so the shared deck stays untouched
            // and the copy is deleted with the tree.
            File.Copy(Deck, deck, true);
            // Disposing the package saves the edited part before the extraction opens the file.
            using (Package package = Package.Open(deck))
            {
                PackagePart core = package.GetPart(new Uri("/docProps/core.xml", UriKind.Relative));
                string xml = new StreamReader(core.GetStream()).ReadToEnd();
                // The XML is read in full first; FileMode.Create then truncates the part, so no
                // bytes of the old, longer text remain.
                using (var writer = new StreamWriter(core.GetStream(FileMode.Create)))
                    writer.Write(xml.Replace("Quarterly Review", "Квартальный обзор"));
            }

            Assert.Equal("Квартальный обзор", (string)Parse(Extractor.extract(deck, thRoot, 800)).Attribute("title"));
        }

        [Fact]
        public void ThumbnailsOfAWideSlideFitTheBoxAndAreNeverEnlarged()
        {
            XElement wide = Parse(Extractor.extractEx(WideDeck, thRoot, 1024)).Element("slide");
            // The wide slide is bound by width: 1024 wide gives 576 high, a 16:9 ratio.
            Assert.Equal(new Size(1024, 576), ImageSize((string)wide.Element("thumb")));

            // A box wider than the slide's natural size scales the large one up, never the small one.
            XElement small = Parse(Extractor.extract(Deck, thRoot, 2048)).Element("slide");
            // 2048 × 1536 is the 4:3 slide scaled up to the full box width.
            Assert.Equal(new Size(2048, 1536), ImageSize((string)small.Element("thumb")));
            Assert.Equal(new Size(200, 150), ImageSize((string)small.Element("thumb_small")));
        }

        [Fact]
        public void AMissingFileGivesTheNotFoundMessageAndNoSlides()
        {
            string missing = Path.Combine(thRoot, "missing.pptx");
            // Win32 error 2 means the file was not found. Its message text depends on the system
            // language, so the expected value is built the same way instead of being written out.
            string notFound = new Win32Exception(2).Message;
            foreach (byte[] bytes in new[] { Extractor.extract(missing, thRoot, 1024), Extractor.extractEx(missing, thRoot, 1024) })
            {
                XElement reply = Parse(bytes);
                Assert.Equal(notFound, (string)reply.Attribute("status"));
                Assert.Empty(reply.Elements("slide"));
            }
        }

        [Fact]
        public void ExtractThroughIExtract1()
        {
            // Only the extractpptx reply is expected to carry the table text of the second slide,
            // matching extractEx above.
            IExtract1 extract = new almevia.Extract();

            Assert.Equal(3, Parse(extract.extractppt(Deck, thRoot, 800)).Elements("slide").Count());
            Assert.Contains("Northbank", Texts(Parse(extract.extractpptx(Deck, thRoot, 800)), "text")[1]);
        }
    }
}
