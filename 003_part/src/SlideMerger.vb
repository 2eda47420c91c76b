' Merges chosen slides from several presentation files into one new presentation or PDF, driven by
' command-line arguments. Main loads an INI configuration and sets up a rolling log file. It then
' decrypts a license passed as the fifth argument, applies it to the slides library and passes the
' arguments on to Merge. Merge reads a JSON list of slide entries and copies each slide into a new
' presentation, rewriting a progress file as it goes. It saves the result under a new GUID file
' name and prints a JSON object with that name and any error messages. OpenReadStream opens each
' source, calling CreateFileW directly for paths longer than MAX_PATH.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.Win32.SafeHandles
Imports Aspose.Slides.Export
Imports Newtonsoft.Json
Imports Nini.Config
Imports NLog
Imports NLog.Targets
Imports assp = Aspose.Slides
Imports asspp = Aspose.Slides.Pptx

Friend Class SlideMerger
    ''' <summary>
    ''' Paths longer than this many characters are opened through CreateFileW in OpenReadStream, and
    ''' the same length fixes the size of FindFileData.cFileName.
    ''' </summary>
    Friend Const MAX_PATH As Integer = 260
    ''' <summary>
    ''' Returning a SafeFileHandle lets the FileStream built on it own the native handle, so closing
    ''' the stream releases it; a VB Declare records the last Win32 error for
    ''' Marshal.GetLastWin32Error.
    ''' </summary>
    Friend Declare Unicode Function CreateFileW Lib "kernel32.dll" (lpFileName As String, dwDesiredAccess As FileAccessRights, dwShareMode As ShareMode, lpSecurityAttributes As IntPtr, dwCreationDisposition As CreationDisposition, dwFlagsAndAttributes As FileAttributesFlags, hTemplateFile As IntPtr) As SafeFileHandle

    Friend Shared INVALID_HANDLE_VALUE As IntPtr = New IntPtr(-1)
    Friend Shared FILE_ATTRIBUTE_DIRECTORY As Integer = 16
    Private Shared ReservedValue1 As String = StringTable.ReservedText1
    Private Shared ReservedValue2 As String = StringTable.ReservedText2
    ''' <summary>
    ''' Base64 text decoded in Main into the AES key and IV that decrypt the license passed in
    ''' args(4).
    ''' </summary>
    Private Shared LicenseKeyText As String = StringTable.LicenseKey
    Private Shared LicenseIvText As String = StringTable.LicenseIv

    ''' <summary>
    ''' Keeps drawing GUIDs in the 36-character hyphenated "D" form, followed by the extension,
    ''' until no file of that name exists in the folder. It returns only the file name, so callers
    ''' combine it with the folder themselves.
    ''' </summary>
    Private Shared Function GetUniqueFileName(folder As String, extension As String) As String
        Dim fileName, fullPath As String
        Do
            fileName = Guid.NewGuid().ToString("D") & extension
            fullPath = Path.Combine(folder, fileName)
        Loop While File.Exists(fullPath)
        Return fileName
    End Function

    ''' <summary>
    ''' A path of 300 characters takes the CreateFileW branch with a prefixed path, while one of
    ''' exactly 260 characters is opened by FileStream directly; either way the caller gets a
    ''' read-only stream it must close.
    ''' </summary>
    Private Shared Function OpenReadStream(filePath As String) As FileStream
        Dim stream As FileStream
        If filePath.Length > MAX_PATH Then
            Dim longPath As String
            If filePath.StartsWith(StringTable.UncPrefix) Then
                ' For a path starting with the UNC prefix, the first character is dropped before
                ' the long UNC prefix is prepended.
                longPath = StringTable.LongUncPrefix & filePath.Substring(1)
            Else
                longPath = StringTable.LongPathPrefix & filePath
            End If
            Dim handle As SafeFileHandle = CreateFileW(longPath, FileAccessRights.GenericRead, ShareMode.Read, IntPtr.Zero, CreationDisposition.OpenExisting, CType(0UI, FileAttributesFlags), IntPtr.Zero)
            ' The error code is captured right after the native call, before any other call can
            ' replace it, so the exception reports why CreateFileW failed.
            Dim lastError As Integer = Marshal.GetLastWin32Error()
            If handle.IsInvalid Then
                ' Merge wraps each per-slide open in a catch, so a failure here becomes an error
                ' entry for that slide rather than ending the run.
                Throw New Win32Exception(lastError)
            End If
            stream = New FileStream(handle, FileAccess.Read)
        Else
            stream = New FileStream(filePath, FileMode.Open, FileAccess.Read)
        End If
        Return stream
    End Function

    ''' <summary>
    ''' Opens the progress file in overwrite mode on every call, so it only ever holds the latest
    ''' message for whoever polls it.
    ''' </summary>
    Private Shared Sub WriteProgress(folder As String, text As String)
        Dim writer As New StreamWriter(Path.Combine(folder, StringTable.ProgressFileName))
        writer.Write(text)
        writer.Close()
    End Sub

    ''' <summary>
    ''' Expects at least five arguments: indexes 0 to 3 are read by Merge and index 4 is the base64
    ''' ciphertext of the license.
    ''' </summary>
    Friend Shared Sub Main(args As String())
        Dim logFile, levelName As String
        Dim appLogger As Logger = Nothing
        Dim maxArchives As Integer
        Dim exePath As String = ""
        Dim configPath As String = Environment.GetEnvironmentVariable(StringTable.ConfigVariable)
        Dim baseFolder As String
        ' When the environment variable is unset or empty, the config path is built from the
        ' folder two levels above the executable. For example, root\app\bin\tool.exe gives the
        ' base folder root\app, with the config folder and file name appended.
        If String.IsNullOrEmpty(configPath) Then
            exePath = Reflection.Assembly.GetEntryAssembly().Location
            baseFolder = Directory.GetParent(Directory.GetParent(exePath).FullName).FullName
            configPath = Path.Combine(baseFolder, StringTable.ConfigFolder, StringTable.ConfigFileName)
        End If
        Dim config As IConfigSource = New IniConfigSource(configPath)
        logFile = config.Configs(StringTable.LogSection).Get(StringTable.LogFileKey)
        ' The level name is upper-cased before matching, and any name that matches no case falls
        ' back to Warn.
        levelName = config.Configs(StringTable.LogLevelSection).Get(StringTable.LogLevelKey).ToUpper()
        maxArchives = Convert.ToInt32(config.Configs(StringTable.ArchiveSection).Get(StringTable.MaxArchivesKey))

        Dim level As LogLevel
        Select Case levelName
            Case StringTable.LevelDebug
                level = LogLevel.Debug
            Case StringTable.LevelInfo
                level = LogLevel.Info
            ' Two different names both select the Warn level.
            Case StringTable.LevelWarn, StringTable.LevelWarning
                level = LogLevel.Warn
            Case StringTable.LevelError
                level = LogLevel.Error
            Case StringTable.LevelFatal
                level = LogLevel.Fatal
            Case Else
                level = LogLevel.Warn
        End Select

        Dim target As New FileTarget()
        target.Layout = StringTable.LogLayout
        target.FileName = logFile
        ' The log is archived once it passes 1048576 bytes (1024 × 1024); rolling numbering keeps
        ' at most maxArchives old files, as read from the config.
        target.ArchiveAboveSize = 1048576L
        target.ArchiveNumbering = ArchiveNumberingMode.Rolling
        target.MaxArchiveFiles = maxArchives
        ' Replaces the NLog configuration so that messages at the chosen level and above go only
        ' to this file target.
        NLog.Config.SimpleConfigurator.ConfigureForTargetLogging(target, level)
        appLogger = LogManager.GetLogger(StringTable.LoggerName)

        ' Decodes args(4) from base64, AES-decrypts it with the embedded key and IV, and reads the
        ' plaintext as a string. That text is then written into a memory stream for the slides
        ' library's license loader.
        Dim aesAlgorithm As New AesManaged()
        aesAlgorithm.Key = Convert.FromBase64String(LicenseKeyText)
        aesAlgorithm.IV = Convert.FromBase64String(LicenseIvText)
        Dim decryptor As ICryptoTransform = aesAlgorithm.CreateDecryptor(aesAlgorithm.Key, aesAlgorithm.IV)
        Dim encrypted As New MemoryStream(Convert.FromBase64String(args(4)))
        Dim decryptStream As New CryptoStream(encrypted, decryptor, CryptoStreamMode.Read)
        Dim decryptReader As New StreamReader(decryptStream)
        Dim licenseText As String = decryptReader.ReadToEnd()
        Dim licenseStream As New MemoryStream()
        Dim licenseWriter As New StreamWriter(licenseStream)
        licenseWriter.Write(licenseText)
        licenseWriter.Flush()
        ' The stream is rewound because SetLicense reads from the current position, which is the
        ' end after the write.
        licenseStream.Seek(0L, SeekOrigin.Begin)
        Dim slidesLicense As New assp.License()
        slidesLicense.SetLicense(licenseStream)
        licenseWriter = Nothing
        licenseStream = Nothing

        ' Merge runs only after the license is applied, so every presentation it creates is made
        ' under that license.
        Merge(args, appLogger)
    End Sub

    ''' <summary>
    ''' Merges the slides listed in the input file args(0) into one presentation or PDF of type
    ''' args(1) in folder args(2), writes progress to folder args(3), and prints the result as JSON.
    ''' </summary>
    Friend Shared Sub Merge(args As String(), appLogger As Logger)
        Dim outputFolder As String = args(2)
        Dim inputFile As String = args(0)
        Dim progressFolder As String = args(3)
        Dim outputType As String = args(1)
        Dim errors As New List(Of String)()
        Dim inputStream As New FileStream(inputFile, FileMode.Open, FileAccess.Read)
        Dim inputReader As New StreamReader(inputStream)
        ' Only the first line of the input file is read, so the whole JSON array must sit on that
        ' one line. Each entry holds a source path, a slide id and a display path. Entry 0 names
        ' the template slide whose master is to be used, and entries from index 1 onward are the
        ' slides to merge, in order.
        Dim jsonLine As String = inputReader.ReadLine()
        inputReader.Close()
        Dim entries As String()() = JsonConvert.DeserializeObject(Of String()())(jsonLine)
        Dim useOpenXml As Boolean = False
        Dim resultName As String = ""
        ' One matching entry, even the template, switches the whole job to the OpenXml
        ' presentation classes; otherwise every file is handled by the older presentation API.
        For Each entry As String() In entries
            If entry(0).EndsWith(StringTable.PptxSuffix, StringComparison.OrdinalIgnoreCase) Then
                useOpenXml = True
                Exit For
            End If
        Next

        If useOpenXml Then
            Dim master As asspp.MasterSlideEx = Nothing
            ' A masterIndex of -1 means no template master. masterMap maps a pair of source path
            ' and master position in that source to a master index in mergedEx, so each distinct
            ' source master is cloned at most once.
            Dim masterIndex As Integer = -1
            Dim mergedEx As New asspp.PresentationEx()
            Dim masters As asspp.MasterSlideExCollection = mergedEx.Masters
            Dim masterMap As New Dictionary(Of Tuple(Of String, Integer), Integer)()
            Dim masterKey As Tuple(Of String, Integer)
            ' A template is used only when both its path and its slide id are non-empty; an id
            ' that cannot be parsed throws here, outside any catch in Merge.
            If Not String.Equals(entries(0)(0), "") AndAlso Not String.Equals(entries(0)(1), "") Then
                Dim templateStream As FileStream = OpenReadStream(entries(0)(0))
                Dim template As asspp.PresentationEx = Nothing
                Try
                    template = New asspp.PresentationEx(templateStream)
                Finally
                    templateStream.Close()
                End Try
                Dim templateSlide As asspp.SlideEx = template.GetSlideById(Convert.ToUInt32(entries(0)(1)))
                master = templateSlide.LayoutSlide.MasterSlide
                masterIndex = masters.AddClone(master)
                Dim templateMaster As Integer
                ' Finds the position of the template slide's master within the template and
                ' registers it. Later slides from the same file that use that master then map to
                ' the clone already made.
                For templateMaster = 0 To template.Masters.Count - 1
                    If templateSlide.LayoutSlide.MasterSlide.Equals(template.Masters(templateMaster)) Then
                        Exit For
                    End If
                Next
                masterMap.Add(Tuple.Create(entries(0)(0), templateMaster), masterIndex)
            End If
            ' Starts at 1 because entry 0 is the template, not a slide to copy.
            For entryIndex As Integer = 1 To entries.Length - 1
                Dim entry As String() = entries(entryIndex)
                Dim shortName As String = Path.GetFileName(entry(2))
                ' A name of 25 characters keeps its first 20 characters followed by the ellipsis
                ' text; shorter names are used as they are.
                If shortName.Length > 20 Then
                    shortName = String.Concat(shortName.Substring(0, 20), StringTable.PptxNameEllipsis)
                End If
                ' Stays 0 if the source cannot be opened or the slide id is not found, so the
                ' error message for that slide shows 0.
                Dim slideNumber As Integer = 0
                Try
                    Dim sourceStream As FileStream = OpenReadStream(entry(0))
                    Dim source As asspp.PresentationEx = Nothing
                    ' The stream is closed as soon as the presentation has been constructed from
                    ' it, or has failed to be.
                    Try
                        source = New asspp.PresentationEx(sourceStream)
                    Finally
                        sourceStream.Close()
                    End Try
                    Dim sourceSlide As asspp.SlideEx = source.GetSlideById(Convert.ToUInt32(entry(1)))
                    slideNumber = sourceSlide.SlideNumber
                    WriteProgress(progressFolder, String.Format(StringTable.PptxProgressFormat, slideNumber, shortName))
                    appLogger.Debug(String.Format(StringTable.PptxDebugFormat, entry(1), slideNumber, shortName))
                    Dim newMasterIndex As Integer
                    ' With no template, each slide keeps its own master. For example, three slides
                    ' from a.pptx that share master position 0 produce one cloned master, under
                    ' the key (a.pptx, 0).
                    If masterIndex = -1 Then
                        Dim sourceMaster As Integer
                        For sourceMaster = 0 To source.Masters.Count - 1
                            If sourceSlide.LayoutSlide.MasterSlide.Equals(source.Masters(sourceMaster)) Then
                                Exit For
                            End If
                        Next
                        masterKey = Tuple.Create(entry(0), sourceMaster)
                        If masterMap.ContainsKey(masterKey) Then
                            newMasterIndex = masterMap(masterKey)
                        Else
                            newMasterIndex = mergedEx.Masters.AddClone(sourceSlide.LayoutSlide.MasterSlide)
                            masterMap.Add(masterKey, newMasterIndex)
                        End If
                        mergedEx.Slides.AddClone(sourceSlide, mergedEx.Masters(newMasterIndex))
                    Else
                        ' With a template, the slide is first cloned onto the template master. If
                        ' that throws, it is cloned onto its own master, found or added through
                        ' masterMap as in the branch above. An error is recorded, yet the slide
                        ' still ends up in the output.
                        Try
                            mergedEx.Slides.AddClone(sourceSlide, mergedEx.Masters(masterIndex))
                        Catch cloneEx As Exception
                            Dim fallbackMaster As Integer
                            For fallbackMaster = 0 To source.Masters.Count - 1
                                If sourceSlide.LayoutSlide.MasterSlide.Equals(source.Masters(fallbackMaster)) Then
                                    Exit For
                                End If
                            Next
                            masterKey = Tuple.Create(entry(0), fallbackMaster)
                            If masterMap.ContainsKey(masterKey) Then
                                newMasterIndex = masterMap(masterKey)
                            Else
                                newMasterIndex = mergedEx.Masters.AddClone(sourceSlide.LayoutSlide.MasterSlide)
                                masterMap.Add(masterKey, newMasterIndex)
                            End If
                            mergedEx.Slides.AddClone(sourceSlide, mergedEx.Masters(newMasterIndex))
                            appLogger.ErrorException(String.Format(StringTable.PptxMasterErrorFormat, entry(1), shortName), cloneEx)
                            errors.Add(String.Format(StringTable.PptxMasterErrorMessage, slideNumber, shortName))
                        End Try
                    End If
                Catch ex As Exception
                    appLogger.ErrorException(String.Format(StringTable.PptxSlideErrorFormat, slideNumber, shortName), ex)
                    errors.Add(String.Format(StringTable.PptxSlideErrorMessage, slideNumber, shortName))
                End Try
            Next
            Try
                WriteProgress(progressFolder, StringTable.PptxSavingMessage)
                ' Clones were appended after the slide that the new presentation starts with, so
                ' removing index 0 leaves only copied slides; RemoveUnused then drops masters that
                ' no remaining slide refers to.
                mergedEx.Slides.RemoveAt(0)
                mergedEx.Masters.RemoveUnused(False)
                ' Clears author and application details and stamps the created and saved times
                ' with one shared instant.
                mergedEx.DocumentProperties.Author = ""
                mergedEx.DocumentProperties.LastSavedBy = ""
                mergedEx.DocumentProperties.NameOfApplication = ""
                Dim savedTime As DateTime = DateTime.Now
                mergedEx.DocumentProperties.CreatedTime = savedTime
                mergedEx.DocumentProperties.LastSavedTime = savedTime
                ' Only an exact match with the PDF type gives a PDF; any other output type writes
                ' a presentation file. resultName is assigned before the save, so it is still
                ' reported if the save then fails.
                If outputType.CompareTo(StringTable.PptxPdfType) = 0 Then
                    resultName = GetUniqueFileName(outputFolder, StringTable.PptxPdfExtension)
                    mergedEx.Save(Path.Combine(outputFolder, resultName), SaveFormat.Pdf)
                Else
                    resultName = GetUniqueFileName(outputFolder, StringTable.PptxFileExtension)
                    mergedEx.Write(Path.Combine(outputFolder, resultName))
                End If
            Catch ex As Exception
                appLogger.ErrorException(StringTable.PptxSaveErrorLog, ex)
                errors.Add(StringTable.PptxSaveErrorMessage)
            End Try
        Else
            ' In the older API, a masterId of 0 and a null masterSlide mean no template. idMaps
            ' keeps one SortedList per source path, and that list is passed to every CloneSlide
            ' call for the file, so whatever the library records in it carries over between slides
            ' of the same file.
            Dim masterId As UInteger = 0UI
            Dim masterSlide As assp.Slide = Nothing
            Dim merged As New assp.Presentation()
            Dim idMap As SortedList
            Dim idMaps As New Dictionary(Of String, SortedList)()
            If Not String.Equals(entries(0)(0), "") AndAlso Not String.Equals(entries(0)(1), "") Then
                idMap = New SortedList()
                ' The template slide is cloned into merged to bring its master across; the master
                ' is then fetched by id and the cloned slide removed, leaving only the master.
                Dim template As New assp.Presentation(entries(0)(0))
                Dim templateSlide As assp.Slide = template.GetSlideById(Convert.ToUInt32(entries(0)(1)))
                Dim clonedSlide As assp.Slide = template.CloneSlide(templateSlide, 0, merged, idMap)
                masterId = clonedSlide.MasterId
                masterSlide = merged.GetSlideById(masterId)
                merged.Slides.Remove(clonedSlide)
                ' The template's id list is stored under its path, so later slides from the same
                ' file reuse it.
                idMaps.Add(entries(0)(0), idMap)
            End If
            For entryIndex As Integer = 1 To entries.Length - 1
                Dim entry As String() = entries(entryIndex)
                Dim shortName As String = Path.GetFileName(entry(2))
                If shortName.Length > 20 Then
                    shortName = String.Concat(shortName.Substring(0, 20), StringTable.PptNameEllipsis)
                End If
                Dim slidePosition As Integer = 0
                Try
                    Dim sourceStream As FileStream = OpenReadStream(entry(0))
                    Dim source As assp.Presentation = Nothing
                    Try
                        source = New assp.Presentation(sourceStream)
                    Finally
                        sourceStream.Close()
                    End Try
                    If idMaps.ContainsKey(entry(0)) Then
                        idMap = idMaps(entry(0))
                    Else
                        idMap = New SortedList()
                        idMaps.Add(entry(0), idMap)
                    End If
                    Dim sourceSlide As assp.Slide = source.GetSlideById(Convert.ToUInt32(entry(1)))
                    slidePosition = sourceSlide.SlidePosition
                    WriteProgress(progressFolder, String.Format(StringTable.PptProgressFormat, slidePosition, shortName))
                    appLogger.Debug(String.Format(StringTable.PptDebugFormat, entry(1), slidePosition, shortName))
                    ' A position of LastSlidePosition + 1 appends each clone after every slide
                    ' already in merged.
                    Dim newSlide As assp.Slide = source.CloneSlide(sourceSlide, merged.Slides.LastSlidePosition + 1, merged, idMap)
                    ' The clone's notes are rebuilt from copies of the source paragraphs; if the
                    ' source slide has no notes, the new slide keeps an empty notes page.
                    newSlide.AddNotes()
                    newSlide.Notes.Paragraphs.Clear()
                    If sourceSlide.Notes IsNot Nothing Then
                        For Each sourceParagraph As assp.Paragraph In sourceSlide.Notes.Paragraphs
                            Dim paragraphCopy As New assp.Paragraph(sourceParagraph)
                            newSlide.Notes.Paragraphs.Add(paragraphCopy)
                        Next
                    End If
                    ' Moves the slide onto the template master when a template was given;
                    ' otherwise the slide keeps the master copied with it.
                    If masterSlide IsNot Nothing Then
                        newSlide.ChangeMaster(masterSlide)
                    End If
                Catch ex As Exception
                    appLogger.ErrorException(String.Format(StringTable.PptSlideErrorFormat, entry(1), slidePosition, shortName), ex)
                    errors.Add(String.Format(StringTable.PptSlideErrorMessage, slidePosition, shortName))
                End Try
            Next
            Try
                WriteProgress(progressFolder, StringTable.PptSavingMessage)
                ' Removes the slide at index 0 and clears the same metadata as the OpenXml branch
                ' before saving.
                merged.Slides.RemoveAt(0)
                merged.DocumentProperties.Author = ""
                merged.DocumentProperties.LastSavedBy = ""
                merged.DocumentProperties.NameOfApplication = ""
                Dim savedTime As DateTime = DateTime.Now
                merged.DocumentProperties.CreatedTime = savedTime
                merged.DocumentProperties.LastSavedTime = savedTime
                If outputType.CompareTo(StringTable.PptPdfType) = 0 Then
                    resultName = GetUniqueFileName(outputFolder, StringTable.PptPdfExtension)
                    merged.Save(Path.Combine(outputFolder, resultName), SaveFormat.Pdf)
                Else
                    resultName = GetUniqueFileName(outputFolder, StringTable.PptFileExtension)
                    merged.Write(Path.Combine(outputFolder, resultName))
                End If
            Catch ex As Exception
                appLogger.ErrorException(StringTable.PptSaveErrorLog, ex)
                errors.Add(StringTable.PptSaveErrorMessage)
            End Try
        End If

        ' Prints one JSON object holding the saved file name, which is empty if no save was
        ' attempted, and an array of every collected error message. WriteEnd closes the array
        ' before the object is closed.
        Dim builder As New StringBuilder()
        Dim textWriter As New StringWriter(builder)
        Dim jsonOut As JsonWriter = New JsonTextWriter(textWriter)
        jsonOut.WriteStartObject()
        jsonOut.WritePropertyName(StringTable.ResultFileProperty)
        jsonOut.WriteValue(resultName)
        jsonOut.WritePropertyName(StringTable.ErrorsProperty)
        jsonOut.WriteStartArray()
        For Each message As String In errors
            jsonOut.WriteValue(message)
        Next
        jsonOut.WriteEnd()
        jsonOut.WriteEndObject()
        Console.WriteLine(builder.ToString())
    End Sub

    ''' <summary>
    ''' Values for the creation argument of CreateFileW; OpenReadStream uses OpenExisting so a
    ''' missing file fails instead of being created.
    ''' </summary>
    Public Enum CreationDisposition As UInteger
        [New] = 1
        CreateAlways = 2
        OpenExisting = 3
        OpenAlways = 4
        TruncateExisting = 5
    End Enum

    <Flags()> _
    Public Enum FileAccessRights As UInteger
        ''' <summary>
        ''' The UI suffix is needed because this value sets the high bit, which is out of range for
        ''' a signed Integer literal.
        ''' </summary>
        GenericRead = &H80000000UI
        GenericWrite = &H40000000
        GenericExecute = &H20000000
        GenericAll = &H10000000
    End Enum

    <Flags()> _
    Public Enum ShareMode As UInteger
        None = 0
        ''' <summary>
        ''' Read sharing lets other processes read the file while it is open here, but not write to
        ''' it.
        ''' </summary>
        Read = &H1
        Write = &H2
        [Delete] = &H4
    End Enum

    <Flags()> _
    Public Enum FileAttributesFlags As UInteger
        [Readonly] = &H1
        Hidden = &H2
        System = &H4
        Directory = &H10
        Archive = &H20
        Device = &H40
        Normal = &H80
        Temporary = &H100
        SparseFile = &H200
        ReparsePoint = &H400
        Compressed = &H800
        Offline = &H1000
        NotContentIndexed = &H2000
        Encrypted = &H4000
        Write_Through = &H80000000UI
        Overlapped = &H40000000
        NoBuffering = &H20000000
        RandomAccess = &H10000000
        SequentialScan = &H8000000
        DeleteOnClose = &H4000000
        BackupSemantics = &H2000000
        PosixSemantics = &H1000000
        OpenReparsePoint = &H200000
        OpenNoRecall = &H100000
        FirstPipeInstance = &H80000
    End Enum

    ''' <summary>
    ''' Sequential layout matches the native structure: a 64-bit timestamp split into a low 32-bit
    ''' half and a high 32-bit half.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Friend Structure FileTime
        Friend dwLowDateTime As UInteger
        Friend dwHighDateTime As UInteger
    End Structure

    ''' <summary>
    ''' Follows the native find-data layout, with cFileName fixed at MAX_PATH characters and
    ''' cAlternate at 14 characters, marshalled as Unicode.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Friend Structure FindFileData
        Friend dwFileAttributes As FileAttributes
        Friend ftCreationTime As FileTime
        Friend ftLastAccessTime As FileTime
        Friend ftLastWriteTime As FileTime
        Friend nFileSizeHigh As Integer
        Friend nFileSizeLow As Integer
        Friend dwReserved0 As Integer
        Friend dwReserved1 As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> _
        Friend cFileName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=14)> _
        Friend cAlternate As String
    End Structure

    Public Structure FileIdentity
        Public FileIndexHigh As Integer
        Public VolumeSerial As IntPtr
        Public FileIndexLow As Integer
    End Structure
End Class
