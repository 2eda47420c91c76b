Imports System.IO
Imports System.Text.RegularExpressions
Imports Aspose.Slides
Imports Aspose.Slides.Pptx
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports NLog
Imports Xunit

''' <summary>
''' The merge behind the licence, through SlideMerger.Merge as Main calls it, on the decks in
''' tests/data; the merged files are read back with the presentation engine stand-in.
''' </summary>
Public Class SlideMergerTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temp folder, named with a fresh GUID, so repeated or
    ''' parallel runs never share input.json, progress.txt or merged files; Dispose deletes the
    ''' whole tree.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "merge-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly outputFolder As String = Path.Combine(folder, "out")
    ''' <summary>
    ''' The decks are read from a data folder beside the test binaries, so they must be copied into
    ''' the build output.
    ''' </summary>
    Private ReadOnly deck As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "deck.pptx")
    Private ReadOnly deck2 As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "deck2.pptx")

    Public Sub New()
        Directory.CreateDirectory(outputFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>Runs the merge of the entries; returns the JSON it prints.</summary>
    Private Function Merge(outputType As String, ParamArray entries As String()()) As JObject
        ' The entries are written as a JSON array of string arrays. In these tests the first entry
        ' is the template pair (path, slide id), which is empty for no template, and each later
        ' entry is path, slide id and display name.
        Dim input As String = Path.Combine(folder, "input.json")
        File.WriteAllText(input, JsonConvert.SerializeObject(entries))
        Dim printed As New StringWriter()
        ' Console.Out is swapped for a StringWriter because Merge prints its JSON reply to
        ' standard output. The Finally puts the original writer back even when Merge throws, so
        ' later tests still print normally.
        Dim console As TextWriter = System.Console.Out
        System.Console.SetOut(printed)
        Try
            ' The arguments follow the order Main takes them: input file, output type, output
            ' folder, then the work folder, where progress.txt is written.
            SlideMerger.Merge({input, outputType, outputFolder, folder}, LogManager.GetLogger("SlideMergerTests"))
        Finally
            System.Console.SetOut(console)
        End Try
        ' Parsing fails if Merge printed anything other than a single JSON object.
        Return JObject.Parse(printed.ToString())
    End Function

    Private Function Result(reply As JObject) As String
        ' The reply's "file" holds only a file name, which is resolved against the output folder.
        Return Path.Combine(outputFolder, reply("file").ToString())
    End Function

    ''' <summary>
    ''' Collects slide text depth first. Groups are recursed into, each auto shape adds its text
    ''' plus "|", and other shapes add nothing. For example, a group holding boxes "A" and "B" gives
    ''' "A|B|".
    ''' </summary>
    Private Shared Function Text(shapes As ShapeExCollection) As String
        Dim all As String = ""
        For index As Integer = 0 To shapes.Count - 1
            If TypeOf shapes(index) Is GroupShapeEx Then
                all &= Text(CType(shapes(index), GroupShapeEx).Shapes)
            ElseIf TypeOf shapes(index) Is AutoShapeEx Then
                all &= CType(shapes(index), AutoShapeEx).TextFrame.Text & "|"
            End If
        Next
        Return all
    End Function

    Private Shared Function ReadBack(file As String) As PresentationEx
        Using stream As FileStream = System.IO.File.OpenRead(file)
            Return New PresentationEx(stream)
        End Using
    End Function

    <Fact>
    Public Sub MainStopsAtTheLicence()
        ' SLIDE_MERGER_INI names this file, so the child process logs into the test folder.
        Dim ini As String = Path.Combine(folder, "merger.ini")
        File.WriteAllLines(ini, {"[Log]", "File = " & Path.Combine(folder, "merger.log"), "Level = INFO", "MaxArchives = 2"})
        File.WriteAllText(Path.Combine(folder, "input.json"), "[["""",""""],[""" & deck & """,""256"",""deck.pptx""]]")
        ' Runs the real executable under mono with a fifth argument, the licence. The asserts
        ' expect a nonzero exit, no "file" in the output, an empty output folder and no
        ' progress.txt, so the run must stop before any merging starts.
        Dim info As New ProcessStartInfo("mono", String.Join(" ", {Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SlideMerger.exe"),
            Path.Combine(folder, "input.json"), "pptx", outputFolder, folder, Convert.ToBase64String(New Byte(31) {})}))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        info.EnvironmentVariables("SLIDE_MERGER_INI") = ini
        Using merger As Process = Process.Start(info)
            Dim printed As String = merger.StandardOutput.ReadToEnd()
            ' Standard error is drained as well before waiting, so the child cannot block on a
            ' full pipe and make the 30-second wait fail.
            merger.StandardError.ReadToEnd()
            Assert.True(merger.WaitForExit(30000))
            Assert.NotEqual(0, merger.ExitCode)
            Assert.DoesNotContain("""file""", printed)
        End Using
        Assert.Empty(Directory.GetFiles(outputFolder))
        Assert.False(System.IO.File.Exists(Path.Combine(folder, "progress.txt")))
    End Sub

    <Fact>
    Public Sub OpenXmlMergeKeepsTheOrderAndClonesEachMasterOnce()
        ' The requested order is deck slide 258, then deck2 slide 256, then deck slide 256. The
        ' text asserts below check that the merged slides keep exactly this order.
        Dim reply As JObject = Merge("pptx", {"", ""}, {deck, "258", "deck.pptx"}, {deck2, "256", "deck2.pptx"}, {deck, "256", "deck.pptx"})

        Assert.Empty(reply("errors"))
        Assert.EndsWith(".pptx", reply("file").ToString())
        ' The file holds exactly the saving message, not an accumulation of earlier progress
        ' lines.
        Assert.Equal("Saving the merged presentation", System.IO.File.ReadAllText(Path.Combine(folder, "progress.txt")))
        Dim merged As PresentationEx = ReadBack(Result(reply))
        Assert.Equal(3, merged.Slides.Count)
        Assert.Equal("Tide gauge|Crane lease|Open questions|", Text(merged.Slides(0).Shapes))
        Assert.Equal("Pier Timeline|", Text(merged.Slides(1).Shapes))
        Assert.StartsWith("Harbour Budget 2027|", Text(merged.Slides(2).Shapes))
        Assert.Equal("Mention the storm repairs", Text(merged.Slides(2).NotesSlide.Shapes).TrimEnd("|"c))
        ' deck.pptx's master serves both of its slides; deck2.pptx brings its own.
        Assert.Equal(2, merged.Masters.Count)
        ' Comparing the master objects shows that both deck.pptx slides point to one shared
        ' master, not to one copy each.
        Assert.Equal(merged.Slides(0).LayoutSlide.MasterSlide, merged.Slides(2).LayoutSlide.MasterSlide)
        Assert.Contains("Port Authority", Text(merged.Slides(1).LayoutSlide.MasterSlide.Shapes))
    End Sub

    <Fact>
    Public Sub OpenXmlMergePutsEverySlideOnTheTemplateMaster()
        ' With deck2 slide 257 as the template, both deck.pptx slides end up on the template's
        ' master, and it is the only master left.
        Dim reply As JObject = Merge("pptx", {deck2, "257"}, {deck, "256", "deck.pptx"}, {deck, "257", "deck.pptx"})

        Assert.Empty(reply("errors"))
        Dim merged As PresentationEx = ReadBack(Result(reply))
        Assert.Equal(2, merged.Slides.Count)
        Assert.Equal(1, merged.Masters.Count)
        Assert.Contains("Port Authority", Text(merged.Slides(0).LayoutSlide.MasterSlide.Shapes))
        Assert.Contains("Port Authority", Text(merged.Slides(1).LayoutSlide.MasterSlide.Shapes))
    End Sub

    <Fact>
    Public Sub PdfOutputHasAPagePerSlide()
        Dim reply As JObject = Merge("pdf", {"", ""}, {deck2, "256", "deck2.pptx"}, {deck2, "257", "deck2.pptx"})

        Assert.Empty(reply("errors"))
        Dim pdf As String = System.IO.File.ReadAllText(Result(reply))
        Assert.StartsWith("%PDF-", pdf)
        ' The negative lookahead keeps the page-tree node "/Type /Pages" out of the count, so two
        ' slides must give exactly two page objects. The Tj check shows the slide text is drawn as
        ' text.
        Assert.Equal(2, Regex.Matches(pdf, "/Type /Page\b(?!s)").Count)
        Assert.Contains("(Piling starts in March) Tj", pdf)
    End Sub

    <Fact>
    Public Sub AnUnknownSlideIsReportedAndTheOthersAreMerged()
        ' Slide id 999 is not in the deck. The reported slide number is 0, and the display name is
        ' cut to its first 20 characters plus "...", while the valid slide is still merged.
        Dim reply As JObject = Merge("pptx", {"", ""}, {deck, "999", "a-very-long-deck-name-here.pptx"}, {deck, "257", "deck.pptx"})

        Assert.Equal({"Slide 0 of a-very-long-deck-nam... could not be merged"}, reply("errors").ToObject(Of String())())
        Assert.Equal(1, ReadBack(Result(reply)).Slides.Count)
    End Sub

    <Fact>
    Public Sub OldFormatMergeCarriesNotesAndAppliesTheTemplateMaster()
        ' The copies give the branch chosen by the "ppt" output type inputs with .ppt names; the
        ' template is deck2 slide 256.
        Dim oldDeck As String = Path.Combine(folder, "deck.ppt")
        Dim oldDeck2 As String = Path.Combine(folder, "deck2.ppt")
        System.IO.File.Copy(deck, oldDeck)
        System.IO.File.Copy(deck2, oldDeck2)

        Dim reply As JObject = Merge("ppt", {oldDeck2, "256"}, {oldDeck, "256", "deck.ppt"}, {oldDeck2, "257", "deck2.ppt"}, {oldDeck, "257", "deck.ppt"})

        Assert.Empty(reply("errors"))
        Assert.EndsWith(".ppt", reply("file").ToString())
        Dim merged As New Presentation(Result(reply))
        Assert.Equal(3, merged.Slides.Count)
        ' This API counts slide positions from 1.
        Dim first As Slide = merged.GetSlideByPosition(1)
        Assert.Equal("Harbour Budget 2027", first.Shapes(0).TextFrame.Paragraphs(0).Text)
        Assert.Equal("Mention the storm repairs", first.Notes.Text)
        Assert.Equal("", merged.GetSlideByPosition(2).Notes.Text)
        Assert.Equal("Numbers from October", merged.GetSlideByPosition(3).Notes.Text)
        For position As Integer = 1 To 3
            ' Each slide's master is looked up through its MasterId. All three must carry the
            ' template's "Port Authority" text.
            Dim master As Slide = merged.GetSlideById(merged.GetSlideByPosition(position).MasterId)
            Assert.Equal("Port Authority", master.Shapes(0).TextFrame.Paragraphs(0).Text)
        Next
    End Sub

    <Fact>
    Public Sub APathOverMaxPathIsOpenedThroughCreateFileW()
        ' Appends 60-character folder names until the path is longer than 260 characters, so the
        ' deck can only be reached through the long-path form.
        Dim longFolder As String = folder
        While longFolder.Length <= 260
            longFolder = Path.Combine(longFolder, New String("d"c, 60))
        End While
        Directory.CreateDirectory(longFolder)
        Dim longDeck As String = Path.Combine(longFolder, "deck.pptx")
        System.IO.File.Copy(deck, longDeck)

        Dim reply As JObject = Merge("pptx", {"", ""}, {longDeck, "256", "deck.pptx"})

        Assert.Empty(reply("errors"))
        Assert.Equal(1, ReadBack(Result(reply)).Slides.Count)
    End Sub
End Class
