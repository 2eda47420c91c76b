' Forwards each public call to a matching delegate in a native function table, passing the stored
' `_handle` first and returning the delegate's integer result unchanged. Every method first checks
' whether the table exists and returns 0 when it is Nothing, so no native code runs in that case.
' `ProcessByteArray` and `SetKeyBytes` take managed byte arrays. They pin the array, copy it into
' a buffer allocated by the native side, make the call with that buffer, and then release both
' before returning.
Imports System.Runtime.InteropServices

Partial Public Class PDFService

    ''' <summary>
    ''' Source of every native entry point used here; when it is Nothing, every method in this file
    ''' returns 0 without making any call.
    ''' </summary>
    Private _functionTable As NativeFunctionTable
    ''' <summary>
    ''' Passed unchanged as the first argument of every native call, including the buffer allocate,
    ''' copy and free calls.
    ''' </summary>
    Private _handle As Integer

    ''' <summary>
    ''' The 0 returned by the guard matches any 0 the native function itself may return, so a caller
    ''' cannot tell a missing table from a native result of 0.
    ''' </summary>
    Public Function SetDashPattern(ByVal DashOn As Double, ByVal DashOff As Double) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetDashPattern.Invoke(_handle, DashOn, DashOff)
    End Function

    Public Function SetUnderlineDistance(ByVal UnderlineDistance As Double) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetUnderlineDistance.Invoke(_handle, UnderlineDistance)
    End Function

    Public Function SetUnderlineWidth(ByVal UnderlineWidth As Double) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetUnderlineWidth.Invoke(_handle, UnderlineWidth)
    End Function

    Public Function SetWordSpacing(ByVal WordSpacing As Double) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetWordSpacing.Invoke(_handle, WordSpacing)
    End Function

    Public Function AddPCXTransparency(ByVal Transparency As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.AddPCXTransparency.Invoke(_handle, Transparency)
    End Function

    ''' <summary>
    ''' The brackets escape `Option`, which is a Visual Basic keyword, so it can serve as a
    ''' parameter name.
    ''' </summary>
    Public Function SetOptionValue(ByVal [Option] As Integer, ByVal NewValue As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetOptionValue.Invoke(_handle, [Option], NewValue)
    End Function

    ''' <summary>
    ''' The field name string goes straight to the native call; its marshalling follows the
    ''' delegate's own declaration.
    ''' </summary>
    Public Function SetXfaFieldAccess(ByVal XFAFieldName As String, ByVal NewAccess As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetXfaFieldAccess.Invoke(_handle, XFAFieldName, NewAccess)
    End Function

    Public Function SetXFAFieldFillColor(ByVal XFAFieldName As String, ByVal Red As Double, ByVal Green As Double, ByVal Blue As Double) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetXFAFieldFillColor.Invoke(_handle, XFAFieldName, Red, Green, Blue)
    End Function

    Public Function SetXfaFieldPresence(ByVal XFAFieldName As String, ByVal NewPresence As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetXfaFieldPresence.Invoke(_handle, XFAFieldName, NewPresence)
    End Function

    Public Function SetXfaFieldBorderWidth(ByVal XFAFieldName As String, ByVal BorderWidth As Double) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetXfaFieldBorderWidth.Invoke(_handle, XFAFieldName, BorderWidth)
    End Function

    Public Function SetXfaFieldValue(ByVal XFAFieldName As String, ByVal NewValue As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetXfaFieldValue.Invoke(_handle, XFAFieldName, NewValue)
    End Function

    ''' <summary>
    ''' Stages the managed array in native memory so the native function receives a buffer pointer
    ''' rather than a managed array; the same sequence of steps appears in `SetKeyBytes`.
    ''' </summary>
    Public Function ProcessByteArray(ByVal Source() As Byte, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        ' Pinning stops the garbage collector from moving the array, so the address passed to the
        ' copy stays valid during that call.
        Dim SourceGCHANDLE As GCHandle = GCHandle.Alloc(Source, GCHandleType.Pinned)
        ' The buffer is sized by the array's length, for example 1024 bytes for a 1024-element
        ' array; a Nothing array throws here when its `Length` is read, before any native call.
        Dim SourceIntPtr As IntPtr = _functionTable.AllocateBuffer.Invoke(_handle, Source.Length)
        ' Copies exactly `Source.Length` bytes from the pinned managed array into the native
        ' buffer, which must come before the processing call reads it.
        _functionTable.CopyToBuffer.Invoke(_handle, SourceIntPtr, SourceGCHANDLE.AddrOfPinnedObject(), Source.Length)
        ' The result is saved in a local so it can be returned after the buffer and handle are
        ' released.
        Dim Return_ProcessByteArray As Integer = _functionTable.ProcessByteArray.Invoke(_handle, SourceIntPtr, Options)
        ' The buffer is freed only after the processing call returns, because that call reads from
        ' it.
        _functionTable.FreeBuffer.Invoke(_handle, SourceIntPtr)
        ' Unpinning after the copy lets the garbage collector move or collect the array again.
        SourceGCHANDLE.Free()
        Return Return_ProcessByteArray
    End Function

    Public Function SetPrinterSetting(ByVal CustomPrinterName As String, ByVal Setting As Integer, ByVal NewValue As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetPrinterSetting.Invoke(_handle, CustomPrinterName, Setting, NewValue)
    End Function

    Public Function SignDocument(ByVal InputFileName As String, ByVal OpenPassword As String, ByVal SignatureFieldName As String, ByVal OutputFileName As String, ByVal PFXFileName As String, ByVal PFXPassword As String, ByVal Reason As String, ByVal Location As String, ByVal ContactInfo As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SignDocument.Invoke(_handle, InputFileName, OpenPassword, SignatureFieldName, OutputFileName, PFXFileName, PFXPassword, Reason, Location, ContactInfo)
    End Function

    Public Function AddText(ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.AddText.Invoke(_handle, Options)
    End Function

    Public Function AddMoveTo(ByVal StartX As Double, ByVal StartY As Double) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.AddMoveTo.Invoke(_handle, StartX, StartY)
    End Function

    Public Function StoreKeyFile(ByVal Key As String, ByVal FileName As String, ByVal Location As Integer, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.StoreKeyFile.Invoke(_handle, Key, FileName, Location, Options)
    End Function

    ''' <summary>
    ''' Uses the same pin, allocate, copy, call and free steps as `ProcessByteArray`, with the
    ''' staged buffer passed as the third argument after `Key`.
    ''' </summary>
    Public Function SetKeyBytes(ByVal Key As String, ByVal NewValue() As Byte, ByVal Location As Integer, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Dim NewValueGCHANDLE As GCHandle = GCHandle.Alloc(NewValue, GCHandleType.Pinned)
        Dim NewValueIntPtr As IntPtr = _functionTable.AllocateBuffer.Invoke(_handle, NewValue.Length)
        _functionTable.CopyToBuffer.Invoke(_handle, NewValueIntPtr, NewValueGCHANDLE.AddrOfPinnedObject(), NewValue.Length)
        ' `Key`, `Location` and `Options` go straight to the native call; only the byte array is
        ' staged.
        Dim Return_SetKeyBytes As Integer = _functionTable.SetKeyBytes.Invoke(_handle, Key, NewValueIntPtr, Location, Options)
        _functionTable.FreeBuffer.Invoke(_handle, NewValueIntPtr)
        ' Released last, after the native buffer is freed, so each resource taken in this method
        ' is given back before it returns.
        NewValueGCHANDLE.Free()
        Return Return_SetKeyBytes
    End Function

    ''' <summary>
    ''' Takes no arguments apart from the handle; the integer result comes directly from the native
    ''' side.
    ''' </summary>
    Public Function GetTextSelectionX1() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetTextSelectionX1.Invoke(_handle)
    End Function

    Public Function FlushBuffers() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.FlushBuffers.Invoke(_handle)
    End Function

    ''' <summary>
    ''' Both file names and the password are passed through as given, with no checking on the
    ''' managed side.
    ''' </summary>
    Public Function ConvertFileWithPassword(ByVal InputFileName As String, ByVal Password As String, ByVal OutputFileName As String, ByVal TransformType As Integer, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.ConvertFileWithPassword.Invoke(_handle, InputFileName, Password, OutputFileName, TransformType, Options)
    End Function

    Public Function SetLicenseKey(ByVal LicenseKey As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetLicenseKey.Invoke(_handle, LicenseKey)
    End Function

    Public Function ResetState() As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.ResetState.Invoke(_handle)
    End Function

    ''' <summary>
    ''' Returns an Integer rather than a string; what the value means is decided by the native
    ''' function.
    ''' </summary>
    Public Function GetFontName(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetFontName.Invoke(_handle, Index)
    End Function

    ''' <summary>
    ''' `Index` is passed as given, with no range check on the managed side.
    ''' </summary>
    Public Function GetPageInfo(ByVal Index As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.GetPageInfo.Invoke(_handle, Index)
    End Function

    Public Function SetKerning(ByVal Kern As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetKerning.Invoke(_handle, Kern)
    End Function

    ''' <summary>
    ''' Like the others, returns the native result unchanged, or 0 when no function table is
    ''' present.
    ''' </summary>
    Public Function SetSafetyLevel(ByVal SafetyLevel As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetSafetyLevel.Invoke(_handle, SafetyLevel)
    End Function

End Class
