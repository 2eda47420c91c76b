' Thin wrappers that forward each call to a native routine held in the delegate table
' `_functionTable`, always passing the shared `_handle` first and the caller's arguments unchanged
' after it. Every wrapper checks the table first and returns a neutral value when it is missing,
' so nothing native runs before the table is set. Methods returning text pass the native result
' through `ReadNativeString`, so callers get a .NET String and never the raw pointer.
' `ReadImageData` is the only method that makes two native calls, and their order matters.
Imports System.Runtime.InteropServices

Partial Public Class PdfLibrary

    Public Function ExportFile(ByVal InputFileName As String,
         ByVal Password As String, ByVal OutputFileName As String,
         ByVal RangeList As String, ByVal Options As Integer) As Integer
        ' Every method in this part uses this guard. With no table it returns 0 for Integer and
        ' Double results, "" for String results and an empty Byte array for image data, instead of
        ' failing on a Nothing delegate.
        If _functionTable Is Nothing Then
            Return 0
        End If
        ' `_handle` comes first, then the five arguments in declared order. No path or range text
        ' is checked here, so all validation happens in the native routine.
        Return _functionTable.ExportFile.Invoke(_handle, InputFileName, Password, OutputFileName, RangeList, Options)
    End Function

    ''' <summary>
    ''' Forwards the range text unchanged. No managed state records the range, so any effect on
    ''' later calls depends on the native side.
    ''' </summary>
    Public Function SetPageRange(ByVal RangeList As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetPageRange.Invoke(_handle, RangeList)
    End Function

    Public Function SetExtractOptions(ByVal ExtractOptions As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetExtractOptions.Invoke(_handle, ExtractOptions)
    End Function

    ''' <summary>
    ''' `StartPage` and `PageCount` are not range-checked here. Zero or negative values go straight
    ''' to the native routine.
    ''' </summary>
    Public Function SelectPages(ByVal StartPage As Integer, ByVal PageCount As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SelectPages.Invoke(_handle, StartPage, PageCount)
    End Function

    Public Function OpenList(ByVal ListName As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.OpenList.Invoke(_handle, ListName)
    End Function

    ''' <summary>
    ''' Combines the list name and index in one native call. The pointer result is converted at
    ''' once, so callers only ever see a String.
    ''' </summary>
    Public Function GetListItem(ByVal ListName As String, ByVal Index As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ReadNativeString(_functionTable.GetListItem.Invoke(_handle, ListName, Index))
    End Function

    ''' <summary>
    ''' `Begin`, `Finish` and `Commit` keep no managed flag. Calling them out of order is not
    ''' detected in this class.
    ''' </summary>
    Public Function Finish() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.Finish.Invoke(_handle)
    End Function

    Public Function SetTitle(ByVal Title As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetTitle.Invoke(_handle, Title)
    End Function

    Public Function Begin() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.Begin.Invoke(_handle)
    End Function

    ''' <summary>
    ''' The four Doubles describe the block's box, and `HAlign`, `VAlign` and `Rotate` go through as
    ''' raw integers. No mapping or validation happens on the managed side.
    ''' </summary>
    Public Function PlaceBlock(
         ByVal Left As Double, ByVal Top As Double, ByVal Width As Double,
         ByVal Height As Double, ByVal HAlign As Integer, ByVal VAlign As Integer,
         ByVal Rotate As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.PlaceBlock.Invoke(_handle, Left, Top, Width, Height, HAlign, VAlign, Rotate)
    End Function

    ''' <summary>
    ''' Same box arguments as `PlaceText` plus an angle in Double. The text and option flags are
    ''' forwarded unchanged.
    ''' </summary>
    Public Function PlaceRotatedText(
         ByVal Left As Double, ByVal Top As Double, ByVal Width As Double,
         ByVal Height As Double, ByVal Angle As Double, ByVal Text As String,
         ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.PlaceRotatedText.Invoke(_handle, Left, Top, Width, Height, Angle, Text, Options)
    End Function

    Public Function PlaceText(
         ByVal Left As Double, ByVal Top As Double, ByVal Width As Double,
         ByVal Height As Double, ByVal Text As String, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.PlaceText.Invoke(_handle, Left, Top, Width, Height, Text, Options)
    End Function

    ''' <summary>
    ''' `SetItemOptions`, `RemoveItem` and `GetPageItem` take a bare index that is passed on without
    ''' bounds checks against `CountEntries`.
    ''' </summary>
    Public Function SetItemOptions(ByVal Index As Integer, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetItemOptions.Invoke(
            _handle, Index, Options)
    End Function

    Public Function RemoveItem(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.RemoveItem.Invoke(
            _handle, Index)
    End Function

    Public Function Commit() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.Commit.Invoke(
            _handle)
    End Function

    ''' <summary>
    ''' `ReadDescription`, `ReadLabel` and `ReadSummary` take only the handle. Each returns whatever
    ''' text the native side currently reports, converted by `ReadNativeString`.
    ''' </summary>
    Public Function ReadDescription() As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ReadNativeString(_functionTable.ReadDescription.Invoke(_handle))
    End Function

    ''' <summary>
    ''' The count comes straight from the native routine. Code looping over items should read it
    ''' again after `RemoveItem`, because nothing here caches it.
    ''' </summary>
    Public Function CountEntries() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.CountEntries.Invoke(
            _handle)
    End Function

    Public Function ReadLabel() As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ReadNativeString(_functionTable.ReadLabel.Invoke(
            _handle)
        )
    End Function

    Public Function ReadSummary() As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ReadNativeString(
            _functionTable.ReadSummary.Invoke(_handle))
    End Function

    ''' <summary>
    ''' Returns the native Integer as is. With no function table it returns 0, the same value as any
    ''' native result of 0.
    ''' </summary>
    Public Function Validate() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.Validate.Invoke(
            _handle)
    End Function

    ''' <summary>
    ''' `Lock` and `Unlock` keep no managed counter. Balancing the calls is left to the caller and
    ''' the native routine.
    ''' </summary>
    Public Function Lock() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.Lock.Invoke(
            _handle)
    End Function

    Public Function Unlock() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.Unlock.Invoke(
            _handle)
    End Function

    Public Function GetPageItem(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetPageItem.Invoke(
            _handle, Index)
    End Function

    ''' <summary>
    ''' `SetScriptAction` and `SetLinkAction` share the same shape: an item index, an action type
    ''' string, and then either script text or a link string.
    ''' </summary>
    Public Function SetScriptAction(ByVal Index As Integer, ByVal ActionType As String, ByVal JavaScript As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetScriptAction.Invoke(
            _handle, Index, ActionType, JavaScript)
    End Function

    Public Function SetLinkAction(ByVal Index As Integer, ByVal ActionType As String, ByVal Link As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetLinkAction.Invoke(
            _handle, Index, ActionType, Link)
    End Function

    ''' <summary>
    ''' The action ID is forwarded unchanged. `ReadActionType`, `ReadActionName` and
    ''' `ReadActionValue` each make a separate native call for the same ID.
    ''' </summary>
    Public Function ReadActionType(ByVal ActionID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.ReadActionType.Invoke(
            _handle, ActionID)
    End Function

    Public Function ReadActionName(ByVal ActionID As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ReadNativeString(
            _functionTable.ReadActionName.Invoke(
                _handle, ActionID
        ))
    End Function

    Public Function ReadActionValue(ByVal ActionID As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ReadNativeString(
            _functionTable.ReadActionValue.Invoke(_handle, ActionID))
    End Function

    ''' <summary>
    ''' Two integers select the analysis and the item within it. The returned pointer is turned into
    ''' a String.
    ''' </summary>
    Public Function ReadAnalysis(ByVal AnalysisID As Integer, ByVal AnalysisItem As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ReadNativeString(_functionTable.ReadAnalysis.Invoke(_handle, AnalysisID, AnalysisItem))
    End Function

    Public Function ReadItemType(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.ReadItemType.Invoke(
            _handle, Index)
    End Function

    ''' <summary>
    ''' The Integer literal 0 widens to the Double result. `ReadNumber`, `ReadQuadPoint` and
    ''' `MeasureBarcode` therefore all fall back to 0.0.
    ''' </summary>
    Public Function ReadNumber(ByVal Index As Integer, ByVal Tag As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.ReadNumber.Invoke(
            _handle, Index, Tag)
    End Function

    ''' <summary>
    ''' `CountTags`, `SetTag`, `RemoveTag`, `ReadNumber` and `ReadTag` all address an item by
    ''' `Index`. Tag numbers are passed as raw integers.
    ''' </summary>
    Public Function CountTags(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.CountTags.Invoke(
            _handle, Index)
    End Function

    Public Function SetTag(ByVal Index As Integer, ByVal Tag As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetTag.Invoke(
            _handle, Index, Tag)
    End Function

    Public Function RemoveTag(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.RemoveTag.Invoke(
            _handle, Index)
    End Function

    ''' <summary>
    ''' Three nested indices pick the item, the quad and the point within it. None of them is
    ''' bounds-checked before the native call.
    ''' </summary>
    Public Function ReadQuadPoint(ByVal Index As Integer, ByVal QuadNumber As Integer, ByVal PointNumber As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.ReadQuadPoint.Invoke(
            _handle, Index, QuadNumber, PointNumber)
    End Function

    ''' <summary>
    ''' The option flags and sound file name are forwarded unchanged. The file path is not checked
    ''' to exist on the managed side.
    ''' </summary>
    Public Function SetSound(ByVal Index As Integer, ByVal Options As Integer, ByVal SoundFileName As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetSound.Invoke(
            _handle, Index, Options, SoundFileName)
    End Function

    Public Function ReadImageData(ByVal Index As Integer, ByVal Options As Integer) As Byte()
        If _functionTable Is Nothing Then
            Return New Byte() {}
        End If
        ' The first native call returns the address of the image bytes for the chosen item and
        ' options.
        Dim Addr As System.IntPtr = _functionTable.ReadImageData.Invoke(
            _handle, Index, Options)
        ' The length is read in a second call, after the data call. So it describes the buffer
        ' just returned, and swapping the two calls could pair a length with a different buffer.
        Dim Length As Integer = _functionTable.GetImageDataLength.Invoke(
            _handle)
        ' VB array bounds are inclusive, so `Length - 1` yields exactly `Length` elements: a
        ' length of 1024 gives indices 0 to 1023. A length of 0 gives Arr(-1), an empty array.
        Dim Arr(Length - 1) As Byte
        ' `Marshal.Copy` moves `Length` bytes from unmanaged memory into the managed array. The
        ' returned array therefore stays valid after the native buffer changes. With a length of
        ' 0, nothing is copied.
        System.Runtime.InteropServices.Marshal.Copy(Addr, Arr, 0, Length)
        Return Arr
    End Function

    ''' <summary>
    ''' `Tag` selects which text value of item `Index` to read. The pointer result is converted by
    ''' `ReadNativeString`.
    ''' </summary>
    Public Function ReadTag(ByVal Index As Integer, ByVal Tag As Integer) As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ReadNativeString(_functionTable.ReadTag.Invoke(
            _handle, Index, Tag
        ))
    End Function

    ''' <summary>
    ''' The nominal width, text and barcode type go to the native routine, and its Double result is
    ''' returned as is.
    ''' </summary>
    Public Function MeasureBarcode(ByVal NominalWidth As Double, ByVal Text As String, ByVal Barcode As Integer) As Double
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.MeasureBarcode.Invoke(
            _handle, NominalWidth, Text, Barcode)
    End Function

    ''' <summary>
    ''' Takes only the handle, so it reports whatever barcode text the native side currently holds.
    ''' </summary>
    Public Function ReadBarcodeText() As String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ReadNativeString(_functionTable.ReadBarcodeText.Invoke(
            _handle
        ))
    End Function

    ''' <summary>
    ''' `LoadDictionary` and `UnloadDictionary` forward the same kind of ID. No managed list tracks
    ''' which dictionaries are loaded, so matching the calls is up to the caller.
    ''' </summary>
    Public Function LoadDictionary(ByVal CSDictID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.LoadDictionary.Invoke(
            _handle, CSDictID)
    End Function

    Public Function UnloadDictionary(ByVal CSDictID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.UnloadDictionary.Invoke(
            _handle, CSDictID)
    End Function

End Class
