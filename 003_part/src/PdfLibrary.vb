' Wraps a native PDF library loaded from a DLL and exposes its entry points as methods on one
' instance. The constructor builds a NativeFunctionTable. When the DLL loaded, it creates a native
' library instance whose integer handle becomes the first argument of every later native call.
' Nearly every public method returns 0 when no function table is held, and otherwise invokes the
' matching delegate and returns its integer result. ReleaseLibrary drops the table, after which
' every wrapper falls back to 0, while AddImageFromString and ReadUnicodeString move byte data
' across the native boundary.
Partial Public Class PdfLibrary
    ''' <summary>
    ''' Holds the delegates for the native functions. Nothing means either the DLL did not load or
    ''' ReleaseLibrary has run, and the wrappers check it before any native call.
    ''' </summary>
    Private _functionTable As NativeFunctionTable
    ''' <summary>
    ''' Instance handle returned by CreateLibrary. It stays 0 when the DLL did not load, and
    ''' ReleaseLibrary does not reset it.
    ''' </summary>
    Private _handle As Integer

    ''' <summary>
    ''' Converts a native UTF-16 string to a .NET string. The character count does not come from the
    ''' pointer itself but from the library's StringLength call for this handle, so the count
    ''' reflects the library's state at the time of the call.
    ''' </summary>
    Private Function ReadUnicodeString(ByVal stringPointer As System.IntPtr) As String
        Dim length As Integer
        length = _functionTable _
            .StringLength.Invoke(_handle)
        ' Each UTF-16 code unit takes two bytes and VB array bounds are inclusive, so a length of
        ' 5 gives bytes(9), which is ten bytes. A length of 0 gives bytes(-1), an empty array, and
        ' the method returns an empty string.
        Dim bytes(length * 2 - 1) As Byte
        System.Runtime.InteropServices.Marshal.Copy( _
            stringPointer _
                 , bytes, 0, length * 2)
        ' Encoding.Unicode decodes little-endian UTF-16, so the copied bytes are read in that byte
        ' order.
        Return System.Text.Encoding.Unicode.GetString(bytes)
    End Function

    ''' <summary>
    ''' Loads the DLL named by dllFileName through NativeFunctionTable and, on success, creates and
    ''' registers one native library instance for this object.
    ''' </summary>
    Public Sub New(ByVal dllFileName As String)
        _functionTable = New NativeFunctionTable(dllFileName)

        ' A zero LibraryHandle means the DLL was not loaded. In that case no native call is made
        ' and the table is discarded instead.
        If Not _functionTable _
            .LibraryHandle _
                  = System.IntPtr.Zero Then

            ' The handle from CreateLibrary identifies this instance in every later native call
            ' made by the wrappers.
            _handle = _functionTable _
                .CreateLibrary.Invoke()

            ' Registration must come after CreateLibrary because the new handle is its argument.
            _functionTable _
                .RegisterForShutdown(_handle)
        Else
            ' Discarding the table leaves the object unloaded: LibraryLoaded returns False and
            ' every wrapper returns 0.
            _functionTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' True while a function table is held, that is, after a successful load and before
    ''' ReleaseLibrary.
    ''' </summary>
    Public Function LibraryLoaded() As Boolean

        Return Not (_functionTable Is Nothing)
    End Function
    Public Sub ReleaseLibrary()
        If _functionTable Is Nothing Then Return

        ' Runs at most once per load, because the guard above returns early once the table is
        ' gone.
        _functionTable _
            .Release()

        ' Clearing the field is what makes later calls, including a repeated ReleaseLibrary, treat
        ' the library as unloaded.
        _functionTable = Nothing
    End Sub
    ''' <summary>
    ''' Forwards the arc values with the instance handle and returns the native result. Because of
    ''' the fallback, a 0 here can come either from the library or from no library being loaded, and
    ''' the same holds for the wrappers below.
    ''' </summary>
    Public Function AddArcToPath(ByVal CenterX As Double, ByVal CenterY As Double, ByVal TotalAngle As Double) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddArcToPath.Invoke(_handle, _
                CenterX, CenterY, TotalAngle)
    End Function
    Public Function AddBoxToPath(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddBoxToPath.Invoke(_handle, _
                Left, Top, Width, Height)
    End Function
    Public Function AddCJKFont(ByVal CJKFontID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddCJKFont.Invoke(_handle, _
                CJKFontID)
    End Function
    Public Function AddCurveToPath(ByVal CtAX As Double, ByVal CtAY As Double, ByVal CtBX As Double, ByVal CtBY As Double, ByVal EndX As Double, ByVal EndY As Double) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddCurveToPath.Invoke(_handle, _
                CtAX, CtAY, CtBX, CtBY, EndX, EndY)
    End Function
    Public Function AddEmbeddedFile(ByVal FileName As String, ByVal MIMEType As String) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddEmbeddedFile.Invoke(_handle, _
                FileName, MIMEType)
    End Function
    Public Function AddFileAttachment(ByVal Title As String, ByVal EmbeddedFileID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddFileAttachment.Invoke(_handle, _
                Title, EmbeddedFileID)
    End Function
    Public Function AddFormFieldChoiceSub(ByVal Index As Integer, ByVal SubName As String, ByVal DisplayName As String) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddFormFieldChoiceSub.Invoke(_handle, _
                Index, SubName, DisplayName)
    End Function
    Public Function AddFormFieldSub(ByVal Index As Integer, ByVal SubName As String) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddFormFieldSub.Invoke(_handle, _
                Index, SubName)
    End Function
    Public Function AddFormFont(ByVal FontID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddFormFont.Invoke(_handle, _
                FontID)
    End Function
    Public Function AddGlobalJavaScript(ByVal PackageName As String, ByVal JavaScript As String) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddGlobalJavaScript.Invoke(_handle, _
                PackageName, JavaScript)
    End Function
    Public Function AddImageFromFile(ByVal FileName As String, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddImageFromFile.Invoke(_handle, _
                 FileName, Options)
    End Function
    Public Function AddImageFromFileOffset(ByVal FileName As String, ByVal Offset As Integer, ByVal DataLength As Integer, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddImageFromFileOffset.Invoke(_handle, _
                FileName, Offset, DataLength, Options)
    End Function
    ''' <summary>
    ''' Passes image bytes through a native buffer rather than a direct argument. It creates a
    ''' buffer sized to the array, copies the bytes in, hands the buffer to the native
    ''' AddImageFromString, then releases the buffer and unpins the array.
    ''' </summary>
    Public Function AddImageFromString(ByVal Source As Byte(), ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Dim h As System.Runtime.InteropServices.GCHandle
        Dim ip As IntPtr
        Dim i As Integer

        ' Pinning stops the garbage collector from moving Source while AddToBuffer reads from its
        ' address. AddrOfPinnedObject is only valid on a pinned handle, so the pin must come
        ' first.
        h = _
            System.Runtime.InteropServices.GCHandle.Alloc(Source, _
                System.Runtime.InteropServices.GCHandleType.Pinned)

        ' The buffer size is Source.Length bytes. For example, a 2048-byte image gets a 2048-byte
        ' buffer, which matches the count copied next.
        ip = _functionTable _
            .CreateBuffer.Invoke(_handle, Source.Length)

        ' Copies Source.Length bytes from the pinned managed array into the native buffer ip.
        _functionTable _
            .AddToBuffer.Invoke(_handle, _
                ip, h.AddrOfPinnedObject, Source.Length)

        ' The result is kept in i rather than returned at once so that the buffer and the pin can
        ' be released first.
        i = _
            _functionTable _
                .AddImageFromString.Invoke(_handle, _
                    ip, Options)

        ' The buffer is released only after the image call that reads it. Releasing it earlier
        ' would hand the library a freed buffer.
        _functionTable _
            .ReleaseBuffer.Invoke(_handle, _
                ip)

        ' Frees the GCHandle so the array can move and be collected again. Each Alloc needs
        ' exactly one Free.
        h.Free()

        Return i
    End Function
    Public Function AddLGIDictToPage(ByVal DictContent As String) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddLGIDictToPage.Invoke(_handle, _
                DictContent)
    End Function
    Public Function AddLineToPath(ByVal EndX As Double, ByVal EndY As Double) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddLineToPath.Invoke(_handle, _
                EndX, EndY)
    End Function
    Public Function AddLinkToDestination(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal DestID As Integer, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddLinkToDestination.Invoke(_handle, _
                Left, Top, _
                Width, Height, DestID, Options)
    End Function
    Public Function AddLinkToEmbeddedFile(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal EmbeddedFileID As Integer, ByVal Title As String, ByVal Contents As String, ByVal IconType As Integer, ByVal Transpareny As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddLinkToEmbeddedFile.Invoke(_handle, _
                Left, Top, _
                Width, Height, EmbeddedFileID, Title, Contents, IconType, Transpareny)
    End Function
    ''' <summary>
    ''' The nine values after the handle are forwarded in the order the native delegate declares
    ''' them. Left, Top, Width and Height share a type, so swapping them here would still compile
    ''' but would place the link wrongly.
    ''' </summary>
    Public Function AddLinkToFile(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal FileName As String, ByVal Page As Integer, ByVal Position As Double, ByVal NewWindow As Integer, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddLinkToFile.Invoke(_handle, _
                Left, Top, _
                Width, Height, FileName, Page, Position, NewWindow, Options)
    End Function
    Public Function AddLinkToJavaScript(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal JavaScript As String, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddLinkToJavaScript.Invoke(_handle, _
                Left, Top, _
                Width, Height, JavaScript, Options)
    End Function
    Public Function AddLinkToLocalFile(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal FileName As String, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddLinkToLocalFile.Invoke(_handle, _
                Left, Top, Width, Height, FileName, _
                Options)
    End Function
    Public Function AddLinkToPage(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal Page As Integer, ByVal Position As Double, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddLinkToPage.Invoke(_handle, _
                Left, Top, Width, Height, Page, Position, Options)
    End Function
    Public Function AddLinkToWeb(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal Link As String, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddLinkToWeb.Invoke(_handle, Left, Top, Width, Height, Link, Options)
    End Function
    ''' <summary>
    ''' The thirteen values are forwarded by position. Since most are Double, a mismatch with the
    ''' delegate's order would compile and silently pass wrong values.
    ''' </summary>
    Public Function AddNoteAnnotation(ByVal Left As Double, ByVal Top As Double, ByVal AnnotType As Integer, ByVal PopupLeft As Double, ByVal PopupTop As Double, ByVal PopupWidth As Double, ByVal PopupHeight As Double, ByVal Title As String, ByVal Contents As String, ByVal Red As Double, ByVal Green As Double, ByVal Blue As Double, ByVal Open As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddNoteAnnotation.Invoke(_handle, Left, Top, _
                AnnotType, _
                PopupLeft, PopupTop, PopupWidth, _
                PopupHeight, Title, _
                Contents, Red, Green, _
                Blue, Open)
    End Function
    Public Function AddOpenTypeFontFromFile(ByVal FileName As String, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddOpenTypeFontFromFile.Invoke(_handle, _
                FileName, Options)
    End Function
    Public Function AddPageLabels(ByVal Start As Integer, ByVal Style As Integer, ByVal Offset As Integer, ByVal Prefix As String) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddPageLabels.Invoke(_handle, _
                Start, Style, Offset, Prefix)
    End Function
    Public Function AddRelativeLinkToLocalFile(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal FileName As String, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddRelativeLinkToLocalFile.Invoke(_handle, _
                Left, Top, Width, Height, FileName, Options)

    End Function
    Public Function AddSWFAnnotationFromFile(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal FileName As String, ByVal Title As String, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddSWFAnnotationFromFile.Invoke(_handle, _
                Left, Top, Width, Height, FileName, Title, Options)
    End Function
    ''' <summary>
    ''' C, M, Y and K are forwarded as given, with no range checking on the managed side.
    ''' </summary>
    Public Function AddSeparationColor(ByVal ColorName As String, ByVal C As Double, ByVal M As Double, ByVal Y As Double, ByVal K As Double, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddSeparationColor.Invoke(_handle, _
                ColorName, C, M, Y, K, Options)
    End Function
    Public Function AddStampAnnotation(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal StampType As Integer, ByVal Title As String, ByVal Contents As String, ByVal Red As Double, ByVal Green As Double, ByVal Blue As Double, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddStampAnnotation.Invoke(_handle, _
                Left, Top, Width, Height, _
                StampType, Title, Contents, Red, Green, Blue, Options)
    End Function
    Public Function AddStandardFont(ByVal StandardFontID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddStandardFont.Invoke(_handle, _
                StandardFontID)
    End Function
    ''' <summary>
    ''' The strings are passed as .NET strings, and how they reach the native side depends on the
    ''' delegate declarations in NativeFunctionTable.
    ''' </summary>
    Public Function AddSubsettedFont(ByVal FontName As String, ByVal CharsetIndex As Integer, ByVal SubsetChars As String) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddSubsettedFont.Invoke(_handle, _
                FontName, CharsetIndex, SubsetChars)
    End Function
    Public Function AddTextMarkupAnnotation(ByVal MarkupType As Integer, ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddTextMarkupAnnotation.Invoke(_handle, _
                MarkupType, Left, Top, Width, Height)
    End Function
    Public Function AddToFileList(ByVal ListName As String, ByVal FileName As String) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddToFileList.Invoke(_handle, _
                ListName, FileName)
    End Function
    Public Function AddTrueTypeFont(ByVal FontName As String, ByVal Embed As Integer) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddTrueTypeFont.Invoke(_handle, _
                FontName, Embed)
    End Function
    ''' <summary>
    ''' Like the other font wrappers, returns the native result for the file, or 0 when no library
    ''' is loaded.
    ''' </summary>
    Public Function AddTrueTypeFontFromFile(ByVal FileName As String) As Integer
        If _functionTable Is Nothing Then Return 0

        Return _functionTable _
            .AddTrueTypeFontFromFile.Invoke(_handle, _
                FileName)
    End Function
End Class
