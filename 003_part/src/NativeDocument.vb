Partial Public Class NativeDocument
    ''' <summary>
    ''' When no function table is loaded, every member returns an empty default instead of calling
    ''' the engine. Text gives "", numbers give 0, bytes give an empty array and the frame gives
    ''' IntPtr.Zero. These defaults cannot be told apart from a real empty or zero result.
    ''' </summary>
    Private _functionTable As NativeFunctionTable
    ''' <summary>
    ''' Passed as the first argument of every engine call to select this document.
    ''' </summary>
    Private _handle As Integer

    ''' <summary>
    ''' The dictionary ID is passed on unchanged. The engine's returned pointer is turned into text
    ''' by PointerToString, the same conversion every text getter here uses.
    ''' </summary>
    Public Function GetActionString(ByVal CSDictID As Integer) As String
        ' The table is tested on every call rather than once. A table set or cleared between two
        ' calls therefore changes the result of the very next call.
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.GetActionString(_handle, CSDictID))
        End If
    End Function

    ''' <summary>
    ''' Returns the engine's pointer as is, without copying. Callers must handle IntPtr.Zero, which
    ''' is also what they get when no engine is loaded.
    ''' </summary>
    Public Function GetFrameSharedImage(ByVal CanvasWidth As Integer, ByVal CanvasHeight As Integer) As System.IntPtr
        ' Width and height are passed to the engine as given. No check for zero or negative canvas
        ' sizes is made on this side.
        If _functionTable Is Nothing Then
            Return IntPtr.Zero
        Else
            Return _functionTable.GetFrameSharedImage(_handle, CanvasWidth, CanvasHeight)
        End If
    End Function

    ''' <summary>
    ''' Key is passed through untouched, so a Nothing or empty key reaches the engine as it is.
    ''' </summary>
    Public Function GetActionParam(ByVal Key As String) As String
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.GetActionParam(_handle, Key))
        End If
    End Function

    ''' <summary>
    ''' Unlike the text getters, this method copies raw bytes itself. It pairs a pointer call with a
    ''' separate size call instead of using PointerToString.
    ''' </summary>
    Public Function GetShapeIDBytes() As Byte()
        If _functionTable Is Nothing Then
            Return New Byte() {}
        Else

            ' GetDataSize takes only the handle, so the length used below is whatever the engine
            ' reports for this handle right after the pointer call. Keep the two calls adjacent
            ' and in this order.
            Dim ptVal As IntPtr = _functionTable.GetShapeIDPointer(_handle)
            Dim BytesCount As Integer = _functionTable.GetDataSize(_handle)
            ' VB array bounds are upper bounds, so BytesCount - 1 yields exactly BytesCount
            ' elements. A size of 16 gives indices 0 to 15. A size of 0 gives an empty array, and
            ' a negative size makes this allocation throw.
            Dim managedArray As Byte() = New Byte(BytesCount - 1) {}

            ' Copies the bytes into a managed array, so the returned result does not share the
            ' engine's buffer.
            System.Runtime.InteropServices.Marshal.Copy(ptVal, managedArray, 0, BytesCount)
            ' The array's length is the size the engine reported. An engine size of 16 gives a
            ' 16-byte result.
            Return managedArray
        End If
    End Function

    ''' <summary>
    ''' Key is sent to the engine as given, and the pointer the engine returns is converted to text.
    ''' </summary>
    Public Function GetArgument(ByVal Key As String) As String
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.GetArgument(_handle, Key))
        End If
    End Function

    ''' <summary>
    ''' Location is passed on unchanged. The whole result comes back as a single string, so any
    ''' separator or list layout inside it is set by the engine.
    ''' </summary>
    Public Function GetTableChildrenIDs(ByVal Location As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.GetTableChildrenIDs(_handle, Location))
        End If
    End Function

    ''' <summary>
    ''' Only the handle is passed, so the text describes whatever the engine holds for this document
    ''' as a whole.
    ''' </summary>
    Public Function GetInfo() As String
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.GetInfo(_handle))
        End If
    End Function

    ''' <summary>
    ''' DestID is not checked here. For an ID the engine does not know, the caller gets whatever
    ''' text the engine produces.
    ''' </summary>
    Public Function GetDestName(ByVal DestID As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.GetDestName(_handle, DestID))
        End If
    End Function

    ''' <summary>
    ''' This and GetValueKeyID take the same DestID and return the engine's integer unchanged.
    ''' </summary>
    Public Function GetElementKeyID(ByVal DestID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetElementKeyID(_handle, DestID)
        End If
    End Function

    Public Function GetValueKeyID(ByVal DestID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetValueKeyID(_handle, DestID)
        End If
    End Function

    ''' <summary>
    ''' Both DestID and ValueKey are passed on. The Double from the engine is returned as it is,
    ''' with no rounding or scaling.
    ''' </summary>
    Public Function GetValue(ByVal DestID As Integer, ByVal ValueKey As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetValue(_handle, DestID, ValueKey)
        End If
    End Function

    ''' <summary>
    ''' ActionType is sent as a string key. The engine's pointer result goes through the same text
    ''' conversion as the other getters.
    ''' </summary>
    Public Function GetProp(ByVal ActionType As String) As String
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.GetProp(_handle, ActionType))
        End If
    End Function

    ''' <summary>
    ''' Takes no argument but the handle and returns the engine's text for this document after
    ''' conversion.
    ''' </summary>
    Public Function GetText() As String
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.GetText(_handle))
        End If
    End Function

    ''' <summary>
    ''' GetBytesCount is its own engine call, separate from GetDataSize. Its value plays no part in
    ''' sizing the arrays built by GetShapeIDBytes or GetImageBytes.
    ''' </summary>
    Public Function GetBytesCount() As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetBytesCount(_handle)
        End If
    End Function

    ''' <summary>
    ''' Index is passed to the engine with no range check here, so out-of-range handling is up to
    ''' the engine.
    ''' </summary>
    Public Function GetItemID(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetItemID(_handle, Index)
        End If
    End Function

    ''' <summary>
    ''' Part and Options are passed on as plain integers, and the text result is converted from the
    ''' engine's pointer.
    ''' </summary>
    Public Function GetPartInfoDefaults(ByVal Part As Integer, ByVal Options As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.GetPartInfoDefaults(_handle, Part, Options))
        End If
    End Function

    ''' <summary>
    ''' Like GetInfo and GetState, this needs only the handle and returns converted text.
    ''' </summary>
    Public Function GetWorkItemInfo() As String
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.GetWorkItemInfo(_handle))
        End If
    End Function

    ''' <summary>
    ''' The count comes back as an integer, while the shape IDs come back as one string from
    ''' GetShapesIDs. This class does not check that the two agree.
    ''' </summary>
    Public Function GetShapesCount() As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetShapesCount(_handle)
        End If
    End Function

    ''' <summary>
    ''' The IDs arrive as a single converted string rather than an array, so callers must split it
    ''' themselves.
    ''' </summary>
    Public Function GetShapesIDs() As String
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.GetShapesIDs(_handle))
        End If
    End Function

    ''' <summary>
    ''' When no engine is loaded, this returns 0 and writes no file.
    ''' </summary>
    Public Function SaveAsImage(ByVal Index As Integer, ByVal FileName As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            ' FileName is passed as given, and the engine's integer result is returned unchanged.
            Return _functionTable.SaveAsImage(_handle, Index, FileName)
        End If
    End Function

    Public Function GetImageBytes(ByVal Index As Integer) As Byte()
        If _functionTable Is Nothing Then
            Return New Byte() {}
        Else

            ' This uses the same pointer-then-size pairing as GetShapeIDBytes. The size call has
            ' no Index, so it must directly follow this pointer call.
            Dim ptVal As IntPtr = _functionTable.GetImagePointer(_handle, Index)
            Dim BytesCount As Integer = _functionTable.GetDataSize(_handle)
            ' This uses the same upper-bound rule as GetShapeIDBytes: a reported size of 8 gives
            ' indices 0 to 7, so 8 bytes.
            Dim managedArray As Byte() = New Byte(BytesCount - 1) {}

            ' This copies BytesCount bytes from the start of the engine buffer into the new array,
            ' starting at index 0.
            System.Runtime.InteropServices.Marshal.Copy(ptVal, managedArray, 0, BytesCount)
            Return managedArray
        End If
    End Function

    ''' <summary>
    ''' Index is passed on, and the engine's integer is returned as it is.
    ''' </summary>
    Public Function GetIndexValue(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetIndexValue(_handle, Index)
        End If
    End Function

    ''' <summary>
    ''' Index and Tag are both sent to the engine, which alone decides what the pair selects.
    ''' </summary>
    Public Function GetTagValue(ByVal Index As Integer, ByVal Tag As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetTagValue(_handle, Index, Tag)
        End If
    End Function

    ''' <summary>
    ''' This takes the same Index and Tag pair as GetTagValue but returns converted text instead of
    ''' an integer.
    ''' </summary>
    Public Function GetTextLine(ByVal Index As Integer, ByVal Tag As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.GetTextLine(_handle, Index, Tag))
        End If
    End Function

    ''' <summary>
    ''' Only the handle is passed, and the returned pointer is converted to text.
    ''' </summary>
    Public Function GetState() As String
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.GetState(_handle))
        End If
    End Function

    ''' <summary>
    ''' Both file name and password are passed on as given. With no engine loaded, no engine call is
    ''' made at all.
    ''' </summary>
    Public Function ExtractEmbedFile(ByVal InputFileName As String, ByVal Password As String) As String
        If _functionTable Is Nothing Then
            Return ""
        Else
            Return PointerToString(_functionTable.ExtractEmbedFile(_handle, InputFileName, Password))
        End If
    End Function

    ''' <summary>
    ''' OutlineID is passed on, and the engine's integer is returned unchanged.
    ''' </summary>
    Public Function FindFirstNode(ByVal OutlineID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.FindFirstNode(_handle, OutlineID)
        End If
    End Function

    Public Function FindLastNodeIndex() As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.FindLastNodeIndex(_handle)
        End If
    End Function

    ''' <summary>
    ''' No argument but the handle is passed, and this method stores nothing itself. Any difference
    ''' between repeated calls comes from the engine.
    ''' </summary>
    Public Function FirstNext() As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.FirstNext(_handle)
        End If
    End Function

    ''' <summary>
    ''' FontFlagItemID is passed on, and the flag integer is returned without any masking here.
    ''' </summary>
    Public Function GetFontItemFlags(ByVal FontFlagItemID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetFontItemFlags(_handle, FontFlagItemID)
        End If
    End Function

    ''' <summary>
    ''' This returns the engine's flag value for Index as it is. Any bit meaning is left to the
    ''' caller.
    ''' </summary>
    Public Function GetItemFlags(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetItemFlags(_handle, Index)
        End If
    End Function

    Public Function GetLeadingItem() As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetLeadingItem(_handle)
        End If
    End Function

    ''' <summary>
    ''' TriggerEvent is sent as a string together with Index, and the integer result is passed back
    ''' unchanged.
    ''' </summary>
    Public Function FindTrigger(ByVal Index As Integer, ByVal TriggerEvent As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.FindTrigger(_handle, Index, TriggerEvent)
        End If
    End Function

    Public Function GetEffectValue(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetEffectValue(_handle, Index)
        End If
    End Function

    ''' <summary>
    ''' The colour comes back as one integer. For single parts as Doubles, see GetColorComponent.
    ''' </summary>
    Public Function GetTextColorByIndex(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetTextColorByIndex(_handle, Index)
        End If
    End Function

    ''' <summary>
    ''' Index and ColorComponent are passed through, and the Double result is returned without
    ''' conversion.
    ''' </summary>
    Public Function GetColorComponent(ByVal Index As Integer, ByVal ColorComponent As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetColorComponent(_handle, Index, ColorComponent)
        End If
    End Function

    Public Function GetFillColorByIndex(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetFillColorByIndex(_handle, Index)
        End If
    End Function

    ''' <summary>
    ''' This mirrors GetColorComponent but calls the engine's fill-colour function for the same kind
    ''' of Index and component pair.
    ''' </summary>
    Public Function GetFillColorComponent(ByVal Index As Integer, ByVal ColorComponent As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetFillColorComponent(_handle, Index, ColorComponent)
        End If
    End Function

    Public Function GetMasterIDByIndex(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetMasterIDByIndex(_handle, Index)
        End If
    End Function

    ''' <summary>
    ''' Index and PropKey are both passed on, and the Double from the engine is returned as it is.
    ''' </summary>
    Public Function GetPropValueByIndex(ByVal Index As Integer, ByVal PropKey As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetPropValueByIndex(_handle, Index, PropKey)
        End If
    End Function

    Public Function GetPropIndexByKey(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetPropIndexByKey(_handle, Index)
        End If
    End Function

    ''' <summary>
    ''' Index and Edge go to the engine unchanged, and its Double result is returned without any
    ''' range check.
    ''' </summary>
    Public Function GetShadowPropertyByIndex(ByVal Index As Integer, ByVal Edge As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        Else
            Return _functionTable.GetShadowPropertyByIndex(_handle, Index, Edge)
        End If
    End Function
End Class
