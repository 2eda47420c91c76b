' Wraps a native function table for reading PDF documents in managed methods. Each public method
' passes the stored handle, plus its own arguments, to the matching entry of _functionTable and
' returns that result. Each method first checks that the table is present. If it is not, the
' method returns 0, String.Empty or an empty byte array without calling native code, so callers
' cannot tell a missing table from a real zero or empty answer. Strings come back as native
' pointers converted by PtrToString. Byte results are native pointers whose length is read by a
' follow-up GetLastBufferLength call, and OpenFromBytes stages the caller's array in a native
' block just for the open call.
Partial Public Class PdfReader

#Region " Init "

    ''' <summary>
    ''' Checked at the top of every method below, so a reader whose table is Nothing makes no native
    ''' calls and returns only defaults.
    ''' </summary>
    Private _functionTable As NativeFunctionTable
    ''' <summary>
    ''' Passed unchanged as the first argument of every native call, so all calls made through one
    ''' PdfReader address the same native-side context.
    ''' </summary>
    Private _handle As Integer

#End Region

#Region " Methods "


    Public Function GetImageListItemBytes(ByVal ImageListID As Integer, ByVal ImageIndex As Integer, ByVal Options As Integer) As Byte()
        If _functionTable Is Nothing Then Return New Byte() {}
        Dim ObjPtr As IntPtr = _functionTable.GetImageListItemBytes(_handle, ImageListID, ImageIndex, Options)
        ' The length comes from a separate call made after the pointer is obtained. Keep these two
        ' calls adjacent so the length pairs with this pointer and not with some later native
        ' call.
        Dim DataLen As Integer = _functionTable.GetLastBufferLength(_handle)
        ' The upper bound is DataLen - 1. A length of 5 gives Data(4), five slots from 0 to 4, and
        ' a length of 0 gives Data(-1), an empty array.
        Dim Data(DataLen - 1) As Byte
        ' Copies the bytes out of native memory, so the returned array does not depend on the
        ' native buffer staying alive after this method returns.
        System.Runtime.InteropServices.Marshal.Copy(ObjPtr, Data, 0, DataLen)
        Return Data
    End Function


    Public Function GetImageListItemDoubleProperty(ByVal ImageListID As Integer, ByVal ImageIndex As Integer, ByVal PropertyID As Integer) As Double
        If _functionTable Is Nothing Then Return 0
        ' PropertyID selects which numeric property of the image is read;
        ' GetImageListItemIntProperty is the Integer counterpart taking the same three arguments.
        Return _functionTable.GetImageListItemDoubleProperty(_handle, ImageListID, ImageIndex, PropertyID)
    End Function


    Public Function GetImageListItemIntProperty(ByVal ImageListID As Integer, ByVal ImageIndex As Integer, ByVal PropertyID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetImageListItemIntProperty(_handle, ImageListID, ImageIndex, PropertyID)
    End Function


    Public Function GetImageListCount() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetImageListCount(_handle)
    End Function


    Public Function OpenFromFile(ByVal FileName As String) As Integer
        If _functionTable Is Nothing Then Return 0
        ' The native Integer result is returned as is. The 0 returned when no table is loaded
        ' looks the same as a native result of 0.
        Return _functionTable.OpenFromFile(_handle, FileName)
    End Function


    Public Function OpenFromBytes(ByVal Source() As Byte) As Integer
        If _functionTable Is Nothing Then Return 0
        ' Pinning keeps the garbage collector from moving Source while its raw address is handed
        ' to native CopyMem. The handle must be freed, or the array stays pinned.
        Dim SourceHandle As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(Source, System.Runtime.InteropServices.GCHandleType.Pinned)
        ' Native block sized to exactly Source.Length bytes. For a 1,024-byte array, CopyMem below
        ' copies all 1,024 bytes into it.
        Dim Ptr As IntPtr = _functionTable.AllocMem(_handle, Source.Length)
        _functionTable.CopyMem(_handle, Ptr, SourceHandle.AddrOfPinnedObject(), Source.Length)
        ' Opens from the native copy rather than from the managed array.
        Dim Result As Integer = _functionTable.OpenFromMemory(_handle, Ptr)
        ' The native block is released as soon as OpenFromMemory returns, and only then is the pin
        ' released. Result is held so it can be returned after both frees.
        _functionTable.FreeMem(_handle, Ptr)
        SourceHandle.Free()
        Return Result
    End Function


    Public Function GetErrorCode() As Integer
        If _functionTable Is Nothing Then Return 0
        ' Reports the error state through the native table. Without a table it yields 0, which
        ' callers cannot tell apart from a native error code of 0.
        Return _functionTable.GetErrorCode(_handle)
    End Function


    Public Function GetMetadataString(ByVal Key As Integer) As String
        If _functionTable Is Nothing Then Return String.Empty
        ' Key is passed through unchanged. The native pointer is turned into a managed String by
        ' PtrToString, as in every other String-returning method here.
        Return PtrToString(_functionTable.GetMetadataString(_handle, Key))
    End Function


    Public Function GetNameString(ByVal CharsetIndex As Integer, ByVal Options As Integer) As String
        If _functionTable Is Nothing Then Return String.Empty
        ' The same pattern as GetNameStringForCodePage below, except that the first argument is a
        ' charset index instead of a code page; Options is forwarded as is in both.
        Return PtrToString(_functionTable.GetNameString(_handle, CharsetIndex, Options))
    End Function


    Public Function GetNameStringForCodePage(ByVal CodePage As Integer, ByVal Options As Integer) As String
        If _functionTable Is Nothing Then Return String.Empty
        Return PtrToString(_functionTable.GetNameStringForCodePage(_handle, CodePage, Options))
    End Function


    Public Function FindCharPair(ByVal CharPair As String) As Integer
        If _functionTable Is Nothing Then Return 0
        ' CharPair is passed to the native call as a managed String, and the Integer answer is
        ' returned unchanged.
        Return _functionTable.FindCharPair(_handle, CharPair)
    End Function


    Public Function GetTitle() As String
        If _functionTable Is Nothing Then Return String.Empty
        Return PtrToString(_functionTable.GetTitle(_handle))
    End Function


    Public Function GetFlags() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetFlags(_handle)
    End Function


    Public Function GetMeasureDictItemCount(ByVal MeasureDictID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetMeasureDictItemCount(_handle, MeasureDictID)
    End Function


    Public Function GetMeasureDictItemValue(ByVal MeasureDictID As Integer, ByVal ItemIndex As Integer) As Double
        If _functionTable Is Nothing Then Return 0
        ' ItemIndex picks one value within the dictionary named by MeasureDictID;
        ' GetMeasureDictItemCount reports how many there are.
        Return _functionTable.GetMeasureDictItemValue(_handle, MeasureDictID, ItemIndex)
    End Function


    Public Function GetMeasureDictUnitCount(ByVal MeasureDictID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetMeasureDictUnitCount(_handle, MeasureDictID)
    End Function


    Public Function GetMeasureDictFormatCount(ByVal MeasureDictID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetMeasureDictFormatCount(_handle, MeasureDictID)
    End Function


    Public Function GetMeasureDictKind(ByVal MeasureDictID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetMeasureDictKind(_handle, MeasureDictID)
    End Function


    Public Function GetMeasureDictScale(ByVal MeasureDictID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetMeasureDictScale(_handle, MeasureDictID)
    End Function


    Public Function GetMeasureDictOffset(ByVal MeasureDictID As Integer, ByVal ItemIndex As Integer) As Double
        If _functionTable Is Nothing Then Return 0
        ' Takes the same dictionary ID and item index as GetMeasureDictItemValue but reads the
        ' offset entry.
        Return _functionTable.GetMeasureDictOffset(_handle, MeasureDictID, ItemIndex)
    End Function


    Public Function GetMeasureDictPointCount(ByVal MeasureDictID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetMeasureDictPointCount(_handle, MeasureDictID)
    End Function


    Public Function GetMeasureDictPointValue(ByVal MeasureDictID As Integer, ByVal ItemIndex As Integer) As Double
        If _functionTable Is Nothing Then Return 0
        ' Indexed like GetMeasureDictItemValue, with GetMeasureDictPointCount giving the number of
        ' point entries.
        Return _functionTable.GetMeasureDictPointValue(_handle, MeasureDictID, ItemIndex)
    End Function


    Public Function GetMeasureDictUnitFlags(ByVal MeasureDictID As Integer, ByVal UnitIndex As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        ' UnitIndex selects the unit within the dictionary; GetMeasureDictUnitCount gives the
        ' count.
        Return _functionTable.GetMeasureDictUnitFlags(_handle, MeasureDictID, UnitIndex)
    End Function


    Public Function GetNamedDestination(ByVal DestName As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetNamedDestination(_handle, DestName)
    End Function


    Public Function GetOutlinePageNumber(ByVal OutlineID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetOutlinePageNumber(_handle, OutlineID)
    End Function


    Public Function GetOutlineCount() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetOutlineCount(_handle)
    End Function


    Public Function GetObjectType(ByVal ObjectNumber As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetObjectType(_handle, ObjectNumber)
    End Function


    Public Function GetObjectStreamData(ByVal ObjectNumber As Integer) As Byte()
        If _functionTable Is Nothing Then Return New Byte() {}
        ' Same pointer-then-length sequence as GetImageListItemBytes: the pointer is fetched
        ' first, then its length, then the bytes are copied into a managed array sized DataLen.
        Dim ObjPtr As IntPtr = _functionTable.GetObjectStreamData(_handle, ObjectNumber)
        Dim DataLen As Integer = _functionTable.GetLastBufferLength(_handle)
        Dim Data(DataLen - 1) As Byte
        ' A DataLen of 0 leaves Data empty, so an object with no stream data returns an empty
        ' array, the same as when no table is loaded.
        System.Runtime.InteropServices.Marshal.Copy(ObjPtr, Data, 0, DataLen)
        Return Data
    End Function


    Public Function GetPermissions() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetPermissions(_handle)
    End Function


    Public Function GetKeywords() As String
        If _functionTable Is Nothing Then Return String.Empty
        Return PtrToString(_functionTable.GetKeywords(_handle))
    End Function


    Public Function GetFileVersion() As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetFileVersion(_handle)
    End Function


    Public Function SetOptionalContentGroupState(ByVal OptionalContentConfigID As Integer, ByVal OptionalContentGroupID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        ' The config ID and group ID are forwarded in that order; SetOptionalContentConfigGroup
        ' takes the same two arguments.
        Return _functionTable.SetOptionalContentGroupState(_handle, OptionalContentConfigID, OptionalContentGroupID)
    End Function


    Public Function GetOptionalContentGroupCount(ByVal OptionalContentConfigID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetOptionalContentGroupCount(_handle, OptionalContentConfigID)
    End Function


    Public Function GetOptionalContentGroupVisibility(ByVal OptionalContentConfigID As Integer, ByVal ItemIndex As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        ' ItemIndex addresses a group within the config, as in GetOptionalContentGroupName and
        ' GetOptionalContentGroupIntent.
        Return _functionTable.GetOptionalContentGroupVisibility(_handle, OptionalContentConfigID, ItemIndex)
    End Function


    Public Function GetOptionalContentGroupName(ByVal OptionalContentConfigID As Integer, ByVal ItemIndex As Integer) As String
        If _functionTable Is Nothing Then Return String.Empty
        Return PtrToString(_functionTable.GetOptionalContentGroupName(_handle, OptionalContentConfigID, ItemIndex))
    End Function


    Public Function SetOptionalContentGroupUsage(ByVal OptionalContentConfigID As Integer, ByVal ItemIndex As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetOptionalContentGroupUsage(_handle, OptionalContentConfigID, ItemIndex)
    End Function


    Public Function GetOptionalContentGroupIntent(ByVal OptionalContentConfigID As Integer, ByVal ItemIndex As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetOptionalContentGroupIntent(_handle, OptionalContentConfigID, ItemIndex)
    End Function


    Public Function SetOptionalContentConfigGroup(ByVal OptionalContentConfigID As Integer, ByVal OptionalContentGroupID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetOptionalContentConfigGroup(_handle, OptionalContentConfigID, OptionalContentGroupID)
    End Function


    Public Function GetFormFieldIndex(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.GetFormFieldIndex(_handle, Index)
    End Function


    Public Function GetOptionalContentGroupTitle(ByVal OptionalContentGroupID As Integer) As String
        If _functionTable Is Nothing Then Return String.Empty
        ' Keyed by group ID alone, unlike GetOptionalContentGroupName, which takes a config ID and
        ' an item index.
        Return PtrToString(_functionTable.GetOptionalContentGroupTitle(_handle, OptionalContentGroupID))
    End Function


#End Region

End Class
