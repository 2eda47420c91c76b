' Wraps native library entry points as instance methods, each forwarding its arguments to a
' delegate held in _functionTable, with the shared _handle always passed first so every call acts
' on the same native instance. Every method first checks whether _functionTable is Nothing; if so,
' it returns 0 for integer results or an empty string for text results, so calls made before the
' table is set do nothing instead of throwing. Text results pass through ReadNativeString rather
' than being returned straight from the delegate. OpenFromBytes is the one method that does more
' than forward: it pins a managed array and drives a create, fill, open, release sequence of
' buffer calls around a single open.
Option Explicit On 
Option Strict Off
Imports System.Runtime.InteropServices

Partial Public Class PdfLibrary

    ''' <summary>
    ''' The delegate's integer result is returned unchanged, so a zero here can come either from the
    ''' native side or from the missing-table guard.
    ''' </summary>
    Public Function GetInstanceId() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetInstanceId.Invoke(_handle)
    End Function

    Public Function GetStatus() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetStatus.Invoke(_handle)
    End Function

    ''' <summary>
    ''' With no function table this returns 0, the same value every other wrapper returns in that
    ''' case, so it cannot report that the table itself is missing.
    ''' </summary>
    Public Function GetLastErrorCode() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetLastErrorCode.Invoke(_handle)
    End Function

    Public Function GetLastRenderError() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetLastRenderError.Invoke(_handle)
    End Function

    ''' <summary>
    ''' FontOptions and GeneralOptions are forwarded as plain integers, so their meaning and any
    ''' valid combinations are decided by the native call, not here.
    ''' </summary>
    Public Function ExportFile(FileName As String, FontOptions As Integer, GeneralOptions As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.ExportFile.Invoke(_handle, FileName, FontOptions, GeneralOptions)
    End Function

    ''' <summary>
    ''' StartPage and PageCount are forwarded with no range checks, so a request such as start 5
    ''' with count 3 reaches the native side as given.
    ''' </summary>
    Public Function ExtractPages(StartPage As Integer, PageCount As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.ExtractPages.Invoke(_handle, StartPage, PageCount)
    End Function

    ''' <summary>
    ''' This and InsertTableRows pass their arguments in the same order (table, position, count) to
    ''' their separate native entries.
    ''' </summary>
    Public Function InsertTableColumns(TableID As Integer, Position As Integer, NewColumnCount As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.InsertTableColumns.Invoke(_handle, TableID, Position, NewColumnCount)
    End Function

    Public Function InsertTableRows(TableID As Integer, Position As Integer, NewRowCount As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.InsertTableRows.Invoke(_handle, TableID, Position, NewRowCount)
    End Function

    Public Function SelectItem(Index As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SelectItem.Invoke(_handle, Index)
    End Function

    Public Function CountBookmarks() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.CountBookmarks.Invoke(_handle)
    End Function

    Public Function CountFormFields() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.CountFormFields.Invoke(_handle)
    End Function

    ''' <summary>
    ''' The empty string returned without a table looks the same as an empty title read through
    ''' ReadNativeString.
    ''' </summary>
    Public Function GetTitle2() As String
        If _functionTable Is Nothing Then Return ""
        Return ReadNativeString(_functionTable.GetTitle2.Invoke(_handle))
    End Function

    Public Function GetAuthor() As String
        If _functionTable Is Nothing Then Return ""
        Return ReadNativeString(_functionTable.GetAuthor.Invoke(_handle))
    End Function

    Public Function GetSubject() As String
        If _functionTable Is Nothing Then Return ""
        Return ReadNativeString(_functionTable.GetSubject.Invoke(_handle))
    End Function

    Public Function CountFonts() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.CountFonts.Invoke(_handle)
    End Function

    Public Function SetDpi(DPI As Double, Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetDpi.Invoke(_handle, DPI, Options)
    End Function

    Public Function OpenFile(FileName As String, Password As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.OpenFile.Invoke(_handle, FileName, Password)
    End Function

    ''' <summary>
    ''' Source must stay pinned until the native side has finished reading it, so the unpin happens
    ''' only after the buffer is released.
    ''' </summary>
    Public Function OpenFromBytes(Source As Byte(), Password As String) As Integer
        If _functionTable Is Nothing Then Return 0
        ' Pinning stops the garbage collector from moving the array while native code holds its
        ' address.
        Dim sourceHandle As GCHandle = GCHandle.Alloc(Source, GCHandleType.Pinned)
        ' The buffer is sized from Source.Length, so a 1024-byte array asks for a 1024-byte
        ' buffer.
        Dim buffer As IntPtr = _functionTable.CreateBuffer.Invoke(_handle, Source.Length)
        ' Passes the pinned address and the same length used for CreateBuffer, so the count given
        ' here matches the buffer's size.
        _functionTable.AddToBuffer.Invoke(_handle, buffer, sourceHandle.AddrOfPinnedObject(), Source.Length)
        ' The open result is kept so it can be returned after cleanup; the buffer calls' own
        ' return values are not checked.
        Dim result As Integer = _functionTable.OpenFromBuffer.Invoke(_handle, buffer, Password)
        ' Released only after OpenFromBuffer has run, since the open reads from this buffer.
        _functionTable.ReleaseBuffer.Invoke(_handle, buffer)
        ' Unpinned last, after every native call that received the array's address has finished.
        sourceHandle.Free()
        Return result
    End Function

    ''' <summary>
    ''' Only forwards the call; _functionTable and _handle are left as they are, so later wrapper
    ''' calls still reach the native side.
    ''' </summary>
    Public Function Close() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.Close.Invoke(_handle)
    End Function

    Public Function SelectDocument(DocumentID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SelectDocument.Invoke(_handle, DocumentID)
    End Function

    ''' <summary>
    ''' ExportList and ImportList both take a list name and a file name in that order, each
    ''' forwarded to its own native entry.
    ''' </summary>
    Public Function ExportList(ListName As String, OutputFileName As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.ExportList.Invoke(_handle, ListName, OutputFileName)
    End Function

    Public Function ImportList(ListName As String, OutputFileName As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.ImportList.Invoke(_handle, ListName, OutputFileName)
    End Function

    Public Function MergeFiles(FirstFileName As String, SecondFileName As String, OutputFileName As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.MergeFiles.Invoke(_handle, FirstFileName, SecondFileName, OutputFileName)
    End Function

    ''' <summary>
    ''' The corner cells are forwarded in the order first row, first column, last row, last column,
    ''' for example 1, 1, 2, 3 for a two-row, three-column block.
    ''' </summary>
    Public Function MergeTableCells(TableID As Integer, FirstRow As Integer, FirstColumn As Integer, LastRow As Integer, LastColumn As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.MergeTableCells.Invoke(_handle, TableID, FirstRow, FirstColumn, LastRow, LastColumn)
    End Function

    Public Function MoveRange(FromPosition As Integer, ToPosition As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.MoveRange.Invoke(_handle, FromPosition, ToPosition)
    End Function

    Public Function InsertOutlineBefore(OutlineID As Integer, SiblingID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.InsertOutlineBefore.Invoke(_handle, OutlineID, SiblingID)
    End Function

    Public Function InsertOutlineAfter(OutlineID As Integer, SiblingID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.InsertOutlineAfter.Invoke(_handle, OutlineID, SiblingID)
    End Function

    Public Function MoveOutline(NewPosition As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.MoveOutline.Invoke(_handle, NewPosition)
    End Function

    Public Function SetPosition(NewX As Double, NewY As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetPosition.Invoke(_handle, NewX, NewY)
    End Function

    ''' <summary>
    ''' MultScaleBy is a Double passed through unchanged; no bounds such as zero or negative values
    ''' are checked here.
    ''' </summary>
    Public Function ScaleZoom(MultScaleBy As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.ScaleZoom.Invoke(_handle, MultScaleBy)
    End Function

    ''' <summary>
    ''' Differs from AppendField only by the leading Index argument and the native entry it calls.
    ''' </summary>
    Public Function InsertField(Index As Integer, Title As String, FieldType As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.InsertField.Invoke(_handle, Index, Title, FieldType)
    End Function

    Public Function CountAnnotations() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.CountAnnotations.Invoke(_handle)
    End Function

    ''' <summary>
    ''' The name is forwarded as given, and the native result is converted through ReadNativeString
    ''' like the other text getters.
    ''' </summary>
    Public Function MapPrinterName(OriginalPrinterName As String) As String
        If _functionTable Is Nothing Then Return ""
        Return ReadNativeString(_functionTable.MapPrinterName.Invoke(_handle, OriginalPrinterName))
    End Function

    ''' <summary>
    ''' All seven values follow the handle in declaration order; the four Double edges are forwarded
    ''' even when DestType might not use them.
    ''' </summary>
    Public Function SetDestination(DestPage As Integer, Zoom As Integer, DestType As Integer, Left As Double, Top As Double, Right As Double, Bottom As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetDestination.Invoke(_handle, DestPage, Zoom, DestType, Left, Top, Right, Bottom)
    End Function

    Public Function ClearDestinations() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.ClearDestinations.Invoke(_handle)
    End Function

    Public Function AppendField(Title As String, FieldType As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.AppendField.Invoke(_handle, Title, FieldType)
    End Function

    Public Function AddNamedDestination(DestName As String, DestID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.AddNamedDestination.Invoke(_handle, DestName, DestID)
    End Function

    Public Function AddGroup(GroupName As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.AddGroup.Invoke(_handle, GroupName)
    End Function

    Public Function AddBookmark(Parent As Integer, Title As String, DestPage As Integer, DestPosition As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.AddBookmark.Invoke(_handle, Parent, Title, DestPage, DestPosition)
    End Function

    Public Function EndGroup() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.EndGroup.Invoke(_handle)
    End Function

    ''' <summary>
    ''' DPI is an Integer here, unlike the Double taken by SetDpi, so fractional resolutions cannot
    ''' be requested through this call.
    ''' </summary>
    Public Function RenderPreview(DPI As Integer, Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.RenderPreview.Invoke(_handle, DPI, Options)
    End Function

    Public Function SetPageCount(PageCount As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetPageCount.Invoke(_handle, PageCount)
    End Function

    ''' <summary>
    ''' The string is forwarded as given; any empty or invalid name is handled by the native side.
    ''' </summary>
    Public Function SetPostScriptName(PS As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetPostScriptName.Invoke(_handle, PS)
    End Function
End Class
