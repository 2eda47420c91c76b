/*
 * Checks that once the stop event is signalled, a request gets a reply with a fixed status and no
 * slides. The whole sequence runs in a separate AppDomain through StopRunner, a
 * MarshalByRefObject. This keeps the static stop flag inside that domain, and only the reply bytes
 * cross back.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Xml.Linq;
using Xunit;

namespace selraZo.Tests
{
    /// <summary>
    /// Runs in an AppDomain of its own: the stop flag is never reset, and it must not stop the
    /// extractions of the other tests.
    /// </summary>
    public class StopRunner : MarshalByRefObject
    {
        public byte[] ExtractAfterStop(string path, string thRoot)
        {
            var bridge = new almevia.almevia(800);
            // The loop below waits up to 100 × 100 ms, about ten seconds, for the named file to
            // appear.
            bridge.startStopWatch();
            string fifo = Path.Combine(Path.GetTempPath(), "Global_sbexteventMSPub");
            for (int i = 0; i < 100 && !File.Exists(fifo); i++)
                Thread.Sleep(100);
            // Another process signals the event, as the README shows.
            Process.Start("sh", "-c 'echo > " + fifo + "'").WaitForExit();
            // The request is sent only after the flag is seen, or after the same ten-second limit
            // has passed.
            for (int i = 0; i < 100 && !globs.stopExtracting; i++)
                Thread.Sleep(100);
            return bridge.handle_request("action=deck.pptx&path=" + Uri.EscapeDataString(path) + "&rel=" + Uri.EscapeDataString(thRoot)).Rxml;
        }
    }

    public class StopEventTests : IClassFixture<ThumbnailRoot>
    {
        readonly string thRoot;

        public StopEventTests(ThumbnailRoot root)
        {
            thRoot = root.Path;
        }

        [Fact]
        public void AfterTheStopEventExtractionsReturnAbstractAndNoSlides()
        {
            // Reusing the current setup information lets the new domain load the same test and
            // bridge assemblies.
            AppDomain domain = AppDomain.CreateDomain("stop", null, AppDomain.CurrentDomain.SetupInformation);
            var runner = (StopRunner)domain.CreateInstanceAndUnwrap(typeof(StopRunner).Assembly.FullName, typeof(StopRunner).FullName);

            XElement reply = ExtractionTests.Parse(runner.ExtractAfterStop(ExtractionTests.Deck, thRoot));

            Assert.Equal("Aspose.Slides abstract", (string)reply.Attribute("status"));
            Assert.Empty(reply.Elements("slide"));
        }
    }
}
