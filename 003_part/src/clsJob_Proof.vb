' Wraps a table of native functions behind one instance handle, so callers can work with
' documents, pages, drawing, HTML text and settings through ordinary methods. Every method follows
' the same path: if _functionTable is Nothing it returns a default at once, and otherwise it
' forwards its arguments unchanged to the matching table entry with _handle put in front. No
' argument is checked or converted on the managed side. The exceptions are the byte-array and
' string methods, which turn native results into managed values. Neither field is assigned in this
' part of the class, so both must be set before any call does native work.
Imports System.Runtime.InteropServices

Partial Public Class clsJob_Proof
    ''' <summary>
    ''' Source of every native entry point used below; when it is Nothing, each method skips the
    ''' native call and returns its default (0, an empty string or an empty array).
    ''' </summary>
    Private _functionTable As NativeFunctionTable
    ''' <summary>
    ''' Instance handle passed as the first argument to every native call; nothing in this part of
    ''' the class changes it.
    ''' </summary>
    Private _handle As Integer

    ''' <summary>
    ''' The integer methods leave through Exit Function when the table is missing, which returns 0
    ''' because that is the default of Int32; with a table, the native result is returned as is.
    ''' </summary>
    Public Function GetTextBlockCount(ByVal TextBlockListID As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.GetTextBlockCount(_handle, TextBlockListID)
    End Function

    ''' <summary>
    ''' FileHandle is forwarded unchanged beside _handle; the page, save, export and flush methods
    ''' below take the same value.
    ''' </summary>
    Public Function CloseDocument(ByVal FileHandle As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.CloseDocument(_handle, FileHandle)
    End Function

    ''' <summary>
    ''' DC is an unmanaged pointer handed straight to the native call with no check here, so it must
    ''' be valid for as long as that call runs.
    ''' </summary>
    Public Function RenderPage(ByVal FileHandle As System.Int32, ByVal PageRef As System.Int32, ByVal DPI As System.Int32, ByVal DC As IntPtr) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.RenderPage(_handle, FileHandle, PageRef, DPI, DC)
    End Function

    ''' <summary>
    ''' FileName reaches the native side exactly as given; no path or existence test happens in this
    ''' wrapper.
    ''' </summary>
    Public Function SavePageImage(ByVal FileHandle As System.Int32, ByVal PageRef As System.Int32, ByVal Options As System.Int32, ByVal DPI As System.Int32, ByVal FileName As System.String) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.SavePageImage(_handle, FileHandle, PageRef, Options, DPI, FileName)
    End Function

    ''' <summary>
    ''' Unlike the integer methods, a missing table yields an empty array, because New Byte(-1) {}
    ''' has zero elements; callers can test Length rather than check for Nothing.
    ''' </summary>
    Public Function GetPageImageBytes(ByVal FileHandle As System.Int32, ByVal PageRef As System.Int32, ByVal Options As System.Int32, ByVal DPI As System.Int32) As Byte()
        If _functionTable Is Nothing Then
            Return New Byte(-1) {}
        End If
        Dim Result As IntPtr
        ' The native call hands back a pointer to a buffer held on the native side, not a managed
        ' array.
        Result = _functionTable.GetPageImageBytes(_handle, FileHandle, PageRef, Options, DPI)
        ' The length comes from a separate call on the same handle, made right after the image
        ' call; the copy below treats this count as the size of the buffer at Result.
        Dim ByteCount As Int32 = _functionTable.GetImageBufferSize(_handle)
        ' A failed image call gives a null pointer: there is nothing to copy.
        If Result = IntPtr.Zero Then
            Return New Byte(-1) {}
        End If
        ' An upper bound of ByteCount - 1 gives exactly ByteCount elements: a count of 4096 gives
        ' indices 0 to 4095, and a count of 0 gives an empty array.
        Dim ByteArray As Byte() = New Byte(ByteCount - 1) {}
        ' Marshal.Copy moves the bytes into managed memory, so the returned array no longer
        ' depends on the native buffer once this line has run.
        Marshal.Copy(Result, ByteArray, 0, ByteCount)
        Return ByteArray
    End Function

    ''' <summary>
    ''' Angle and Options are sent without range checks; the native side alone decides which values
    ''' it accepts.
    ''' </summary>
    Public Function RotatePage(ByVal FileHandle As System.Int32, ByVal PageRef As System.Int32, ByVal Angle As System.Int32, ByVal Options As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.RotatePage(_handle, FileHandle, PageRef, Angle, Options)
    End Function

    ''' <summary>
    ''' OutputFileName is forwarded as given, together with the same FileHandle the other document
    ''' methods use.
    ''' </summary>
    Public Function SaveDocument(ByVal FileHandle As System.Int32, ByVal OutputFileName As System.String) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.SaveDocument(_handle, FileHandle, OutputFileName)
    End Function

    ''' <summary>
    ''' ImageListID and ImageIndex go through unchanged; the index is not compared with any count on
    ''' this side.
    ''' </summary>
    Public Function ExportImage(ByVal FileHandle As System.Int32, ByVal ImageListID As System.Int32, ByVal ImageIndex As System.Int32, ByVal ImageFileName As System.String) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.ExportImage(_handle, FileHandle, ImageListID, ImageIndex, ImageFileName)
    End Function

    ''' <summary>
    ''' Key and NewValue are both forwarded strings; neither an empty nor a Nothing value is
    ''' filtered out before the native call.
    ''' </summary>
    Public Function PMGSetDocumentMetadata(ByVal FileHandle As System.Int32, ByVal Key As System.String, ByVal NewValue As System.String) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.PMGSetDocumentMetadata(_handle, FileHandle, Key, NewValue)
    End Function

    ''' <summary>
    ''' The corners (X1, Y1) and (X2, Y2) follow BoxIndex in that order; swapping the pairs here
    ''' would change the box the native side receives.
    ''' </summary>
    Public Function PMGSetPageBoxMeasurement(ByVal FileHandle As System.Int32, ByVal PageRef As System.Int32, ByVal BoxIndex As System.Int32, ByVal X1 As System.Double, ByVal Y1 As System.Double, ByVal X2 As System.Double, ByVal Y2 As System.Double) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.PMGSetPageBoxMeasurement(_handle, FileHandle, PageRef, BoxIndex, X1, Y1, X2, Y2)
    End Function

    ''' <summary>
    ''' PntWidth and PntHeight pass through as doubles; no unit conversion takes place in this
    ''' wrapper.
    ''' </summary>
    Public Function SetPageSize(ByVal FileHandle As System.Int32, ByVal PageRef As System.Int32, ByVal PntWidth As System.Double, ByVal PntHeight As System.Double) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.SetPageSize(_handle, FileHandle, PageRef, PntWidth, PntHeight)
    End Function

    Public Function AddRectangle(ByVal Left As System.Double, ByVal Top As System.Double, ByVal Width As System.Double, ByVal Height As System.Double) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.AddRectangle(_handle, Left, Top, Width, Height)
    End Function

    ''' <summary>
    ''' OptionID and NewValue are raw integers; which IDs exist and which values are valid is
    ''' decided natively.
    ''' </summary>
    Public Function SetOption2(ByVal OptionID As System.Int32, ByVal NewValue As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.SetOption2(_handle, OptionID, NewValue)
    End Function

    ''' <summary>
    ''' Options comes before the two spacing values, matching the order of the native entry point.
    ''' </summary>
    Public Function SetLayoutSpacing(ByVal Options As System.Int32, ByVal Horizontal As System.Double, ByVal Vertical As System.Double) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.SetLayoutSpacing(_handle, Options, Horizontal, Vertical)
    End Function

    Public Function SetWordGap(ByVal NewWordGap As System.Double) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.SetWordGap(_handle, NewWordGap)
    End Function

    Public Function FlushDocument(ByVal FileHandle As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.FlushDocument(_handle, FileHandle)
    End Function

    ''' <summary>
    ''' With no table this returns 0, which a caller cannot tell apart from a zero code sent back by
    ''' the native side.
    ''' </summary>
    Public Function GetErrorCode2() As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.GetErrorCode2(_handle)
    End Function

    ''' <summary>
    ''' The three strings are forwarded in the order input name, output name, password.
    ''' </summary>
    Public Function EncryptFile(ByVal InputFileName As System.String, ByVal OutputFileName As System.String, ByVal Password As System.String) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.EncryptFile(_handle, InputFileName, OutputFileName, Password)
    End Function

    Public Function GetAnalysisResult(ByVal AnalysisID As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.GetAnalysisResult(_handle, AnalysisID)
    End Function

    Public Function GetAnnotationAt(ByVal Index As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.GetAnnotationAt(_handle, Index)
    End Function

    ''' <summary>
    ''' Takes only the handle, so it acts on whatever native state belongs to _handle and not on one
    ''' document.
    ''' </summary>
    Public Function ClearState() As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.ClearState(_handle)
    End Function

    Public Function GetLayerAt(ByVal Index As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.GetLayerAt(_handle, Index)
    End Function

    Public Function SetContentGroupVisible(ByVal OptionalContentGroupID As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.SetContentGroupVisible(_handle, OptionalContentGroupID)
    End Function

    Public Function SelectDictionary(ByVal DictIndex As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.SelectDictionary(_handle, DictIndex)
    End Function

    ''' <summary>
    ''' StartPage and PageCount are sent as is; a zero count or a negative start reaches the native
    ''' side unchanged.
    ''' </summary>
    Public Function DeletePages(ByVal StartPage As System.Int32, ByVal PageCount As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.DeletePages(_handle, StartPage, PageCount)
    End Function

    ''' <summary>
    ''' ActionType and JavaScript are passed as two separate strings; the script text is not parsed
    ''' or checked here.
    ''' </summary>
    Public Function AddJavaScriptAction2(ByVal ActionType As System.String, ByVal JavaScript As System.String) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.AddJavaScriptAction2(_handle, ActionType, JavaScript)
    End Function

    Public Function ResetActions() As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.ResetActions(_handle)
    End Function

    ''' <summary>
    ''' Pie is an Int32 flag, forwarded without any conversion to Boolean, and DrawOptions follows
    ''' it.
    ''' </summary>
    Public Function DrawPie(ByVal XPos As System.Double, ByVal YPos As System.Double, ByVal Radius As System.Double, ByVal StartAngle As System.Double, ByVal EndAngle As System.Double, ByVal Pie As System.Int32, ByVal DrawOptions As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.DrawPie(_handle, XPos, YPos, Radius, StartAngle, EndAngle, Pie, DrawOptions)
    End Function

    ''' <summary>
    ''' Text and Barcode are passed after the rectangle; the wrapper does not check that the text
    ''' suits the chosen barcode value.
    ''' </summary>
    Public Function DrawBarcode(ByVal Left As System.Double, ByVal Top As System.Double, ByVal Width As System.Double, ByVal Height As System.Double, ByVal Text As System.String, ByVal Barcode As System.Int32, ByVal Options As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.DrawBarcode(_handle, Left, Top, Width, Height, Text, Barcode, Options)
    End Function

    Public Function DrawFrame(ByVal Left As System.Double, ByVal Top As System.Double, ByVal Width As System.Double, ByVal Height As System.Double, ByVal DrawOptions As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.DrawFrame(_handle, Left, Top, Width, Height, DrawOptions)
    End Function

    ''' <summary>
    ''' AddCaptureArea and SetCaptureTransform both take CaptureID right after the handle; this
    ''' class keeps no record of which IDs have been used.
    ''' </summary>
    Public Function AddCaptureArea(ByVal CaptureID As System.Int32, ByVal Left As System.Double, ByVal Top As System.Double, ByVal Width As System.Double, ByVal Height As System.Double) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.AddCaptureArea(_handle, CaptureID, Left, Top, Width, Height)
    End Function

    ''' <summary>
    ''' The six matrix values go in the order M11, M12, M21, M22, MDX, MDY, the same order that
    ''' SetTransform and MeasureHtmlText use.
    ''' </summary>
    Public Function SetCaptureTransform(ByVal CaptureID As System.Int32, ByVal M11 As System.Double, ByVal M12 As System.Double, ByVal M21 As System.Double, ByVal M22 As System.Double, ByVal MDX As System.Double, ByVal MDY As System.Double) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.SetCaptureTransform(_handle, CaptureID, M11, M12, M21, M22, MDX, MDY)
    End Function

    Public Function DrawCircle(ByVal XPos As System.Double, ByVal YPos As System.Double, ByVal Radius As System.Double, ByVal DrawOptions As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.DrawCircle(_handle, XPos, YPos, Radius, DrawOptions)
    End Function

    ''' <summary>
    ''' Encoding, SymbolSize and Options are forwarded untouched after the text.
    ''' </summary>
    Public Function DrawQrCode(ByVal Left As System.Double, ByVal Top As System.Double, ByVal ModuleSize As System.Double, ByVal Text As System.String, ByVal Encoding As System.Int32, ByVal SymbolSize As System.Int32, ByVal Options As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.DrawQrCode(_handle, Left, Top, ModuleSize, Text, Encoding, SymbolSize, Options)
    End Function

    Public Function DrawBox(ByVal XPos As System.Double, ByVal YPos As System.Double, ByVal Width As System.Double, ByVal Height As System.Double, ByVal DrawOptions As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.DrawBox(_handle, XPos, YPos, Width, Height, DrawOptions)
    End Function

    ''' <summary>
    ''' Unlike DrawPie, this takes a width and height instead of a radius, then the same angle, Pie
    ''' and DrawOptions values.
    ''' </summary>
    Public Function DrawChord(ByVal XPos As System.Double, ByVal YPos As System.Double, ByVal Width As System.Double, ByVal Height As System.Double, ByVal StartAngle As System.Double, ByVal EndAngle As System.Double, ByVal Pie As System.Int32, ByVal DrawOptions As System.Int32) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.DrawChord(_handle, XPos, YPos, Width, Height, StartAngle, EndAngle, Pie, DrawOptions)
    End Function

    ''' <summary>
    ''' HTMLText is passed as one string together with a left, top and width; no height is given
    ''' here.
    ''' </summary>
    Public Function AddHtmlText(ByVal Left As System.Double, ByVal Top As System.Double, ByVal Width As System.Double, ByVal HTMLText As System.String) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.AddHtmlText(_handle, Left, Top, Width, HTMLText)
    End Function

    ''' <summary>
    ''' With no table this returns an empty string rather than Nothing; otherwise the native result
    ''' passes through ReadNativeString before it is returned.
    ''' </summary>
    Public Function GetHtmlTextLayout(ByVal Left As System.Double, ByVal Top As System.Double, ByVal Width As System.Double, ByVal Height As System.Double, ByVal HTMLText As System.String) As System.String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ReadNativeString(_functionTable.GetHtmlTextLayout(_handle, Left, Top, Width, Height, HTMLText))
    End Function

    ''' <summary>
    ''' Width, height and text come first, then the six matrix values; the native result is turned
    ''' into a String by ReadNativeString.
    ''' </summary>
    Public Function MeasureHtmlText(ByVal Width As System.Double, ByVal Height As System.Double, ByVal HTMLText As System.String, ByVal M11 As System.Double, ByVal M12 As System.Double, ByVal M21 As System.Double, ByVal M22 As System.Double, ByVal MDX As System.Double, ByVal MDY As System.Double) As System.String
        If _functionTable Is Nothing Then
            Return ""
        End If
        Return ReadNativeString(_functionTable.MeasureHtmlText(_handle, Width, Height, HTMLText, M11, M12, M21, M22, MDX, MDY))
    End Function

    ''' <summary>
    ''' Forwards one rectangle as left, top, width and height; none of these values is checked on
    ''' this side.
    ''' </summary>
    Public Function SetClipRectangle(ByVal Left As System.Double, ByVal Top As System.Double, ByVal Width As System.Double, ByVal Height As System.Double) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.SetClipRectangle(_handle, Left, Top, Width, Height)
    End Function

    ''' <summary>
    ''' Six doubles in the same matrix order as SetCaptureTransform, sent with no normalisation on
    ''' this side.
    ''' </summary>
    Public Function SetTransform(ByVal M11 As System.Double, ByVal M12 As System.Double, ByVal M21 As System.Double, ByVal M22 As System.Double, ByVal MDX As System.Double, ByVal MDY As System.Double) As System.Int32
        If _functionTable Is Nothing Then
            Exit Function
        End If
        Return _functionTable.SetTransform(_handle, M11, M12, M21, M22, MDX, MDY)
    End Function

End Class
