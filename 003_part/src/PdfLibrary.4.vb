' Each method forwards one query to the native function table in _functionTable, passing the
' instance's _handle first and the caller's arguments after it unchanged. When no function table
' is loaded, every method skips the native call and returns a neutral value: 0 for numbers, an
' empty string for text, and an empty byte array for binary results. Text results pass through
' ConvertNativeString before they are returned. Binary results come back as a pointer, and their
' length is read afterwards with GetLastBufferSize, so that size call has to follow the call that
' produced the buffer on the same handle.
Imports System.Runtime.InteropServices

Partial Public Class PdfLibrary
    ''' <summary>
    ''' The 0 returned when there is no function table looks the same as a 0 from the native call,
    ''' so callers cannot use the result alone to tell whether the library was loaded.
    ''' </summary>
    Public Function GetOptionalContentGroupState(OptionalContentGroupID As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetOptionalContentGroupState(Me._handle, OptionalContentGroupID)
    End Function
    Public Function GetOptionalContentUsage(OptionalContentGroupID As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetOptionalContentUsage(Me._handle, OptionalContentGroupID)
    End Function
    ''' <summary>
    ''' Only the handle is passed, so this count depends on the instance's native state and not on
    ''' any group ID.
    ''' </summary>
    Public Function GetOptionalContentConfigCount() As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetOptionalContentConfigCount(Me._handle)
    End Function
    ''' <summary>
    ''' Any checking of OutlineID is left to the native call, because this wrapper passes it through
    ''' as given.
    ''' </summary>
    Public Function GetOutlineActionId(OutlineID As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetOutlineActionId(Me._handle, OutlineID)
    End Function
    ''' <summary>
    ''' The result is a Double, so the fallback 0 widens to 0.0. ColorComponent picks which
    ''' component is read and is passed on without checking.
    ''' </summary>
    Public Function GetOutlineColorComponent(OutlineID As Integer, ColorComponent As Integer) As Double
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetOutlineColorComponent(Me._handle, OutlineID, ColorComponent)
    End Function
    Public Function GetOutlineChildCount(OutlineID As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetOutlineChildCount(Me._handle, OutlineID)
    End Function
    ''' <summary>
    ''' Unlike the outline getters around it, this one takes a position named Index instead of an
    ''' OutlineID, and returns whatever the native call gives for that position.
    ''' </summary>
    Public Function GetOutlineItemIndex(Index As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetOutlineItemIndex(Me._handle, Index)
    End Function
    ''' <summary>
    ''' The raw native result is handed to ConvertNativeString. The empty-string fallback applies
    ''' only when no function table exists, not when the native side returns no text.
    ''' </summary>
    Public Function GetOutlineTitle(OutlineID As Integer) As String
        If Me._functionTable Is Nothing Then
            Return ""
        End If
        Return Me.ConvertNativeString(_functionTable.GetOutlineTitle(Me._handle, OutlineID))
    End Function
    Public Function GetOutlinePageNumber(OutlineID As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetOutlinePageNumber(Me._handle, OutlineID)
    End Function
    Public Function GetOutlineUri(OutlineID As Integer) As String
        If Me._functionTable Is Nothing Then
            Return ""
        End If
        Return Me.ConvertNativeString(_functionTable.GetOutlineUri(Me._handle, OutlineID))
    End Function
    Public Function GetOutlineActionType(OutlineID As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetOutlineActionType(Me._handle, OutlineID)
    End Function
    Public Function GetOutlineIsOpen(OutlineID As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetOutlineIsOpen(Me._handle, OutlineID)
    End Function
    Public Function GetOutlineNamedDestination(OutlineID As Integer) As String
        If Me._functionTable Is Nothing Then
            Return ""
        End If
        Return Me.ConvertNativeString(_functionTable.GetOutlineNamedDestination(Me._handle, OutlineID))
    End Function
    Public Function GetPageBoxValue(BoxType As Integer, Dimension As Integer) As Double
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetPageBoxValue(Me._handle, BoxType, Dimension)
    End Function
    Public Function GetTextWithOptions(Options As Integer) As String
        If Me._functionTable Is Nothing Then
            Return ""
        End If
        Return Me.ConvertNativeString(_functionTable.GetTextWithOptions(Me._handle, Options))
    End Function
    ''' <summary>
    ''' The native bytes are copied into a managed array, so the caller gets its own Byte() instead
    ''' of a pointer into native memory.
    ''' </summary>
    Public Function GetContentBytes() As Byte()
        If Me._functionTable Is Nothing Then
            Return New Byte() {}
        End If
        ' The pointer refers to a buffer filled by the native call, and the buffer's length does
        ' not come back with it.
        Dim dataPointer As IntPtr = _functionTable.GetContentBytes(Me._handle)
        ' The size is read immediately after GetContentBytes on the same handle. A
        ' buffer-producing call made in between would leave dataSize describing a different buffer
        ' than dataPointer.
        Dim dataSize As Integer = _functionTable.GetLastBufferSize(Me._handle)
        ' VB array bounds give the upper index, which is why the bound is dataSize - 1. A size of
        ' 5 gives New Byte(4), with indices 0 to 4 and five bytes. A size of 0 gives New Byte(-1),
        ' which is an empty array.
        Dim bytes As Byte() = New Byte(dataSize - 1) {}
        ' Exactly dataSize bytes are copied from the start of the native buffer into the array,
        ' beginning at offset 0.
        Marshal.Copy(dataPointer, bytes, 0, dataSize)
        Return bytes
    End Function
    Public Function GetFormFieldFlags(Options As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetFormFieldFlags(Me._handle, Options)
    End Function
    ''' <summary>
    ''' ActionType is a string key here, unlike the integer IDs used elsewhere. The native result is
    ''' converted like the other text getters.
    ''' </summary>
    Public Function GetActionDetails(ActionType As String) As String
        If Me._functionTable Is Nothing Then
            Return ""
        End If
        Return Me.ConvertNativeString(_functionTable.GetActionDetails(Me._handle, ActionType))
    End Function
    Public Function GetDictionaryKey(DictIndex As Integer) As String
        If Me._functionTable Is Nothing Then
            Return ""
        End If
        Return Me.ConvertNativeString(_functionTable.GetDictionaryKey(Me._handle, DictIndex))
    End Function
    Public Function GetAnnotationCount2() As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetAnnotationCount2(Me._handle)
    End Function
    Public Function GetPageLabel(Page As Integer) As String
        If Me._functionTable Is Nothing Then
            Return ""
        End If
        Return Me.ConvertNativeString(_functionTable.GetPageLabel(Me._handle, Page))
    End Function
    Public Function GetPageCount() As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetPageCount(Me._handle)
    End Function
    ''' <summary>
    ''' This follows the same pointer-then-size sequence as GetContentBytes. StartPage, EndPage and
    ''' Options are passed on without any check of their order or range.
    ''' </summary>
    Public Function GetPageRangeBytes(StartPage As Integer, EndPage As Integer, Options As Integer) As Byte()
        If Me._functionTable Is Nothing Then
            Return New Byte() {}
        End If
        Dim dataPointer As IntPtr = _functionTable.GetPageRangeBytes(Me._handle, StartPage, EndPage, Options)
        ' The size is read right after GetPageRangeBytes, so it belongs to this range's buffer and
        ' not to an earlier byte call.
        Dim dataSize As Integer = _functionTable.GetLastBufferSize(Me._handle)
        Dim bytes As Byte() = New Byte(dataSize - 1) {}
        Marshal.Copy(dataPointer, bytes, 0, dataSize)
        Return bytes
    End Function
    Public Function GetEmbeddedFileCount() As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetEmbeddedFileCount(Me._handle)
    End Function
    Public Function GetExtractedText(ExtractOptions As Integer) As String
        If Me._functionTable Is Nothing Then
            Return ""
        End If
        Return Me.ConvertNativeString(_functionTable.GetExtractedText(Me._handle, ExtractOptions))
    End Function
    Public Function GetSignatureFieldCount() As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetSignatureFieldCount(Me._handle)
    End Function
    Public Function GetSignatureFieldFlags(Index As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetSignatureFieldFlags(Me._handle, Index)
    End Function
    ''' <summary>
    ''' The parameter is named OutlineID but is simply passed as the second argument of
    ''' GetAnnotationFlags.
    ''' </summary>
    Public Function GetAnnotationFlags(OutlineID As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetAnnotationFlags(Me._handle, OutlineID)
    End Function
    Public Function GetTextFieldFlags(OutlineID As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetTextFieldFlags(Me._handle, OutlineID)
    End Function
    Public Function GetPrinterSetting(PrinterName As String) As String
        If Me._functionTable Is Nothing Then
            Return ""
        End If
        Return Me.ConvertNativeString(_functionTable.GetPrinterSetting(Me._handle, PrinterName))
    End Function
    ''' <summary>
    ''' PrinterName is passed as a managed String. How it is marshalled is set by the function
    ''' table's declaration, not by this wrapper.
    ''' </summary>
    Public Function GetPrintTicket(PrinterName As String) As Byte()
        If Me._functionTable Is Nothing Then
            Return New Byte() {}
        End If
        Dim dataPointer As IntPtr = _functionTable.GetPrintTicket(Me._handle, PrinterName)
        ' GetLastBufferSize is paired with GetPrintTicket in the same order as in the other byte
        ' getters. Moving it before the GetPrintTicket call would size the array from a different
        ' buffer.
        Dim dataSize As Integer = _functionTable.GetLastBufferSize(Me._handle)
        Dim bytes As Byte() = New Byte(dataSize - 1) {}
        Marshal.Copy(dataPointer, bytes, 0, dataSize)
        Return bytes
    End Function
    Public Function GetPrinterDescription(PrinterName As String) As String
        If Me._functionTable Is Nothing Then
            Return ""
        End If
        Return Me.ConvertNativeString(_functionTable.GetPrinterDescription(Me._handle, PrinterName))
    End Function
    Public Function GetMetadataString() As String
        If Me._functionTable Is Nothing Then
            Return ""
        End If
        Return Me.ConvertNativeString(_functionTable.GetMetadataString(Me._handle))
    End Function
    ''' <summary>
    ''' The version comes back as a Double, and it is 0 when no function table is loaded.
    ''' </summary>
    Public Function GetDocumentVersion() As Double
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetDocumentVersion(Me._handle)
    End Function
    ''' <summary>
    ''' ArrayPosition selects one entry for the process given by SignProcessID. Both values go to
    ''' the native call as given.
    ''' </summary>
    Public Function GetSignProcessArrayValue(SignProcessID As Integer, ArrayPosition As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetSignProcessArrayValue(Me._handle, SignProcessID, ArrayPosition)
    End Function
    Public Function GetSignProcessStatus(SignProcessID As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetSignProcessStatus(Me._handle, SignProcessID)
    End Function
    ''' <summary>
    ''' GetStringListCount and GetStringListItem take the same StringListID.
    ''' </summary>
    Public Function GetStringListCount(StringListID As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetStringListCount(Me._handle, StringListID)
    End Function
    ''' <summary>
    ''' ItemIndex is not checked against GetStringListCount here, so keeping it in range is left to
    ''' the caller and the native side.
    ''' </summary>
    Public Function GetStringListItem(StringListID As Integer, ItemIndex As Integer) As String
        If Me._functionTable Is Nothing Then
            Return ""
        End If
        Return Me.ConvertNativeString(_functionTable.GetStringListItem(Me._handle, StringListID, ItemIndex))
    End Function
    ''' <summary>
    ''' This method takes the same TableID, RowNumber, ColumnNumber and Tag arguments as
    ''' GetTableCellIntValue. The two differ only in whether the native side returns a Double or an
    ''' Integer.
    ''' </summary>
    Public Function GetTableCellNumber(TableID As Integer, RowNumber As Integer, ColumnNumber As Integer, Tag As Integer) As Double
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetTableCellNumber(Me._handle, TableID, RowNumber, ColumnNumber, Tag)
    End Function
    ''' <summary>
    ''' This is the Integer counterpart of GetTableCellNumber. Its fallback is also 0, so a loaded
    ''' table cell holding 0 cannot be told apart from a missing library.
    ''' </summary>
    Public Function GetTableCellIntValue(TableID As Integer, RowNumber As Integer, ColumnNumber As Integer, Tag As Integer) As Integer
        If Me._functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetTableCellIntValue(Me._handle, TableID, RowNumber, ColumnNumber, Tag)
    End Function
End Class
