/*
 * Tests the bridge's request entry point: each test builds a query string, passes it to
 * handle_request and checks the returned status and XML bytes. The same deck is sent under
 * different actions to show which engine answers. Thumbnails go into the tree of the shared
 * ThumbnailRoot fixture.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using Xunit;

namespace selraZo.Tests
{
    public class AlmeviaTests : IClassFixture<ThumbnailRoot>
    {
        readonly string thRoot;
        /// <summary>
        /// xUnit builds the class afresh for each fact, so every test gets its own bridge.
        /// </summary>
        readonly almevia.almevia bridge = new almevia.almevia(800);

        public AlmeviaTests(ThumbnailRoot root)
        {
            thRoot = root.Path;
        }

        /// <summary>
        /// A null path or rel is left out of the query rather than sent empty. For example,
        /// Request("deck.pptx", deck, null) sends no rel key, and the failure test relies on that.
        /// </summary>
        almevia.CallResult Request(string action, string path, string rel)
        {
            string query = "action=" + Uri.EscapeDataString(action) + (path == null ? "" : "&path=" + Uri.EscapeDataString(path)) +
                (rel == null ? "" : "&rel=" + Uri.EscapeDataString(rel));
            return bridge.handle_request(query);
        }

        [Fact]
        public void HandleRequestRoutesByTheActionsEnding()
        {
            // pptx, ppt or potx: the old engine on path, which reads no tables.
            almevia.CallResult old = Request("deck.pptx", ExtractionTests.Deck, thRoot);
            Assert.Equal("success", old.Status);
            XElement reply = ExtractionTests.Parse(old.Rxml);
            Assert.Equal(3, reply.Elements("slide").Count());
            Assert.DoesNotContain("Northbank", reply.ToString());

            // txt, html or js: the Open XML engine on path.
            almevia.CallResult ex = Request("deck.txt", ExtractionTests.Deck, thRoot);
            Assert.Equal("success", ex.Status);
            reply = ExtractionTests.Parse(ex.Rxml);
            Assert.Equal(ExtractionTests.Deck, (string)reply.Attribute("path"));
            Assert.Contains("Northbank", reply.ToString());

            almevia.CallResult other = Request("deck.doc", ExtractionTests.Deck, thRoot);
            Assert.Equal("failure", other.Status);
            // For an unknown ending, the reply puts the action value in the path attribute, not
            // the file path.
            Assert.Equal("<Action type=\"EXTRACT\" path=\"deck.doc\"><NewAction type=\"PICTURE\" aspose-msg-id=\"0\"></NewAction></Action>", Encoding.UTF8.GetString(other.Rxml));
        }

        [Fact]
        public void AnExtractionThatThrowsGivesFailureXmlHoldingTheException()
        {
            // Without rel there is no thumbnail root, and the extraction throws.
            almevia.CallResult result = Request("deck.pptx", ExtractionTests.Deck, null);

            Assert.Equal("failure", result.Status);
            XElement action = XElement.Parse(Encoding.UTF8.GetString(result.Rxml));
            Assert.Equal(ExtractionTests.Deck, (string)action.Attribute("path"));
            // The exception's type name appears inside the NewAction text, so the check only looks
            // for a substring.
            Assert.Contains("ArgumentNullException", action.Element("NewAction").Value);
        }

        [Fact]
        public void InitPipeRefusesTheLicence()
        {
            string licence = Convert.ToBase64String(Encoding.UTF8.GetBytes("<License />"));
            // ThrowsAny passes for any exception type, so this test checks only that the call
            // throws.
            Assert.ThrowsAny<Exception>(() => bridge.init_pipe(licence));
        }
    }
}
