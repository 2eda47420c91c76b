' Exposes a set of PdfLibrary setters that each pass their arguments, led by the instance's
' _handle, to a matching entry in _functionTable and return that entry's Integer result unchanged.
' Each method first checks _functionTable and returns 0 without doing anything else when it is
' Nothing, so callers also see 0 from an instance that has no function table. Overloads are chosen
' by VB from parameter count or type and go to differently named table entries; for example, the
' eight-argument SetTintTransform calls SetTintTransformCmyk. SetInitialXFAFormFieldValue is the
' only method that does more than pass values along: it copies a managed byte array into a buffer
' made through the table, passes that buffer, and then releases it.
Partial Public Class PdfLibrary

    Public Function SetTintTransform(ByVal FromRed As Double, ByVal FromGreen As Double, ByVal FromBlue As Double, ByVal ToRed As Double, ByVal ToGreen As Double, ByVal ToBlue As Double) As Integer
        ' Returning 0 here means no table entry is called and _handle is never read for an
        ' instance without a function table; every method below opens with this same guard.
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetTintTransform(_handle, FromRed, FromGreen, FromBlue, ToRed, ToGreen, ToBlue)
    End Function

    ''' <summary>
    ''' Eight Doubles select this CMYK overload, which calls SetTintTransformCmyk instead of
    ''' SetTintTransform, so a six-argument call never reaches it; From and To values keep the same
    ''' order as in the RGB form.
    ''' </summary>
    Public Function SetTintTransform(ByVal FromC As Double, ByVal FromM As Double, ByVal FromY As Double, ByVal FromK As Double, ByVal ToC As Double, ByVal ToM As Double, ByVal ToY As Double, ByVal ToK As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetTintTransformCmyk(_handle, FromC, FromM, FromY, FromK, ToC, ToM, ToY, ToK)
    End Function

    ''' <summary>
    ''' Only the ImageID is sent along with _handle; this class does not check whether the ID refers
    ''' to anything.
    ''' </summary>
    Public Function SetImageTransform(ByVal ImageID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetImageTransform(_handle, ImageID)
    End Function

    Public Function SetOptionalContentGroupTransform(ByVal OptionalContentGroupID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetOptionalContentGroupTransform(_handle, OptionalContentGroupID)
    End Function

    Public Function SetMagnification(ByVal Horizontal As Integer, ByVal Vertical As Integer, ByVal Units As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetMagnification(_handle, Horizontal, Vertical, Units)
    End Function

    Public Function SetKeyValue(ByVal Key As Integer, ByVal NewValue As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetKeyValue(_handle, Key, NewValue)
    End Function

    Public Function SetJPEGCompressionSetting(ByVal Quality As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetJPEGCompressionSetting(_handle, Quality)
    End Function

    Public Function SetJavaScriptMode(ByVal JSMode As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetJavaScriptMode(_handle, JSMode)
    End Function

    ''' <summary>
    ''' CharPair is sent as given, so nothing here limits it to two characters.
    ''' </summary>
    Public Function SetTextKerning(ByVal CharPair As String, ByVal Adjustment As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetTextKerning(_handle, CharPair, Adjustment)
    End Function

    Public Function SetLineCap(ByVal LineCap As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetLineCap(_handle, LineCap)
    End Function

    Public Function SetRGBFillColor(ByVal Red As Double, ByVal Green As Double, ByVal Blue As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetRGBFillColor(_handle, Red, Green, Blue)
    End Function

    Public Function SetCMYKFillColor(ByVal C As Double, ByVal M As Double, ByVal Y As Double, ByVal K As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetCMYKFillColor(_handle, C, M, Y, K)
    End Function

    Public Function SetFillColorSpace(ByVal ColorName As String, ByVal Tint As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetFillColorSpace(_handle, ColorName, Tint)
    End Function

    ''' <summary>
    ''' Two Doubles give a single on/off dash pair for the table's SetDashPattern entry, while the
    ''' String overload below calls SetDashPatternValues, passing the text unsplit and unchecked.
    ''' </summary>
    Public Function SetDashPattern(ByVal DashOn As Double, ByVal DashOff As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetDashPattern(_handle, DashOn, DashOff)
    End Function

    Public Function SetDashPattern(ByVal DashValues As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetDashPatternValues(_handle, DashValues)
    End Function

    Public Function SetLineJoin(ByVal LineJoin As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetLineJoin(_handle, LineJoin)
    End Function

    ''' <summary>
    ''' The shader name is passed as is; this class does not look it up or validate it.
    ''' </summary>
    Public Function SetShadingByname(ByVal ShaderName As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetShadingByName(_handle, ShaderName)
    End Function

    Public Function SetLineWidth(ByVal LineWidth As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetLineWidth(_handle, LineWidth)
    End Function

    Public Function SetSeparationColor(ByVal Index As Integer, ByVal Red As Double, ByVal Green As Double, ByVal Blue As Double, ByVal Transparency As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetSeparationColor(_handle, Index, Red, Green, Blue, Transparency)
    End Function

    ''' <summary>
    ''' The measure dictionary setters come in count and element pairs for points, divisions and
    ''' items, each addressed by MeasureDictID; NewCount and ItemIndex are passed through without
    ''' range checks, so any bounds rule sits in the table entry.
    ''' </summary>
    Public Function SetNumberOfPointsInMeasureDictionary(ByVal MeasureDictID As Integer, ByVal NewCount As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetNumberOfPointsInMeasureDictionary(_handle, MeasureDictID, NewCount)
    End Function

    Public Function SetPointInMeasureDictionary(ByVal MeasureDictID As Integer, ByVal ItemIndex As Integer, ByVal NewValue As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetPointInMeasureDictionary(_handle, MeasureDictID, ItemIndex, NewValue)
    End Function

    Public Function SetCoordinateSystemAttribute(ByVal MeasureDictID As Integer, ByVal CoordinateSystemID As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetCoordinateSystemAttribute(_handle, MeasureDictID, CoordinateSystemID)
    End Function

    Public Function SetNumberOfDivisionsInMeasureDictionary(ByVal MeasureDictID As Integer, ByVal NewCount As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetNumberOfDivisionsInMeasureDictionary(_handle, MeasureDictID, NewCount)
    End Function

    Public Function SetDivisionInMeasureDictionary(ByVal MeasureDictID As Integer, ByVal ItemIndex As Integer, ByVal NewValue As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetDivisionInMeasureDictionary(_handle, MeasureDictID, ItemIndex, NewValue)
    End Function

    Public Function SetNumberOfItemsInMeasureDictionary(ByVal MeasureDictID As Integer, ByVal NewCount As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetNumberOfItemsInMeasureDictionary(_handle, MeasureDictID, NewCount)
    End Function

    Public Function SetItemInMeasureDictionary(ByVal MeasureDictID As Integer, ByVal ItemIndex As Integer, ByVal NewValue As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetItemInMeasureDictionary(_handle, MeasureDictID, ItemIndex, NewValue)
    End Function

    ''' <summary>
    ''' The three unit codes are passed together in linear, area, angular order, matching the table
    ''' entry's parameter order.
    ''' </summary>
    Public Function SetMeasureDictionaryUnits(ByVal MeasureDictID As Integer, ByVal LinearUnit As Integer, ByVal AreaUnit As Integer, ByVal AngularUnit As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetMeasureDictionaryUnits(_handle, MeasureDictID, LinearUnit, AreaUnit, AngularUnit)
    End Function

    Public Function SetMeasurementUnits(ByVal MeasurementUnits As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetMeasurementUnits(_handle, MeasurementUnits)
    End Function

    Public Function SetLeading(ByVal NewValue As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetLeading(_handle, NewValue)
    End Function

    ''' <summary>
    ''' Unlike the other setters, this one gives the table an unmanaged buffer built from the bytes
    ''' and not the managed array itself.
    ''' </summary>
    Public Function SetInitialXFAFormFieldValue(ByVal ObjectNumber As Integer, ByVal Source As Byte()) As Integer
        If _functionTable Is Nothing Then Return 0

        ' The array is pinned so the garbage collector cannot move it while AddrOfPinnedObject is
        ' in use as a raw pointer for the copy.
        Dim hndSource As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(Source, System.Runtime.InteropServices.GCHandleType.Pinned)
        ' The buffer is sized to Source.Length bytes; a 3-byte array requests a 3-byte buffer and
        ' an empty array requests 0.
        Dim ipSource As IntPtr = _functionTable.CreateBuffer(_handle, Source.Length)
        ' The whole array is copied from the pinned address into the new buffer, so after this
        ' call the table works from its own copy.
        _functionTable.AddToBuffer(_handle, ipSource, hndSource.AddrOfPinnedObject(), Source.Length)
        ' The result is kept before cleanup so that the value returned comes from this call and
        ' not from ReleaseBuffer.
        Dim ret As Integer = _functionTable.SetInitialXFAFormFieldValue(_handle, ObjectNumber, ipSource)
        ' The buffer is released only after SetInitialXFAFormFieldValue has used it; releasing it
        ' sooner would hand the table a freed pointer.
        _functionTable.ReleaseBuffer(_handle, ipSource)
        ' Freeing the handle ends the pin and returns the array to normal garbage collection; each
        ' GCHandle.Alloc needs a matching Free, or the array stays pinned.
        hndSource.Free()
        Return ret
    End Function

    Public Function SetOpenAction(ByVal OpenPage As Integer, ByVal Zoom As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetOpenAction(_handle, OpenPage, Zoom)
    End Function

    ''' <summary>
    ''' This adds a destination type and a Left, Top, Right, Bottom box to the page and zoom that
    ''' SetOpenAction takes, and all of them are passed through unchanged.
    ''' </summary>
    Public Function SetOpenActionDestination(ByVal OpenPage As Integer, ByVal Zoom As Integer, ByVal DestType As Integer, ByVal Left As Double, ByVal Top As Double, ByVal Right As Double, ByVal Bottom As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetOpenActionDestination(_handle, OpenPage, Zoom, DestType, Left, Top, Right, Bottom)
    End Function

    Public Function SetCustomJavaScriptCode(ByVal JavaScript As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetCustomJavaScriptCode(_handle, JavaScript)
    End Function

    Public Function SetBuiltinMenuItemView(ByVal MenuItem As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetBuiltinMenuItemView(_handle, MenuItem)
    End Function

    ''' <summary>
    ''' SetLocked and SetState address a group inside a particular optional content configuration,
    ''' so both IDs are needed, while the group setters below take only the group ID.
    ''' </summary>
    Public Function SetLocked(ByVal OptionalContentConfigID As Integer, ByVal OptionalContentGroupID As Integer, ByVal NewLocked As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetLocked(_handle, OptionalContentConfigID, OptionalContentGroupID, NewLocked)
    End Function

    Public Function SetState(ByVal OptionalContentConfigID As Integer, ByVal OptionalContentGroupID As Integer, ByVal NewState As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetState(_handle, OptionalContentConfigID, OptionalContentGroupID, NewState)
    End Function

    Public Function SetName(ByVal OptionalContentGroupID As Integer, ByVal NewGroupName As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetName(_handle, OptionalContentGroupID, NewGroupName)
    End Function

    ''' <summary>
    ''' Printable and Visible are Integer flags passed on without any conversion to Boolean here.
    ''' </summary>
    Public Function SetPrintable(ByVal OptionalContentGroupID As Integer, ByVal Printable As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetPrintable(_handle, OptionalContentGroupID, Printable)
    End Function

    Public Function SetVisible(ByVal OptionalContentGroupID As Integer, ByVal Visible As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetVisible(_handle, OptionalContentGroupID, Visible)
    End Function

    Public Function SetOrigin(ByVal Origin As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetOrigin(_handle, Origin)
    End Function

    ''' <summary>
    ''' The outline colour is given as three RGB Doubles plus the outline's ID, in the same order
    ''' the table entry takes them.
    ''' </summary>
    Public Function SetOutlineColor(ByVal OutlineID As Integer, ByVal Red As Double, ByVal Green As Double, ByVal Blue As Double) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetOutlineColor(_handle, OutlineID, Red, Green, Blue)
    End Function

End Class
