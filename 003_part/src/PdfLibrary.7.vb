' Wraps a native function table for one library instance. Each public method checks that the table
' is loaded, then forwards its arguments with the stored handle and returns the native result
' unchanged. Integer-returning methods fall back to 0 and byte-returning methods fall back to an
' empty array when no table is present. The byte-returning methods follow a two-call pattern: a
' buffer-producing call returns a pointer, then GetBufferLength on the same handle gives the byte
' count used to copy that memory into a managed array. The methods here keep no state of their
' own; _handle and _functionTable are the only fields they read.
Imports System.Runtime.InteropServices

Partial Public Class PdfLibrary

    ''' <summary>
    ''' Every method in this file uses this guard. With no function table loaded, nothing is
    ''' forwarded and 0 is returned, so a caller cannot tell this case from a native call that
    ''' itself returned 0.
    ''' </summary>
    Public Function SetOptions(Options As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SetOptions(_handle, Options)
    End Function

    ''' <summary>
    ''' StartPage, EndPage and Options are passed through unchecked, so any range validation or
    ''' option handling happens on the native side.
    ''' </summary>
    Public Function RenderDocumentToFile(DPI As Integer, StartPage As Integer, EndPage As Integer, Options As Integer, FileName As String) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.RenderDocumentToFile(_handle, DPI, StartPage, EndPage, Options, FileName)
    End Function

    ''' <summary>
    ''' DC is a raw native handle passed through as is; this wrapper neither creates nor releases
    ''' it, so ownership stays with the caller.
    ''' </summary>
    Public Function RenderPageToDC(DPI As Integer, Page As Integer, DC As IntPtr) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.RenderPageToDC(_handle, DPI, Page, DC)
    End Function

    Public Function RenderPageToFile(DPI As Integer, Page As Integer, Options As Integer, FileName As String) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.RenderPageToFile(_handle, DPI, Page, Options, FileName)
    End Function

    ''' <summary>
    ''' ExportKeyToBytes, SaveToBytes and ExportToBytes have the same shape as this method; only the
    ''' buffer-producing call differs.
    ''' </summary>
    Public Function RenderPageToBytes(DPI As Integer, Page As Integer, Options As Integer) As Byte()
        Dim iBmpPointer As IntPtr
        Dim iReserved As Integer
        If (_functionTable Is Nothing) Then Return New Byte() {}
        ' The returned pointer refers to native memory; nothing here frees it, and it is read
        ' immediately below.
        iBmpPointer = _functionTable.RenderPageToBuffer(_handle, DPI, Page, Options)
        ' The byte count comes from the handle rather than with the pointer, so it is read right
        ' after the buffer call it describes, and the two calls must stay in this order.
        iReserved = _functionTable.GetBufferLength(_handle)
        ' In VB the array bound is the highest index, not the length. A length of 1024 declares
        ' Buffer(1023), which holds exactly 1024 bytes, and a length of 0 gives Buffer(-1), an
        ' empty array.
        Dim Buffer(iReserved - 1) As Byte
        ' Copies exactly iReserved bytes from native memory into the managed array, so the caller
        ' gets its own copy rather than a view of the native buffer.
        Marshal.Copy(iBmpPointer, Buffer, 0, iReserved)
        Return Buffer
    End Function

    Public Function GetCurrentValue() As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.GetCurrentValue(_handle)
    End Function

    Public Function ReplaceImage(OriginalImageID As Integer, NewImageID As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.ReplaceImage(_handle, OriginalImageID, NewImageID)
    End Function

    Public Function SetTagString(Tag As String, NewValue As String) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SetTagString(_handle, Tag, NewValue)
    End Function

    Public Function RunStatusCommand(StatusCommand As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.RunStatusCommand(_handle, StatusCommand)
    End Function

    Public Function ExportKeyToFile(Key As String, FileName As String, Location As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.ExportKeyToFile(_handle, Key, FileName, Location)
    End Function

    ''' <summary>
    ''' Same as RenderPageToBytes, with ExportKeyToBuffer as the producing call. Key and Location
    ''' are forwarded as given, then the length is read from the handle and that many bytes are
    ''' copied out.
    ''' </summary>
    Public Function ExportKeyToBytes(Key As String, Location As Integer) As Byte()
        Dim iBmpPointer As IntPtr
        Dim iReserved As Integer
        If (_functionTable Is Nothing) Then Return New Byte() {}
        iBmpPointer = _functionTable.ExportKeyToBuffer(_handle, Key, Location)
        iReserved = _functionTable.GetBufferLength(_handle)
        Dim Buffer(iReserved - 1) As Byte
        Marshal.Copy(iBmpPointer, Buffer, 0, iReserved)
        Return Buffer
    End Function

    Public Function ResetState(Reset As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.ResetState(_handle, Reset)
    End Function

    Public Function RotatePage(PageRotation As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.RotatePage(_handle, PageRotation)
    End Function

    Public Function LoadFromFile(FileName As String) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.LoadFromFile(_handle, FileName)
    End Function

    Public Function SaveImageListItem(ImageListID As Integer, ImageIndex As Integer, Options As Integer, ImageFileName As String) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SaveImageListItem(_handle, ImageListID, ImageIndex, Options, ImageFileName)
    End Function

    Public Function SaveToFile(FileName As String) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SaveToFile(_handle, FileName)
    End Function

    ''' <summary>
    ''' Counterpart of SaveToFile. It goes through SaveToBuffer and the same pointer-then-length
    ''' copy, returning bytes instead of taking a file name.
    ''' </summary>
    Public Function SaveToBytes() As Byte()
        Dim iBmpPointer As IntPtr
        Dim iReserved As Integer
        If (_functionTable Is Nothing) Then Return New Byte() {}
        iBmpPointer = _functionTable.SaveToBuffer(_handle)
        iReserved = _functionTable.GetBufferLength(_handle)
        Dim Buffer(iReserved - 1) As Byte
        Marshal.Copy(iBmpPointer, Buffer, 0, iReserved)
        Return Buffer
    End Function

    Public Function GetItemCount() As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.GetItemCount(_handle)
    End Function

    Public Function SelectStyle(StyleName As String) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SelectStyle(_handle, StyleName)
    End Function

    Public Function ExportToFile(FileName As String) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.ExportToFile(_handle, FileName)
    End Function

    ''' <summary>
    ''' Counterpart of ExportToFile, using ExportToBuffer and the shared pointer-then-length copy.
    ''' </summary>
    Public Function ExportToBytes() As Byte()
        Dim iBmpPointer As IntPtr
        Dim iReserved As Integer
        If (_functionTable Is Nothing) Then Return New Byte() {}
        iBmpPointer = _functionTable.ExportToBuffer(_handle)
        iReserved = _functionTable.GetBufferLength(_handle)
        Dim Buffer(iReserved - 1) As Byte
        Marshal.Copy(iBmpPointer, Buffer, 0, iReserved)
        Return Buffer
    End Function

    Public Function GetSecurityInfo(SecurityItem As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.GetSecurityInfo(_handle, SecurityItem)
    End Function

    Public Function SelectIndex(NewIndex As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SelectIndex(_handle, NewIndex)
    End Function

    ''' <summary>
    ''' Like the other Select methods, only the identifier and the handle are forwarded; no field in
    ''' this class records the choice.
    ''' </summary>
    Public Function SelectDocument(DocumentID As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SelectDocument(_handle, DocumentID)
    End Function

    Public Function SelectFont(FontID As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SelectFont(_handle, FontID)
    End Function

    Public Function SelectImage(ImageID As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SelectImage(_handle, ImageID)
    End Function


    Public Function SelectPage(PageNumber As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SelectPage(_handle, PageNumber)
    End Function

    Public Function SelectRenderer(RendererID As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SelectRenderer(_handle, RendererID)
    End Function

    Public Function GetCurrentItem() As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.GetCurrentItem(_handle)
    End Function

    ''' <summary>
    ''' GetCurrentItem, GetNextItem and GetItemTotal take nothing but the handle, so any position
    ''' they report or advance is tracked outside this class.
    ''' </summary>
    Public Function GetNextItem() As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.GetNextItem(_handle)
    End Function

    Public Function GetItemTotal() As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.GetItemTotal(_handle)
    End Function

    ''' <summary>
    ''' Returns 0 both when no table is loaded and when the native call itself reports 0.
    ''' </summary>
    Public Function GetLastResult() As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.GetLastResult(_handle)
    End Function

    Public Function SetActionUrl(ActionID As Integer, NewURL As String) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SetActionUrl(_handle, ActionID, NewURL)
    End Function

    ''' <summary>
    ''' The colour components are passed as Doubles with no range check or scaling here.
    ''' </summary>
    Public Function SetItemColor(Index As Integer, Red As Double, Green As Double, Blue As Double) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SetItemColor(_handle, Index, Red, Green, Blue)
    End Function

    ''' <summary>
    ''' Width, DashOn and DashOff are forwarded as Doubles and Style as an Integer, all without
    ''' conversion.
    ''' </summary>
    Public Function SetItemBorderStyle(Index As Integer, Width As Double, Style As Integer, DashOn As Double, DashOff As Double) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SetItemBorderStyle(_handle, Index, Width, Style, DashOn, DashOff)
    End Function

    Public Function SetItemContents(Index As Integer, NewContents As String) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SetItemContents(_handle, Index, NewContents)
    End Function

    ''' <summary>
    ''' The three SetItem property methods share the Index and Tag pair and differ only in the type
    ''' of NewValue, which decides the native entry point that is called.
    ''' </summary>
    Public Function SetItemDoubleProperty(Index As Integer, Tag As Integer, NewValue As Double) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SetItemDoubleProperty(_handle, Index, Tag, NewValue)
    End Function

    Public Function SetItemIntProperty(Index As Integer, Tag As Integer, NewValue As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SetItemIntProperty(_handle, Index, Tag, NewValue)
    End Function


    ''' <summary>
    ''' QuadNumber and the four corner points are passed in the order X1, Y1 through X4, Y4; no
    ''' reordering or validation happens here.
    ''' </summary>
    Public Function SetItemQuadPoints(Index As Integer, QuadNumber As Integer, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, X3 As Double, Y3 As Double, X4 As Double, Y4 As Double) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SetItemQuadPoints(_handle, Index, QuadNumber, X1, Y1, X2, Y2, X3, Y3, X4, Y4)
    End Function

    Public Function SetItemRect(Index As Integer, Left As Double, Top As Double, Width As Double, Height As Double) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SetItemRect(_handle, Index, Left, Top, Width, Height)
    End Function


    Public Function SetItemStringProperty(Index As Integer, Tag As Integer, NewValue As String) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SetItemStringProperty(_handle, Index, Tag, NewValue)
    End Function

    ''' <summary>
    ''' The mode value is forwarded as is; this class keeps no copy of it.
    ''' </summary>
    Public Function SetAnsiMode(NewAnsiMode As Integer) As Integer
        If (_functionTable Is Nothing) Then Return 0
        Return _functionTable.SetAnsiMode(_handle, NewAnsiMode)
    End Function

End Class
