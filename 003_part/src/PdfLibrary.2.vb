' Wraps a native PDF function table with one method per operation, using two shared members: the
' instance handle `_handle` and the delegate table `_functionTable`. Each method first checks
' whether the table exists and, if not, returns a neutral default: 0, 0.0, an empty string or an
' empty byte array. Otherwise it invokes the matching delegate with `_handle` as the first
' argument and the caller's identifiers after it, unchanged and unvalidated. String results go
' through ResultToString. Byte results are rebuilt by pairing the returned pointer with a
' follow-up GetBinaryLength call.
Imports System.Runtime.InteropServices

Partial Public Class PdfLibrary

    ''' <summary>
    ''' Forwards the destination rectangle (left, bottom, width, height) to the native call without
    ''' checks. A result of 0 can mean either that the function table is missing or that the native
    ''' call itself returned 0.
    ''' </summary>
    Public Function DADrawCapturedPage(ByVal FileHandle As Integer, ByVal DACaptureID As Integer, ByVal DestPageRef As Integer, ByVal PntLeft As Double, ByVal PntBottom As Double, ByVal PntWidth As Double, ByVal PntHeight As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DADrawCapturedPage.Invoke(_handle, FileHandle, DACaptureID, DestPageRef, PntLeft, PntBottom, PntWidth, PntHeight)
    End Function
    ''' <summary>
    ''' Same forwarding as DADrawCapturedPage, with Angle appended as the final native argument
    ''' after the rectangle.
    ''' </summary>
    Public Function DADrawRotatedCapturedPage(ByVal FileHandle As Integer, ByVal DACaptureID As Integer, ByVal DestPageRef As Integer, ByVal PntLeft As Double, ByVal PntBottom As Double, ByVal PntWidth As Double, ByVal PntHeight As Double, Angle As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DADrawRotatedCapturedPage.Invoke(_handle, FileHandle, DACaptureID, DestPageRef, PntLeft, PntBottom, PntWidth, PntHeight, Angle)
    End Function
    ''' <summary>
    ''' RootPath goes straight to the delegate as a String, so any conversion of the path to native
    ''' text happens in the delegate's marshalling, not here.
    ''' </summary>
    Public Function DAEmbedFileStreams(ByVal FileHandle As Integer, ByVal RootPath As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAEmbedFileStreams.Invoke(_handle, FileHandle, RootPath)
    End Function

    ''' <summary>
    ''' Options is passed through untouched. When the table is missing the empty string returned is
    ''' the same value an empty page would give, so callers cannot tell the two apart.
    ''' </summary>
    Public Function DAExtractPageText(ByVal FileHandle As Integer, ByVal PageRef As Integer, ByVal Options As Integer) As String
        If _functionTable Is Nothing Then Return ""
        Return ResultToString(_functionTable.DAExtractPageText.Invoke(_handle, FileHandle, PageRef, Options))
    End Function

    ''' <summary>
    ''' Returns an Integer identifier. The DAGetTextBlock methods below accept a TextBlockListID and
    ''' no FileHandle, so the list is addressed on its own.
    ''' </summary>
    Public Function DAExtractPageTextBlocks(ByVal FileHandle As Integer, ByVal PageRef As Integer, ByVal ExtractOptions As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAExtractPageTextBlocks.Invoke(_handle, FileHandle, PageRef, ExtractOptions)
    End Function

    Public Function DAFindPage(ByVal FileHandle As Integer, ByVal Page As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAFindPage.Invoke(_handle, FileHandle, Page)
    End Function

    Public Function DAGetAnnotationCount(ByVal FileHandle As Integer, ByVal PageRef As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAGetAnnotationCount.Invoke(_handle, FileHandle, PageRef)
    End Function

    Public Function DAGetFormFieldCount(ByVal FileHandle As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAGetFormFieldCount.Invoke(_handle, FileHandle)
    End Function

    ''' <summary>
    ''' FieldIndex is not checked against DAGetFormFieldCount; any out-of-range handling is left to
    ''' the native side.
    ''' </summary>
    Public Function DAGetFormFieldTitle(ByVal FileHandle As Integer, ByVal FieldIndex As Integer) As String
        If _functionTable Is Nothing Then Return ""
        Return ResultToString(_functionTable.DAGetFormFieldTitle.Invoke(_handle, FileHandle, FieldIndex))
    End Function
    Public Function DAGetFormFieldValue(ByVal FileHandle As Integer, ByVal FieldIndex As Integer) As String
        If _functionTable Is Nothing Then Return ""
        Return ResultToString(_functionTable.DAGetFormFieldValue.Invoke(_handle, FileHandle, FieldIndex))
    End Function

    ''' <summary>
    ''' Copies native image bytes into a managed array. The data call returns only a pointer, so the
    ''' length comes from a separate call.
    ''' </summary>
    Public Function DAGetImageDataFromList(ByVal FileHandle As Integer, ByVal ImageListID As Integer, ByVal ImageIndex As Integer) As Byte()
        If _functionTable Is Nothing Then Return New Byte(-1) {}
        Dim ImageAddr As IntPtr = _functionTable.DAGetImageDataFromList.Invoke(_handle, FileHandle, ImageListID, ImageIndex)
        ' GetBinaryLength receives only `_handle` and no reference to ImageAddr. The pairing
        ' therefore depends on calling it immediately after the data call on the same instance.
        Dim ImageLen As Integer = _functionTable.GetBinaryLength.Invoke(_handle)
        ' The upper bound is ImageLen - 1: with ImageLen = 1200 the array holds indices 0 to 1199,
        ' which is 1200 bytes. With ImageLen = 0 the bound is -1, which gives an empty array.
        Dim ByteArray(ImageLen - 1) As Byte
        ' Copying into a managed array means the caller's result is no longer tied to the native
        ' buffer that ImageAddr points at.
        Marshal.Copy(ImageAddr, ByteArray, 0, ImageLen)
        Return ByteArray
    End Function
    ''' <summary>
    ''' PropertyID picks the property; its meaning lies with the native library. The default for a
    ''' missing table is 0.0.
    ''' </summary>
    Public Function DAGetImageDblProperty(ByVal FileHandle As Integer, ByVal ImageListID As Integer, ByVal ImageIndex As Integer, ByVal PropertyID As Integer) As Double
        If _functionTable Is Nothing Then Return 0.0
        Return _functionTable.DAGetImageDblProperty.Invoke(_handle, FileHandle, ImageListID, ImageIndex, PropertyID)
    End Function
    Public Function DAGetImageIntProperty(ByVal FileHandle As Integer, ByVal ImageListID As Integer, ByVal ImageIndex As Integer, ByVal PropertyID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAGetImageIntProperty.Invoke(_handle, FileHandle, ImageListID, ImageIndex, PropertyID)
    End Function
    Public Function DAGetImageListCount(ByVal FileHandle As Integer, ByVal ImageListID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAGetImageListCount.Invoke(_handle, FileHandle, ImageListID)
    End Function
    Public Function DAGetInformation(ByVal FileHandle As Integer, ByVal Key As String) As String
        If _functionTable Is Nothing Then Return ""
        Return ResultToString(_functionTable.DAGetInformation.Invoke(_handle, FileHandle, Key))
    End Function

    Public Function DAGetObjectCount(ByVal FileHandle As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAGetObjectCount.Invoke(_handle, FileHandle)
    End Function
    ''' <summary>
    ''' Uses the same pointer-then-GetBinaryLength pairing as DAGetImageDataFromList, applied to the
    ''' object chosen by ObjectNumber.
    ''' </summary>
    Public Function DAGetObjectSource(ByVal FileHandle As Integer, ByVal ObjectNumber As Integer) As Byte()
        If _functionTable Is Nothing Then Return New Byte(-1) {}
        Dim Bytes As IntPtr = _functionTable.DAGetObjectSource.Invoke(_handle, FileHandle, ObjectNumber)
        Dim BytesLen As Integer = _functionTable.GetBinaryLength.Invoke(_handle)
        Dim outBytes(BytesLen - 1) As Byte
        ' A BytesLen of 0 makes outBytes empty, and the copy then moves nothing.
        Marshal.Copy(Bytes, outBytes, 0, BytesLen)
        Return outBytes
    End Function
    ''' <summary>
    ''' BoxIndex and Dimension are both forwarded as plain integers; this wrapper does not interpret
    ''' either selector.
    ''' </summary>
    Public Function DAGetPageBox(ByVal FileHandle As Integer, ByVal PageRef As Integer, ByVal BoxIndex As Integer, ByVal Dimension As Integer) As Double
        If _functionTable Is Nothing Then Return 0.0
        Return _functionTable.DAGetPageBox.Invoke(_handle, FileHandle, PageRef, BoxIndex, Dimension)
    End Function
    ''' <summary>
    ''' Uses the same pairing as DAGetImageDataFromList, here for the content of the page given by
    ''' PageRef.
    ''' </summary>
    Public Function DAGetPageContentBytes(ByVal FileHandle As Integer, ByVal PageRef As Integer) As Byte()
        If _functionTable Is Nothing Then Return New Byte(-1) {}
        Dim Bytes As IntPtr = _functionTable.DAGetPageContentBytes.Invoke(_handle, FileHandle, PageRef)
        Dim BytesLen As Integer = _functionTable.GetBinaryLength.Invoke(_handle)
        Dim outBytes(BytesLen - 1) As Byte
        Marshal.Copy(Bytes, outBytes, 0, BytesLen)
        Return outBytes
    End Function
    Public Function DAGetPageCount(ByVal FileHandle As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAGetPageCount.Invoke(_handle, FileHandle)
    End Function
    Public Function DAGetPageHeight(ByVal FileHandle As Integer, ByVal PageRef As Integer) As Double
        If _functionTable Is Nothing Then Return 0.0
        Return _functionTable.DAGetPageHeight.Invoke(_handle, FileHandle, PageRef)
    End Function
    ''' <summary>
    ''' Returns an Integer list identifier, the kind taken as ImageListID by DAGetImageListCount,
    ''' the image property getters and DAReleaseImageList.
    ''' </summary>
    Public Function DAGetPageImageList(ByVal FileHandle As Integer, ByVal PageRef As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAGetPageImageList.Invoke(_handle, FileHandle, PageRef)
    End Function

    Public Function DAGetPageWidth(ByVal FileHandle As Integer, ByVal PageRef As Integer) As Double
        If _functionTable Is Nothing Then Return 0.0
        Return _functionTable.DAGetPageWidth.Invoke(_handle, FileHandle, PageRef)
    End Function

    ''' <summary>
    ''' BoundIndex selects one bound of the block given by Index, and both are forwarded without
    ''' range checks.
    ''' </summary>
    Public Function DAGetTextBlockBound(ByVal TextBlockListID As Integer, ByVal Index As Integer, ByVal BoundIndex As Integer) As Double
        If _functionTable Is Nothing Then Return 0.0
        Return _functionTable.DAGetTextBlockBound.Invoke(_handle, TextBlockListID, Index, BoundIndex)
    End Function
    ''' <summary>
    ''' CharIndex addresses a single character inside the block given by Index. Neither index is
    ''' checked against DAGetTextBlockCount or the text length.
    ''' </summary>
    Public Function DAGetTextBlockCharWidth(ByVal TextBlockListID As Integer, ByVal Index As Integer, ByVal CharIndex As Integer) As Double
        If _functionTable Is Nothing Then Return 0.0
        Return _functionTable.DAGetTextBlockCharWidth.Invoke(_handle, TextBlockListID, Index, CharIndex)
    End Function
    ''' <summary>
    ''' ColorComponent is forwarded as is; how many components are meaningful is not decided here.
    ''' </summary>
    Public Function DAGetTextBlockColor(ByVal TextBlockListID As Integer, ByVal Index As Integer, ByVal ColorComponent As Integer) As Double
        If _functionTable Is Nothing Then Return 0.0
        Return _functionTable.DAGetTextBlockColor.Invoke(_handle, TextBlockListID, Index, ColorComponent)
    End Function

    Public Function DAGetTextBlockColorType(ByVal TextBlockListID As Integer, ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAGetTextBlockColorType.Invoke(_handle, TextBlockListID, Index)
    End Function
    Public Function DAGetTextBlockCount(ByVal TextBlockListID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAGetTextBlockCount.Invoke(_handle, TextBlockListID)
    End Function

    Public Function DAGetTextBlockFontName(ByVal TextBlockListID As Integer, ByVal Index As Integer) As String
        If _functionTable Is Nothing Then Return ""
        Return ResultToString(_functionTable.DAGetTextBlockFontName.Invoke(_handle, TextBlockListID, Index))
    End Function
    Public Function DAGetTextBlockFontSize(ByVal TextBlockListID As Integer, ByVal Index As Integer) As Double
        If _functionTable Is Nothing Then Return 0.0
        Return _functionTable.DAGetTextBlockFontSize.Invoke(_handle, TextBlockListID, Index)
    End Function
    Public Function DAGetTextBlockText(ByVal TextBlockListID As Integer, ByVal Index As Integer) As String
        If _functionTable Is Nothing Then Return ""
        Return ResultToString(_functionTable.DAGetTextBlockText.Invoke(_handle, TextBlockListID, Index))
    End Function

    ''' <summary>
    ''' The result stays an Integer rather than being converted to Boolean, so callers compare the
    ''' native value themselves.
    ''' </summary>
    Public Function DAHasPageBox(ByVal FileHandle As Integer, ByVal PageRef As Integer, ByVal BoxIndex As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAHasPageBox.Invoke(_handle, FileHandle, PageRef, BoxIndex)
    End Function
    Public Function DAHidePage(ByVal FileHandle As Integer, ByVal PageRef As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAHidePage.Invoke(_handle, FileHandle, PageRef)
    End Function
    ''' <summary>
    ''' Options is forwarded unchanged along with both page references; the wrapper does not compare
    ''' PageRef and TargetPageRef.
    ''' </summary>
    Public Function DAMovePage(ByVal FileHandle As Integer, ByVal PageRef As Integer, ByVal TargetPageRef As Integer, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAMovePage.Invoke(_handle, FileHandle, PageRef, TargetPageRef, Options)
    End Function

    Public Function DANewPage(ByVal FileHandle As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DANewPage.Invoke(_handle, FileHandle)
    End Function

    ''' <summary>
    ''' PageCount reaches the native call unchecked, so zero or negative counts are handled entirely
    ''' there.
    ''' </summary>
    Public Function DANewPages(ByVal FileHandle As Integer, ByVal PageCount As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DANewPages.Invoke(_handle, FileHandle, PageCount)
    End Function

    ''' <summary>
    ''' Both InputFileName and Password go through delegate string marshalling. The Integer returned
    ''' is the kind other methods take as FileHandle, and 0 is returned when the table is missing.
    ''' </summary>
    Public Function DAOpenFile(ByVal InputFileName As String, ByVal Password As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAOpenFile.Invoke(_handle, InputFileName, Password)
    End Function
    ''' <summary>
    ''' Same arguments and defaults as DAOpenFile, but calls the separate read-only entry point.
    ''' </summary>
    Public Function DAOpenFileReadOnly(ByVal InputFileName As String, ByVal Password As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAOpenFileReadOnly.Invoke(_handle, InputFileName, Password)
    End Function
    Public Function DAPageRotation(ByVal FileHandle As Integer, ByVal PageRef As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAPageRotation.Invoke(_handle, FileHandle, PageRef)
    End Function
    ''' <summary>
    ''' Takes the same FileHandle and ImageListID pair as the image getters above, and returns the
    ''' native Integer result or 0 without a table.
    ''' </summary>
    Public Function DAReleaseImageList(ByVal FileHandle As Integer, ByVal ImageListID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.DAReleaseImageList.Invoke(_handle, FileHandle, ImageListID)
    End Function
End Class
