' Exposes engine operations as instance methods that share two fields, _functionTable and _handle.
' Every method first checks _functionTable. When it is Nothing, the method returns a default
' value. Otherwise it passes _handle and its own arguments to the matching table entry and returns
' that result unchanged. Methods that return text pass the result through ReadNativeString.
' LoadFromBytes is the only method with more than one step: it stages a managed array in an engine
' buffer, loads from that buffer, and releases it.
Option Strict On

Imports System.Runtime.InteropServices

Partial Public Class PdfLibrary

    ''' <summary>
    ''' The twelve arguments keep their order: a start point with three colour components, an end
    ''' point with three colour components, then Extend. None of them is range-checked. With no
    ''' function table, Return Nothing in an Integer function yields 0, so the caller gets 0 and no
    ''' exception.
    ''' </summary>
    Public Function AddLinearShader(ByVal ShaderName As String, ByVal StartX As Double, ByVal StartY As Double, ByVal StartRed As Double, ByVal StartGreen As Double, ByVal StartBlue As Double, ByVal EndX As Double, ByVal EndY As Double, ByVal EndRed As Double, ByVal EndGreen As Double, ByVal EndBlue As Double, ByVal Extend As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.AddLinearShader(_handle, ShaderName, StartX, StartY, StartRed, StartGreen, StartBlue, EndX, EndY, EndRed, EndGreen, EndBlue, Extend)
    End Function

    ''' <summary>
    ''' Sends the path and password to the engine as they are. LoadFromBytes gives the same load
    ''' from memory instead of from a path.
    ''' </summary>
    Public Function LoadFromFile(ByVal InputFile As String, ByVal Password As String) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.LoadFromFile(_handle, InputFile, Password)
    End Function

    Public Function LoadFromBytes(ByVal Source As Byte(), ByVal Password As String) As Integer
        ' This check runs before the GCHandle is allocated, so with no function table nothing is
        ' pinned and nothing needs freeing.
        If _functionTable Is Nothing Then Return Nothing
        ' The array is pinned so the garbage collector cannot move it while the engine copies from
        ' its address. The pin must stay in place until AddToBuffer returns. A Nothing source
        ' fails at Source.Length with a NullReferenceException, and the pin is still freed.
        Dim Ptr As GCHandle = GCHandle.Alloc(Source, GCHandleType.Pinned)
        Try
            ' The engine buffer is sized from the array's length. For example, a 4096-byte array
            ' gets a 4096-byte buffer, and AddToBuffer then copies exactly that count from the
            ' pinned address. An empty array passes a length of 0 to both calls.
            Dim InputPtr As IntPtr = _functionTable.CreateBuffer(_handle, Source.Length)
            Try
                _functionTable.AddToBuffer(_handle, InputPtr, Ptr.AddrOfPinnedObject(), Source.Length)
                ' Loading reads the engine buffer, not the managed array, so the order
                ' CreateBuffer, AddToBuffer, LoadFromBuffer, ReleaseBuffer must hold.
                Dim oRet As Integer = _functionTable.LoadFromBuffer(_handle, InputPtr, Password)
                Return oRet
            Finally
                ' The engine buffer is released after loading whether or not loading succeeded, also
                ' when a call throws. The result is returned unchanged.
                _functionTable.ReleaseBuffer(_handle, InputPtr)
            End Try
        Finally
            ' The outer Finally runs only after the inner one has released the engine buffer. The
            ' pin therefore lasts through every engine call that was given its address.
            Ptr.Free()
        End Try
    End Function

    ''' <summary>
    ''' Parent is an integer that goes through unchanged. This wrapper does not check whether it
    ''' names an existing bookmark.
    ''' </summary>
    Public Function AddBookmark(ByVal Parent As Integer, ByVal Title As String) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.AddBookmark(_handle, Parent, Title)
    End Function

    Public Function CreatePattern(ByVal PatternName As String, ByVal CaptureID As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.CreatePattern(_handle, PatternName, CaptureID)
    End Function

    Public Function LoadFont(ByVal FontName As String) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.LoadFont(_handle, FontName)
    End Function

    ''' <summary>
    ''' The class keeps no flag showing whether a document was started. Pairing this call with
    ''' EndDocument is left to the caller.
    ''' </summary>
    Public Function StartDocument() As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.StartDocument(_handle)
    End Function

    ''' <summary>
    ''' Index goes through unchecked. Without a table this returns an empty string, not Nothing, so
    ''' callers can use the result without a null test.
    ''' </summary>
    Public Function GetNameAt(ByVal Index As Integer) As String
        If _functionTable Is Nothing Then Return ""
        Return ReadNativeString(_functionTable.GetNameAt(_handle, Index))
    End Function

    ''' <summary>
    ''' Forwards to the engine on its own and touches no field of this class.
    ''' </summary>
    Public Function EndDocument() As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.EndDocument(_handle)
    End Function

    Public Function GetPageAt(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.GetPageAt(_handle, Index)
    End Function

    Public Function LoadSystemFont(ByVal FontName As String) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.LoadSystemFont(_handle, FontName)
    End Function

    Public Function ApplyNormalizeOptions(ByVal NormalizeOptions As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.ApplyNormalizeOptions(_handle, NormalizeOptions)
    End Function

    ''' <summary>
    ''' The outline ID goes through unchanged. GetOutlineTitle2 and ExpandOutline take the same kind
    ''' of ID.
    ''' </summary>
    Public Function GetOutline(ByVal OutlineID As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.GetOutline(_handle, OutlineID)
    End Function

    Public Function ClearOutlines() As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.ClearOutlines(_handle)
    End Function

    Public Function ResetState2() As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.ResetState2(_handle)
    End Function

    ''' <summary>
    ''' Follows the same string pattern as GetNameAt: ReadNativeString when a table exists, and an
    ''' empty string when it does not.
    ''' </summary>
    Public Function GetOutlineTitle2(ByVal OutlineID As Integer) As String
        If _functionTable Is Nothing Then Return ""
        Return ReadNativeString(_functionTable.GetOutlineTitle2(_handle, OutlineID))
    End Function

    Public Function FlushBuffers2() As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.FlushBuffers2(_handle)
    End Function

    ''' <summary>
    ''' Without a table, Return Nothing in a Double function yields 0.0.
    ''' </summary>
    Public Function GetScaleFactor() As Double
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.GetScaleFactor(_handle)
    End Function

    Public Function AddJavaScriptAction(ByVal ActionType As String, ByVal JavaScript As String) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.AddJavaScriptAction(_handle, ActionType, JavaScript)
    End Function

    Public Function GetActionCount() As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.GetActionCount(_handle)
    End Function

    ''' <summary>
    ''' Same default as GetScaleFactor: 0.0 without a table, otherwise the engine's Double
    ''' unchanged.
    ''' </summary>
    Public Function GetMeasure() As Double
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.GetMeasure(_handle)
    End Function

    ''' <summary>
    ''' StartPage and EndPage go through as the caller gives them. This wrapper does not check their
    ''' order or their range.
    ''' </summary>
    Public Function PrintPages(ByVal PrinterName As String, ByVal StartPage As Integer, ByVal EndPage As Integer, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.PrintPages(_handle, PrinterName, StartPage, EndPage, Options)
    End Function

    ''' <summary>
    ''' Takes the same arguments as PrintPages in the same order, with FileName appended last.
    ''' </summary>
    Public Function PrintPagesToFile(ByVal PrinterName As String, ByVal StartPage As Integer, ByVal EndPage As Integer, ByVal Options As Integer, ByVal FileName As String) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.PrintPagesToFile(_handle, PrinterName, StartPage, EndPage, Options, FileName)
    End Function

    Public Function SetPrintLayout(ByVal PageScaling As Integer, ByVal AutoRotateCenter As Integer, ByVal Title As String) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.SetPrintLayout(_handle, PageScaling, AutoRotateCenter, Title)
    End Function

    ''' <summary>
    ''' This variant takes a PageRanges string instead of a numeric start and end. The string goes
    ''' to the engine unparsed.
    ''' </summary>
    Public Function PrintPageRanges(ByVal PrinterName As String, ByVal PageRanges As String, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.PrintPageRanges(_handle, PrinterName, PageRanges, Options)
    End Function

    ''' <summary>
    ''' Takes the same arguments as PrintPageRanges, with FileName added at the end.
    ''' </summary>
    Public Function PrintPageRangesToFile(ByVal PrinterName As String, ByVal PageRanges As String, ByVal Options As Integer, ByVal FileName As String) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.PrintPageRangesToFile(_handle, PrinterName, PageRanges, Options, FileName)
    End Function

    Public Function DrawImage(ByVal ImageID As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.DrawImage(_handle, ImageID)
    End Function

    Public Function DrawImageList(ByVal ImageListID As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.DrawImageList(_handle, ImageListID)
    End Function

    ''' <summary>
    ''' SignProcessID is forwarded unchecked. The wrapper adds no step of its own before or after
    ''' signing.
    ''' </summary>
    Public Function SignDocument(ByVal SignProcessID As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.SignDocument(_handle, SignProcessID)
    End Function

    ''' <summary>
    ''' The list ID goes through as given. The returned integer is not stored in this class.
    ''' </summary>
    Public Function ReadStringList(ByVal StringListID As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.ReadStringList(_handle, StringListID)
    End Function

    Public Function ReadTextBlockList(ByVal TextBlockListID As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.ReadTextBlockList(_handle, TextBlockListID)
    End Function

    ''' <summary>
    ''' Index is not compared against any count here, so ranges are left to the engine.
    ''' </summary>
    Public Function GetTextBlockAt(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.GetTextBlockAt(_handle, Index)
    End Function

    Public Function LookupKey(ByVal Key As String) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.LookupKey(_handle, Key)
    End Function

    ''' <summary>
    ''' Takes an explicit document ID in addition to _handle and does not change _handle.
    ''' </summary>
    Public Function CloseDocument2(ByVal DocumentID As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.CloseDocument2(_handle, DocumentID)
    End Function

    Public Function GetAnnotationAt2(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.GetAnnotationAt2(_handle, Index)
    End Function

    Public Function GetFieldAt(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.GetFieldAt(_handle, Index)
    End Function

    Public Function GetFormAt(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.GetFormAt(_handle, Index)
    End Function

    Public Function LoadPackage(ByVal PackageName As String) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.LoadPackage(_handle, PackageName)
    End Function

    ''' <summary>
    ''' Without a table this returns 0, the same default as every other Integer method in this
    ''' class.
    ''' </summary>
    Public Function GetLastError() As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.GetLastError(_handle)
    End Function

    Public Function ExpandOutline(ByVal OutlineID As Integer) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.ExpandOutline(_handle, OutlineID)
    End Function

    ''' <summary>
    ''' Forwards only _handle. No field of this class is reset here.
    ''' </summary>
    Public Function ClearState() As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.ClearState(_handle)
    End Function

    Public Function ApplyStyle(ByVal StyleName As String) As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.ApplyStyle(_handle, StyleName)
    End Function

    ''' <summary>
    ''' Neither _handle nor _functionTable is cleared afterwards, so later calls still pass the same
    ''' handle to the table.
    ''' </summary>
    Public Function ReleaseResources() As Integer
        If _functionTable Is Nothing Then Return Nothing
        Return _functionTable.ReleaseResources(_handle)
    End Function

End Class
