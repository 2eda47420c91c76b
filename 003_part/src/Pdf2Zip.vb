' Exposes a set of native setter routines as instance methods. Each method forwards its arguments,
' together with the _handle field, to a delegate held in the shared _functionTable. Every wrapper
' first checks that the table exists and returns 0 without any native call when it does not;
' otherwise the native Int32 result is returned unchanged. Apart from SetContentStream, no wrapper
' transforms, validates or range-checks its arguments. SetContentStream alone needs a fixed order
' of calls: within one call it creates, fills, consumes and releases a native buffer built from a
' managed byte array.
Imports System.Runtime.InteropServices

Partial Public Class Pdf2Zip
    ''' <summary>
    ''' Table of native entry points shared by all wrappers. When it is Nothing, every method here
    ''' returns 0, so a 0 result alone cannot tell a missing table from a native call that returned
    ''' 0.
    ''' </summary>
    Private _functionTable As NativeFunctionTable
    ''' <summary>
    ''' Passed unchanged as the first argument of each native call, so the wrappers act on whatever
    ''' the native side associates with this value. None of these methods assigns it.
    ''' </summary>
    Private _handle As Int32

#Region "wrapper functions"
    Public Function SetBaseURL(ByVal NewBaseURL As String) As Int32
        ' Guard repeated in every wrapper: with no function table the method returns 0 instead of
        ' throwing.
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetBaseURL(_handle, NewBaseURL)
    End Function

    Public Function SetBlendMode(ByVal BlendMode As Int32) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetBlendMode(_handle, BlendMode)
    End Function

    Public Function SetBreakString(ByVal NewBreakString As String) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetBreakString(_handle, NewBreakString)
    End Function

    ''' <summary>
    ''' CSDictID is passed in the same position as in SetDictType and SetCSWKT, so all three select
    ''' their target by that ID before the new value.
    ''' </summary>
    Public Function SetCS(ByVal CSDictID As Int32, ByVal NewEPSG As Int32) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetCS(_handle, CSDictID, NewEPSG)
    End Function

    Public Function SetDictType(ByVal CSDictID As Int32, ByVal NewDictType As Int32) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetDictType(_handle, CSDictID, NewDictType)
    End Function

    Public Function SetCSWKT(ByVal CSDictID As Int32, ByVal NewWKT As String) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetCSWKT(_handle, CSDictID, NewWKT)
    End Function

    Public Function SetFileName(ByVal FileName As String) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFileName(_handle, FileName)
    End Function

    Public Function SetCaptureOptionalContentGroup(ByVal CaptureID As Int32, ByVal OptionalContentGroupID As Int32) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetCaptureOptionalContentGroup(_handle, CaptureID, OptionalContentGroupID)
    End Function

    ''' <summary>
    ''' Isolate and Knockout are passed as Int32, not Boolean, so callers must supply the numeric
    ''' values the native routine expects.
    ''' </summary>
    Public Function SetCaptureTransparencyGroup(ByVal CaptureID As Int32, ByVal CS As Int32, ByVal Isolate As Int32, ByVal Knockout As Int32) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetCaptureTransparencyGroup(_handle, CaptureID, CS, Isolate, Knockout)
    End Function

    Public Function SetCatalogEntry(ByVal Key As String, ByVal NewValue As String) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetCatalogEntry(_handle, Key, NewValue)
    End Function

    Public Function SetCharWidth(ByVal CharCode As Int32, ByVal NewWidth As Int32) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetCharWidth(_handle, CharCode, NewWidth)
    End Function

    ''' <summary>
    ''' SetClippingPath and SetClippingPathEvenOdd take nothing but the handle, so the path they act
    ''' on is state kept behind _handle.
    ''' </summary>
    Public Function SetClippingPath() As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetClippingPath(_handle)
    End Function

    ''' <summary>
    ''' Differs from SetClippingPath only in which native routine is called.
    ''' </summary>
    Public Function SetClippingPathEvenOdd() As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetClippingPathEvenOdd(_handle)
    End Function

    Public Function SetCompatibility(ByVal CompatibilityItem As Int32, ByVal CompatibilityMode As Int32) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetCompatibility(_handle, CompatibilityItem, CompatibilityMode)
    End Function

    ''' <summary>
    ''' Source must not be Nothing, because its Length is read to size the native buffer. The whole
    ''' array is always passed: a 10-byte array gives FCreateBuffer(_handle, 10) and FAddToBuffer
    ''' with a length of 10.
    ''' </summary>
    Public Function SetContentStream(ByVal Source As Byte()) As Int32
        If _functionTable Is Nothing Then Return 0

        ' Pinning stops the garbage collector from moving the array while its raw address is in
        ' native hands. The pin must last past FAddToBuffer, so it is freed only at the end.
        Dim sourceHandle As GCHandle = GCHandle.Alloc(Source, GCHandleType.Pinned)
        ' The buffer exists only for this call. It is released before returning, so nothing may
        ' keep the pointer afterwards.
        Dim buffer As IntPtr = _functionTable.FCreateBuffer(_handle, Source.Length)
        ' The statuses of FAddToBuffer here and of FReleaseBuffer below are discarded, so only
        ' FSetContentStream's result reaches the caller.
        _functionTable.FAddToBuffer(_handle, buffer, sourceHandle.AddrOfPinnedObject(), Source.Length)
        ' Kept in a local so the release and unpinning can run before returning it.
        Dim result As Int32 = _functionTable.FSetContentStream(_handle, buffer)
        _functionTable.FReleaseBuffer(_handle, buffer)
        sourceHandle.Free()
        Return result
    End Function

    Public Function SetContentStreamOptional(ByVal OptionalContentGroupID As Int32) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetContentStreamOptional(_handle, OptionalContentGroupID)
    End Function

    ''' <summary>
    ''' Takes left and top plus width and height, passed unchanged. Left 10, Top 20, Width 100,
    ''' Height 50 is not turned into a right edge of 110, unlike SetDestProperties, which takes
    ''' Right and Bottom directly.
    ''' </summary>
    Public Function SetCropBox(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetCropBox(_handle, Left, Top, Width, Height)
    End Function

    Public Function SetCustomInformation(ByVal Key As String, ByVal NewValue As String) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetCustomInformation(_handle, Key, NewValue)
    End Function

    Public Function SetDashPattern(ByVal DashPattern As String, ByVal DashPhase As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetDashPattern(_handle, DashPattern, DashPhase)
    End Function

    ''' <summary>
    ''' Zoom and DestType are Int32 codes while the four edges are Double. All seven go to native
    ''' code in this order after the handle.
    ''' </summary>
    Public Function SetDestProperties(ByVal DestID As Int32, ByVal Zoom As Int32, ByVal DestType As Int32, ByVal Left As Double, ByVal Top As Double, ByVal Right As Double, ByVal Bottom As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetDestProperties(_handle, DestID, Zoom, DestType, Left, Top, Right, Bottom)
    End Function

    Public Function SetDestValue(ByVal DestID As Int32, ByVal ValueKey As Int32, ByVal NewValue As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetDestValue(_handle, DestID, ValueKey, NewValue)
    End Function

    Public Function SetDocumentMetadata(ByVal XMP As String) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetDocumentMetadata(_handle, XMP)
    End Function

    Public Function SetEmbeddedFileStrProperty(ByVal Index As Int32, ByVal Tag As Int32, ByVal NewValue As String) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetEmbeddedFileStrProperty(_handle, Index, Tag, NewValue)
    End Function

    ''' <summary>
    ''' Red, Green and Blue go through as given with no clamping, so any range the native side
    ''' expects must be met by the caller.
    ''' </summary>
    Public Function SetFillColor(ByVal Red As Double, ByVal Green As Double, ByVal Blue As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFillColor(_handle, Red, Green, Blue)
    End Function

    Public Function SetFillColorCMYK(ByVal C As Double, ByVal M As Double, ByVal Y As Double, ByVal K As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFillColorCMYK(_handle, C, M, Y, K)
    End Function

    ''' <summary>
    ''' A fill can be set from RGB, CMYK, a named separation with a tint, a shader name or a tiling
    ''' pattern name. Each setter forwards only its own arguments.
    ''' </summary>
    Public Function SetFillColorSep(ByVal ColorName As String, ByVal Tint As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFillColorSep(_handle, ColorName, Tint)
    End Function

    Public Function SetFillShader(ByVal ShaderName As String) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFillShader(_handle, ShaderName)
    End Function

    Public Function SetFillTilingPattern(ByVal PatternName As String) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFillTilingPattern(_handle, PatternName)
    End Function

    Public Function SetFindImagesMode(ByVal NewFindImagesMode As Int32) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFindImagesMode(_handle, NewFindImagesMode)
    End Function

    Public Function SetEncodingName(ByVal Encoding As Int32) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetEncodingName(_handle, Encoding)
    End Function

    ''' <summary>
    ''' The lower-case name is harmless because Visual Basic names are case-insensitive, so callers
    ''' may write SetFlags. The eight Int32 flags are passed by position, so their order matters.
    ''' </summary>
    Public Function setFlags(ByVal Fixed As Int32, ByVal Serif As Int32, ByVal Symbolic As Int32, ByVal Script As Int32, ByVal Italic As Int32, ByVal AllCap As Int32, ByVal SmallCap As Int32, ByVal ForceBold As Int32) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFlags(_handle, Fixed, Serif, Symbolic, Script, Italic, AllCap, SmallCap, ForceBold)
    End Function

    ''' <summary>
    ''' Index chooses the form field here and in every later SetFormField method. It is forwarded
    ''' without any bounds check.
    ''' </summary>
    Public Function SetFormFieldAlignment(ByVal Index As Int32, ByVal Alignment As Int32) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFormFieldAlignment(_handle, Index, Alignment)
    End Function

    Public Function SetFormFieldAnnotFlags(ByVal Index As Int32, ByVal NewFlags As Int32) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFormFieldAnnotFlags(_handle, Index, NewFlags)
    End Function

    ''' <summary>
    ''' Background and border colours come in RGB, CMYK, gray and separation forms, mirroring the
    ''' fill setters but with the field Index first.
    ''' </summary>
    Public Function SetFormFieldBackgroundColor(ByVal Index As Int32, ByVal Red As Double, ByVal Green As Double, ByVal Blue As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFormFieldBackgroundColor(_handle, Index, Red, Green, Blue)
    End Function

    Public Function SetFormFieldBackgroundColorCMYK(ByVal Index As Int32, ByVal C As Double, ByVal M As Double, ByVal Y As Double, ByVal K As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFormFieldBackgroundColorCMYK(_handle, Index, C, M, Y, K)
    End Function

    Public Function SetFormFieldBackgroundColorGray(ByVal Index As Int32, ByVal Gray As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFormFieldBackgroundColorGray(_handle, Index, Gray)
    End Function

    Public Function SetFormFieldBackgroundColorSep(ByVal Index As Int32, ByVal ColorName As String, ByVal Tint As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFormFieldBackgroundColorSep(_handle, Index, ColorName, Tint)
    End Function

    Public Function SetFormFieldBorderColor(ByVal Index As Int32, ByVal Red As Double, ByVal Green As Double, ByVal Blue As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFormFieldBorderColor(_handle, Index, Red, Green, Blue)
    End Function

    Public Function SetFormFieldBorderColorCMYK(ByVal Index As Int32, ByVal C As Double, ByVal M As Double, ByVal Y As Double, ByVal K As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFormFieldBorderColorCMYK(_handle, Index, C, M, Y, K)
    End Function

    Public Function SetFormFieldBorderColorGray(ByVal Index As Int32, ByVal Gray As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFormFieldBorderColorGray(_handle, Index, Gray)
    End Function

    Public Function SetFormFieldBorderColorSep(ByVal Index As Int32, ByVal ColorName As String, ByVal Tint As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFormFieldBorderColorSep(_handle, Index, ColorName, Tint)
    End Function

    ''' <summary>
    ''' Style is an Int32 code, while Width, DashOn and DashOff are Double values passed unchanged.
    ''' </summary>
    Public Function SetFormFieldBorderStyle(ByVal Index As Int32, ByVal Width As Double, ByVal Style As Int32, ByVal DashOn As Double, ByVal DashOff As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFormFieldBorderStyle(_handle, Index, Width, Style, DashOn, DashOff)
    End Function

    ''' <summary>
    ''' Uses the same Left, Top, Width, Height order as SetCropBox, preceded by the field Index.
    ''' </summary>
    Public Function SetFormFieldBounds(ByVal Index As Int32, ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double) As Int32
        If _functionTable Is Nothing Then Return 0

        Return _functionTable.FSetFormFieldBounds(_handle, Index, Left, Top, Width, Height)
    End Function
#End Region

End Class
