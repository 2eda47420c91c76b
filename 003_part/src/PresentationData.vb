' Wraps a table of native function delegates so that callers can query a document's tables, text
' blocks, page geometry, viewports, text measurement and document-level counts using ordinary .NET
' types. Every method follows the same pattern: if no function table is held, it returns a neutral
' value at once. Otherwise it invokes the matching delegate, passing the stored handle first and
' then the caller's arguments unchanged. String results pass through ToManagedString, and
' ReadNativeBytes makes a second native call to learn how many unmanaged bytes to copy. This part
' only reads the two fields and never assigns them, so until they are set every call returns its
' neutral value.
Partial Public Class PresentationData
    ''' <summary>
    ''' Holds the delegates each wrapper invokes. A Nothing value is the condition every method
    ''' checks first, returning "", 0 or an empty array instead of calling native code.
    ''' </summary>
    Private _functionTable As NativeFunctionTable
    ''' <summary>
    ''' Passed as the first argument to every native call, so all queries here address the same
    ''' native instance. No method validates it.
    ''' </summary>
    Private _handle As Integer

    ''' <summary>
    ''' Table, row, column and Tag go to native code without range checks. A "" result cannot
    ''' distinguish a missing function table from a genuinely empty cell.
    ''' </summary>
    Public Function GetCellText(TableID As Integer, RowNumber As Integer, ColumnNumber As Integer, Tag As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        ' The native return value is converted by ToManagedString, the same conversion used by
        ' every string-returning method here.
        Return ToManagedString(_functionTable.GetCellText.Invoke(_handle, TableID, RowNumber, ColumnNumber, Tag))
    End Function

    ''' <summary>
    ''' Row and column counts bound the RowNumber and ColumnNumber worth passing to GetCellText.
    ''' Both read 0 when no function table is held, so a loop from 0 to count - 1 then runs zero
    ''' times.
    ''' </summary>
    Public Function GetTableRowCount(TableID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetTableRowCount.Invoke(_handle, TableID)
    End Function

    Public Function GetTableColumnCount(TableID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetTableColumnCount.Invoke(_handle, TableID)
    End Function

    Public Function GetTableStyle(TableID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetTableStyle.Invoke(_handle, TableID)
    End Function

    ''' <summary>
    ''' With no function table this returns "", so an empty string here does not by itself show that
    ''' earlier calls succeeded.
    ''' </summary>
    Public Function GetLastErrorText() As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ToManagedString(_functionTable.GetLastErrorText.Invoke(_handle))
    End Function

    ''' <summary>
    ''' Returns 0 when no function table is held, so a caller that divides by this scale must guard
    ''' against zero itself.
    ''' </summary>
    Public Function GetUnitScale() As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetUnitScale.Invoke(_handle)
    End Function

    ''' <summary>
    ''' Index selects a block in the list named by TextBlockListID, and BoundIndex selects which
    ''' bound to read. All three values are forwarded as given.
    ''' </summary>
    Public Function GetTextBlockBound(TextBlockListID As Integer, Index As Integer, BoundIndex As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetTextBlockBound.Invoke(_handle, TextBlockListID, Index, BoundIndex)
    End Function

    ''' <summary>
    ''' CharIndex selects a single character within block Index, giving per-character widths
    ''' alongside the whole-block width from GetTextBlockWidth.
    ''' </summary>
    Public Function GetCharacterWidth(TextBlockListID As Integer, Index As Integer, CharIndex As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetCharacterWidth.Invoke(_handle, TextBlockListID, Index, CharIndex)
    End Function

    ''' <summary>
    ''' ColorComponent selects one component of the block's text colour, returned as a Double.
    ''' </summary>
    Public Function GetTextColorComponent(TextBlockListID As Integer, Index As Integer, ColorComponent As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetTextColorComponent.Invoke(_handle, TextBlockListID, Index, ColorComponent)
    End Function

    Public Function GetTextRunCount(TextBlockListID As Integer, Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetTextRunCount.Invoke(_handle, TextBlockListID, Index)
    End Function

    ''' <summary>
    ''' Gives how many Index values this list accepts in the per-block queries around it. It returns
    ''' 0 both for an empty list and when no function table is held.
    ''' </summary>
    Public Function GetTextBlockCount2(TextBlockListID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetTextBlockCount2.Invoke(_handle, TextBlockListID)
    End Function

    Public Function GetTextBlockText(TextBlockListID As Integer, Index As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ToManagedString(_functionTable.GetTextBlockText.Invoke(_handle, TextBlockListID, Index))
    End Function

    Public Function GetTextBlockWidth(TextBlockListID As Integer, Index As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetTextBlockWidth.Invoke(_handle, TextBlockListID, Index)
    End Function

    Public Function GetTextBlockFontName(TextBlockListID As Integer, Index As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ToManagedString(_functionTable.GetTextBlockFontName.Invoke(_handle, TextBlockListID, Index))
    End Function

    ''' <summary>
    ''' Edge is forwarded unchanged; which values are meaningful is decided by the native side.
    ''' </summary>
    Public Function GetEdgePosition(Edge As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetEdgePosition.Invoke(_handle, Edge)
    End Function

    ''' <summary>
    ''' Page height, width and DPI all read 0 without a function table, so anything derived from
    ''' them, such as width multiplied by DPI, also becomes 0.
    ''' </summary>
    Public Function GetPageHeight() As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetPageHeight.Invoke(_handle)
    End Function

    Public Function GetPageWidth() As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetPageWidth.Invoke(_handle)
    End Function

    Public Function GetPageDpi() As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetPageDpi.Invoke(_handle)
    End Function

    ''' <summary>
    ''' Text goes straight to the native delegate; how a Nothing string is marshalled depends on
    ''' that delegate's declaration.
    ''' </summary>
    Public Function MeasureTextWidth(Text As String) As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.MeasureTextWidth.Invoke(_handle, Text)
    End Function

    Public Function GetEncodingName(Encoding As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ToManagedString(_functionTable.GetEncodingName.Invoke(_handle, Encoding))
    End Function

    ''' <summary>
    ''' Dimension selects which size of the viewport to return for the given ViewPortID.
    ''' </summary>
    Public Function GetViewPortSize(ViewPortID As Integer, Dimension As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetViewPortSize.Invoke(_handle, ViewPortID, Dimension)
    End Function

    Public Function GetViewPortCount(ViewPortID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetViewPortCount.Invoke(_handle, ViewPortID)
    End Function

    Public Function GetViewPortName(ViewPortID As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ToManagedString(_functionTable.GetViewPortName.Invoke(_handle, ViewPortID))
    End Function

    Public Function GetViewPortFlags(ViewPortID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetViewPortFlags.Invoke(_handle, ViewPortID)
    End Function

    ''' <summary>
    ''' The parameter is bracketed because Option is a Visual Basic keyword.
    ''' </summary>
    Public Function GetOptionValue([Option] As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetOptionValue.Invoke(_handle, [Option])
    End Function

    ''' <summary>
    ''' FormatDelimitedText and SplitTextToWidth take the same arguments in the same order (width
    ''' first, then delimiter, then text), so a call can switch between them without reordering.
    ''' </summary>
    Public Function FormatDelimitedText(Width As Double, Delimiter As String, Text As String) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ToManagedString(_functionTable.FormatDelimitedText.Invoke(_handle, Width, Delimiter, Text))
    End Function

    Public Function SplitTextToWidth(Width As Double, Delimiter As String, Text As String) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ToManagedString(_functionTable.SplitTextToWidth.Invoke(_handle, Width, Delimiter, Text))
    End Function

    ''' <summary>
    ''' Width comes before Text here and in CountLinesForWidth, matching the order of the two
    ''' formatting methods above.
    ''' </summary>
    Public Function MeasureTextHeight(Width As Double, Text As String) As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.MeasureTextHeight.Invoke(_handle, Width, Text)
    End Function

    Public Function CountLinesForWidth(Width As Double, Text As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.CountLinesForWidth.Invoke(_handle, Width, Text)
    End Function

    Public Function GetImageCount() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetImageCount.Invoke(_handle)
    End Function

    ''' <summary>
    ''' Index is forwarded without checks; its valid range is whatever the native side accepts.
    ''' </summary>
    Public Function GetNameAt2(Index As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ToManagedString(_functionTable.GetNameAt2.Invoke(_handle, Index))
    End Function

    Public Function GetDelimiterText(Delimiter As String) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ToManagedString(_functionTable.GetDelimiterText.Invoke(_handle, Delimiter))
    End Function

    ''' <summary>
    ''' The field name is passed as a managed string, and the value comes back through
    ''' ToManagedString.
    ''' </summary>
    Public Function GetXfaFieldValue(XFAFieldName As String) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ToManagedString(_functionTable.GetXfaFieldValue.Invoke(_handle, XFAFieldName))
    End Function

    ''' <summary>
    ''' Returns a new zero-element array when no function table is held (an upper bound of -1 means
    ''' no elements), so callers can test Length rather than Nothing.
    ''' </summary>
    Public Function ReadNativeBytes(Options As Integer) As Byte()
        If _functionTable Is Nothing Then
            Return New Byte(-1) {}
        End If
        ' The pointer refers to unmanaged memory. The bytes are copied out instead of wrapped, so
        ' the returned array does not depend on that memory afterwards.
        Dim pointer As IntPtr = _functionTable.ReadNativeBytes.Invoke(_handle, Options)
        ' The size is requested only after the read call, so it describes the buffer that call
        ' produced. Swapping these two lines would pair the pointer with whatever size the handle
        ' reported earlier.
        Dim length As Integer = _functionTable.GetLastBufferSize.Invoke(_handle)
        ' Visual Basic array bounds are upper bounds, so length - 1 yields exactly length
        ' elements. For example, a length of 3 gives indices 0 to 2, and a length of 0 gives an
        ' empty array.
        Dim buffer As Byte() = New Byte(length - 1) {}
        ' Copies length bytes from the pointer into the array starting at index 0. Nothing here
        ' frees the unmanaged memory.
        System.Runtime.InteropServices.Marshal.Copy(pointer, buffer, 0, length)
        Return buffer
    End Function

    Public Function GetRecordCount() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetRecordCount.Invoke(_handle)
    End Function

    ''' <summary>
    ''' Index is forwarded as given, and the title comes back through ToManagedString like the other
    ''' string queries.
    ''' </summary>
    Public Function GetOutlineTitle3(Index As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ToManagedString(_functionTable.GetOutlineTitle3.Invoke(_handle, Index))
    End Function

    Public Function GetPageCount2() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetPageCount2.Invoke(_handle)
    End Function

    Public Function GetBoxProperty(BoxType As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetBoxProperty.Invoke(_handle, BoxType)
    End Function

    Public Function GetAnnotationCount() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetAnnotationCount.Invoke(_handle)
    End Function

    Public Function GetFormFieldCount() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetFormFieldCount.Invoke(_handle)
    End Function

    ''' <summary>
    ''' The fallback 0 is also an ordinary index value, so this result alone does not show whether a
    ''' function table is held.
    ''' </summary>
    Public Function GetCurrentPageIndex() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetCurrentPageIndex.Invoke(_handle)
    End Function

    Public Function GetLayerCount() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetLayerCount.Invoke(_handle)
    End Function

    ''' <summary>
    ''' Like the other count queries, this returns 0 when no function table is held.
    ''' </summary>
    Public Function GetStructureDepth() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetStructureDepth.Invoke(_handle)
    End Function
End Class
