' Wraps a table of native entry points held in _functionTable. Each public method passes its
' arguments to the delegate of the same name, with the instance's _handle placed first, and
' returns that delegate's result unchanged. Every method first checks _functionTable and skips the
' native call when it is Nothing, returning a neutral value instead: 0 for Integer results, 0.0
' for DrawTable, an empty array for the byte readers and an empty string for ReadPageText. A 0
' from any method can therefore come either from the native side or from a missing table. The two
' byte-array readers also call GetBufferSize on the same handle right after the call that produced
' the buffer, then copy that many bytes into managed memory.
Public Partial Class PdfLibrary

    ''' <summary>
    ''' Passes all eight arguments through in declared order after _handle, with no checking or
    ''' conversion, so units and the meaning of Options are whatever the DrawBarcode delegate
    ''' expects.
    ''' </summary>
    Public Function DrawBarcode(ByVal Left As Double, ByVal Top As Double, ByVal BarWidth As Double, ByVal FullBarHeight As Double, ByVal TrackerHeight As Double, ByVal SpaceWidth As Double, ByVal BarcodeData As String, ByVal Options As Integer) As Integer

        ' Every method below has this same guard. With no function table there is nothing to call,
        ' so 0 is returned, and callers cannot tell that apart from a native result of 0.
        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawBarcode.Invoke(_handle, Left, Top, BarWidth, FullBarHeight, TrackerHeight, SpaceWidth, BarcodeData, Options)

    End Function

    Public Function DrawLine(ByVal StartX As Double, ByVal StartY As Double, ByVal EndX As Double, ByVal EndY As Double) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawLine.Invoke(_handle, StartX, StartY, EndX, EndY)

    End Function

    ''' <summary>
    ''' Delimiter and Text are forwarded as two separate strings, and no splitting happens in
    ''' managed code.
    ''' </summary>
    Public Function DrawDelimitedText(ByVal XPos As Double, ByVal YPos As Double, ByVal Delimiter As String, ByVal Text As String) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawDelimitedText.Invoke(_handle, XPos, YPos, Delimiter, Text)

    End Function

    Public Function DrawText(ByVal Left As Double, ByVal Top As Double, ByVal Text As String, ByVal Options As Integer) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawText.Invoke(_handle, Left, Top, Text, Options)

    End Function

    ''' <summary>
    ''' Arguments are positional, so their order must match the delegate. FixedColumns, FixedRows
    ''' and ErrorLevel are all Integer, which means swapping any of them would still compile and
    ''' silently send wrong values.
    ''' </summary>
    Public Function DrawQrCode(ByVal Left As Double, ByVal Top As Double, ByVal Text As String, ByVal Options As Integer, ByVal FixedColumns As Integer, ByVal FixedRows As Integer, ByVal ErrorLevel As Integer, ByVal ModuleSize As Double, ByVal HeightWidthRatio As Double) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawQrCode.Invoke(_handle, Left, Top, Text, Options, FixedColumns, FixedRows, ErrorLevel, ModuleSize, HeightWidthRatio)

    End Function

    Public Function StrokePath(ByVal PathOptions As Integer) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.StrokePath.Invoke(_handle, PathOptions)

    End Function

    Public Function DrawPath(ByVal PathOptions As Integer) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawPath.Invoke(_handle, PathOptions)

    End Function

    Public Function SetReference(ByVal PSRef As Integer) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.SetReference.Invoke(_handle, PSRef)

    End Function

    ''' <summary>
    ''' Position is given as Left and Bottom here, as in PlaceImage and DrawRectangle, while
    ''' DrawBarcode, DrawTextBox and DrawRoundedRectangle take Left and Top. Callers must pass the
    ''' edge each method names.
    ''' </summary>
    Public Function DrawImage(ByVal Left As Double, ByVal Bottom As Double, ByVal Width As Double, ByVal Height As Double, ByVal Angle As Double, ByVal DrawOptions As Integer) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawImage.Invoke(_handle, Left, Bottom, Width, Height, Angle, DrawOptions)

    End Function

    ''' <summary>
    ''' Matches DrawImage except that it takes a leading CaptureID and has no DrawOptions. The ID is
    ''' forwarded without being checked.
    ''' </summary>
    Public Function PlaceImage(ByVal CaptureID As Integer, ByVal Left As Double, ByVal Bottom As Double, ByVal Width As Double, ByVal Height As Double, ByVal Angle As Double) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.PlaceImage.Invoke(_handle, CaptureID, Left, Bottom, Width, Height, Angle)

    End Function

    Public Function DrawRectangle(ByVal Left As Double, ByVal Bottom As Double, ByVal Width As Double, ByVal Height As Double, ByVal Angle As Double) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawRectangle.Invoke(_handle, Left, Bottom, Width, Height, Angle)

    End Function

    Public Function DrawRotatedDelimitedText(ByVal XPos As Double, ByVal YPos As Double, ByVal Angle As Double, ByVal Delimiter As String, ByVal Text As String) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawRotatedDelimitedText.Invoke(_handle, XPos, YPos, Angle, Delimiter, Text)

    End Function

    Public Function DrawRotatedText(ByVal XPos As Double, ByVal YPos As Double, ByVal Angle As Double, ByVal Text As String) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawRotatedText.Invoke(_handle, XPos, YPos, Angle, Text)

    End Function

    Public Function DrawTextBox(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal Angle As Double, ByVal Text As String, ByVal Options As Integer) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawTextBox.Invoke(_handle, Left, Top, Width, Height, Angle, Text, Options)

    End Function

    Public Function DrawRoundedRectangle(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal Radius As Double, ByVal DrawOptions As Integer) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawRoundedRectangle.Invoke(_handle, Left, Top, Width, Height, Radius, DrawOptions)

    End Function

    ''' <summary>
    ''' Forwards the Left and Top pair and the single Scale factor as given. Any range limits on
    ''' Scale are left to the delegate.
    ''' </summary>
    Public Function ApplyScale(ByVal Left As Double, ByVal Top As Double, ByVal Scale As Double) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.ApplyScale.Invoke(_handle, Left, Top, Scale)

    End Function

    Public Function DrawSpacedText(ByVal XPos As Double, ByVal YPos As Double, ByVal Spacing As Double, ByVal Text As String) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawSpacedText.Invoke(_handle, XPos, YPos, Spacing, Text)

    End Function

    ''' <summary>
    ''' This is the only drawing wrapper with a Double result, so its fallback is 0.0 rather than 0.
    ''' The delegate's Double is returned as is, and FirstRow and LastRow are not compared or
    ''' clamped here.
    ''' </summary>
    Public Function DrawTable(ByVal TableID As Integer, ByVal Left As Double, ByVal Top As Double, ByVal Height As Double, ByVal FirstRow As Integer, ByVal LastRow As Integer) As Double

        If (Me._functionTable Is Nothing) Then
            Return 0.0
        End If

        Return Me._functionTable.DrawTable.Invoke(_handle, TableID, Left, Top, Height, FirstRow, LastRow)

    End Function

    Public Function DrawPlainText(ByVal XPos As Double, ByVal YPos As Double, ByVal Text As String) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawPlainText.Invoke(_handle, XPos, YPos, Text)

    End Function

    Public Function DrawCircularText(ByVal XPos As Double, ByVal YPos As Double, ByVal Radius As Double, ByVal Angle As Double, ByVal Text As String, ByVal DrawOptions As Integer) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawCircularText.Invoke(_handle, XPos, YPos, Radius, Angle, Text, DrawOptions)

    End Function

    Public Function DrawTextInRegion(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal Text As String, ByVal Options As Integer) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawTextInRegion.Invoke(_handle, Left, Top, Width, Height, Text, Options)

    End Function

    ''' <summary>
    ''' Takes no XPos or YPos. The six matrix values M11 through MDY are forwarded in that order
    ''' after Options, exactly as the caller supplies them.
    ''' </summary>
    Public Function DrawTransformedText(ByVal Width As Double, ByVal Height As Double, ByVal Text As String, ByVal Options As Integer, ByVal M11 As Double, ByVal M12 As Double, ByVal M21 As Double, ByVal M22 As Double, ByVal MDX As Double, ByVal MDY As Double) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawTransformedText.Invoke(_handle, Width, Height, Text, Options, M11, M12, M21, M22, MDX, MDY)

    End Function

    ''' <summary>
    ''' Width is forwarded unchanged alongside the position and text. No wrapping is computed in
    ''' managed code.
    ''' </summary>
    Public Function DrawWrappedText(ByVal XPos As Double, ByVal YPos As Double, ByVal Width As Double, ByVal Text As String) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.DrawWrappedText.Invoke(_handle, XPos, YPos, Width, Text)

    End Function

    ''' <summary>
    ''' Needs only the handle, like CommitPage, CloseDocument, ClearSignature, InitSignature,
    ''' CountSignatures and GetSignatureStatus.
    ''' </summary>
    Public Function ResetDrawing() As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.ResetDrawing.Invoke(_handle)

    End Function

    Public Function AttachFile(ByVal Title As String, ByVal FileName As String, ByVal MIMEType As String) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.AttachFile.Invoke(_handle, Title, FileName, MIMEType)

    End Function

    ''' <summary>
    ''' This wrapper enforces no call order between CommitPage, CloseDocument and the drawing calls.
    ''' Any sequence the native side requires has to be kept by callers.
    ''' </summary>
    Public Function CommitPage() As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.CommitPage.Invoke(_handle)

    End Function

    Public Function CloseDocument() As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.CloseDocument.Invoke(_handle)

    End Function

    ''' <summary>
    ''' The eight flags travel as Integer, not Boolean, and are not normalised. Any value a caller
    ''' passes reaches the delegate unchanged.
    ''' </summary>
    Public Function SetPermissions(ByVal CanPrint As Integer, ByVal CanCopy As Integer, ByVal CanChange As Integer, ByVal CanAddNotes As Integer, ByVal CanFillFields As Integer, ByVal CanCopyAccess As Integer, ByVal CanAssemble As Integer, ByVal CanPrintFull As Integer) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.SetPermissions.Invoke(_handle, CanPrint, CanCopy, CanChange, CanAddNotes, CanFillFields, CanCopyAccess, CanAssemble, CanPrintFull)

    End Function

    ''' <summary>
    ''' Owner and User strings, Strength and the combined Permissions value are forwarded without
    ''' validation. An empty Owner or User string is passed on as is.
    ''' </summary>
    Public Function SetSecurity(ByVal Owner As String, ByVal User As String, ByVal Strength As Integer, ByVal Permissions As Integer) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.SetSecurity.Invoke(_handle, Owner, User, Strength, Permissions)

    End Function

    ''' <summary>
    ''' Takes the same trailing Owner, User, Strength and Permissions arguments as SetSecurity.
    ''' Input and output file names are prepended and passed as plain strings, without any
    ''' file-system check here.
    ''' </summary>
    Public Function EncryptFile(ByVal InputFileName As String, ByVal OutputFileName As String, ByVal Owner As String, ByVal User As String, ByVal Strength As Integer, ByVal Permissions As Integer) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.EncryptFile.Invoke(_handle, InputFileName, OutputFileName, Owner, User, Strength, Permissions)

    End Function

    Public Function SetFingerprint(ByVal Fingerprint As String) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.SetFingerprint.Invoke(_handle, Fingerprint)

    End Function

    Public Function ClearSignature() As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.ClearSignature.Invoke(_handle)

    End Function

    Public Function InitSignature() As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.InitSignature.Invoke(_handle)

    End Function

    Public Function CountSignatures() As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.CountSignatures.Invoke(_handle)

    End Function

    Public Function GetSignatureStatus() As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.GetSignatureStatus.Invoke(_handle)

    End Function

    ''' <summary>
    ''' SignProcessID and OutputFile are forwarded unchanged. ReadSignedData takes the same kind of
    ''' ID but returns bytes instead of writing to a named file.
    ''' </summary>
    Public Function SignFile(ByVal SignProcessID As Integer, ByVal OutputFile As String) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.SignFile.Invoke(_handle, SignProcessID, OutputFile)

    End Function

    Public Function ReadSignedData(ByVal SignProcessID As Integer) As Byte()

        If (Me._functionTable Is Nothing) Then
            ' New Byte(-1) {} is a zero-length array, so callers receive an empty result rather
            ' than Nothing when there is no function table.
            Return New Byte(-1) {}
        End If

        ' The native call returns only a pointer, so the length has to be fetched separately.
        Dim buffer As IntPtr = Me._functionTable.ReadSignedData.Invoke(_handle, SignProcessID)
        ' GetBufferSize takes no buffer argument, and only the shared handle links it to the
        ' pointer above. It must therefore run right after the call that produced that pointer.
        Dim size As Integer = Me._functionTable.GetBufferSize.Invoke(_handle)
        ' VB array bounds give the upper index, so size - 1 yields exactly size elements. For
        ' example, size 5 gives indices 0 to 4, and size 0 gives New Byte(-1), an empty array.
        Dim data As Byte() = New Byte(size - 1) {}
        ' Copies size bytes from offset 0 of the native buffer into the managed array. The
        ' returned array is a separate copy of those bytes.
        System.Runtime.InteropServices.Marshal.Copy(buffer, data, 0, size)
        Return data

    End Function

    ''' <summary>
    ''' Same pointer-then-size sequence as ReadSignedData. It differs only in taking a file name,
    ''' password and page number instead of a process ID.
    ''' </summary>
    Public Function ReadPageImage(ByVal InputFileName As String, ByVal Password As String, ByVal Page As Integer) As Byte()

        If (Me._functionTable Is Nothing) Then
            Return New Byte(-1) {}
        End If

        Dim buffer As IntPtr = Me._functionTable.ReadPageImage.Invoke(_handle, InputFileName, Password, Page)
        ' Must follow the ReadPageImage call for the same reason as in ReadSignedData.
        Dim size As Integer = Me._functionTable.GetBufferSize.Invoke(_handle)
        ' Sized as in ReadSignedData: size 3 allocates New Byte(2), which holds three elements.
        Dim data As Byte() = New Byte(size - 1) {}
        System.Runtime.InteropServices.Marshal.Copy(buffer, data, 0, size)
        Return data

    End Function

    Public Function ReadPageText(ByVal InputFileName As String, ByVal Password As String, ByVal Page As Integer, ByVal Options As Integer) As String

        If (Me._functionTable Is Nothing) Then
            Return ""
        End If

        ' The returned pointer goes straight to ReadNativeString. This method itself adds only the
        ' empty-string fallback used when there is no function table.
        Return ReadNativeString(Me._functionTable.ReadPageText.Invoke(_handle, InputFileName, Password, Page, Options))

    End Function

    ''' <summary>
    ''' Unlike ExtractPageRange, this takes a single Page and an Options value and no output file
    ''' name. The delegate's Integer result is returned as is.
    ''' </summary>
    Public Function ExtractPage(ByVal InputFileName As String, ByVal Password As String, ByVal Page As Integer, ByVal Options As Integer) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.ExtractPage.Invoke(_handle, InputFileName, Password, Page, Options)

    End Function

    ''' <summary>
    ''' RangeList is forwarded as one string and is not parsed or validated here, so its format is
    ''' whatever the ExtractPageRange delegate accepts.
    ''' </summary>
    Public Function ExtractPageRange(ByVal InputFileName As String, ByVal Password As String, ByVal OutputFileName As String, ByVal RangeList As String) As Integer

        If (Me._functionTable Is Nothing) Then
            Return 0
        End If

        Return Me._functionTable.ExtractPageRange.Invoke(_handle, InputFileName, Password, OutputFileName, RangeList)

    End Function

End Class
