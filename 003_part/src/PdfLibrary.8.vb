' Passes setter calls through to functions held in _functionTable, handing each one the instance's
' _handle first and then the caller's arguments in their declared order. Every method follows one
' pattern: if _functionTable is Nothing it returns 0 without calling anything; otherwise it
' returns the table function's Integer result unchanged. Nothing here validates, clamps or
' converts arguments, so the called functions alone decide what counts as a valid index, flag or
' value. _functionTable and _handle are declared elsewhere in the partial class, and
' _functionTable must be assigned before any method here can do more than return 0.
Partial Public Class PdfLibrary

    ''' <summary>
    ''' A caller cannot tell the guard's 0 apart from a 0 returned by SetCalcOrderFunction, so a
    ''' zero result alone does not show whether the call reached the table.
    ''' </summary>
    Public Function SetCalcOrder(ByVal Index As Integer, ByVal Order As Integer) As Integer
        ' Without this check, the member access on _functionTable below would throw
        ' NullReferenceException when no table is loaded. Every method in this file opens with the
        ' same check and the same early 0.
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetCalcOrderFunction(_handle, Index, Order)
    End Function

    ''' <summary>
    ''' NewCaption is passed exactly as received, including Nothing or an empty string. No trimming
    ''' or length check happens on this side.
    ''' </summary>
    Public Function SetCaption(ByVal Index As Integer, ByVal NewCaption As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetCaptionFunction(_handle, Index, NewCaption)
    End Function

    Public Function SetCheckStyleAndPosition(ByVal Index As Integer, ByVal CheckStyle As Integer, ByVal Position As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetCheckStyleAndPositionFunction(_handle, Index, CheckStyle, Position)
    End Function

    Public Function SetTitle(ByVal Index As Integer, ByVal NewTitle As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetTitleFunction(_handle, Index, NewTitle)
    End Function

    Public Function SetChoiceType(ByVal Index As Integer, ByVal ChoiceType As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetChoiceTypeFunction(_handle, Index, ChoiceType)
    End Function

    ''' <summary>
    ''' Red, Green and Blue are Doubles forwarded without range checks, so the caller must match
    ''' whatever scale SetRgbColorFunction expects.
    ''' </summary>
    Public Function SetRgbColor(ByVal Index As Integer, ByVal Red As Double, ByVal Green As Double, ByVal Blue As Double) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetRgbColorFunction(_handle, Index, Red, Green, Blue)
    End Function

    ''' <summary>
    ''' The four components are forwarded positionally as C, M, Y, K, so swapping arguments at the
    ''' call site changes the result silently because they share one type.
    ''' </summary>
    Public Function SetCmykColor(ByVal Index As Integer, ByVal C As Double, ByVal M As Double, ByVal Y As Double, ByVal K As Double) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetCmykColorFunction(_handle, Index, C, M, Y, K)
    End Function

    ''' <summary>
    ''' ColorName and Tint are sent in the same call. Tint is not range-checked here.
    ''' </summary>
    Public Function SetNamedColor(ByVal Index As Integer, ByVal ColorName As String, ByVal Tint As Double) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetNamedColorFunction(_handle, Index, ColorName, Tint)
    End Function

    Public Function SetCombState(ByVal Index As Integer, ByVal Comb As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetCombStateFunction(_handle, Index, Comb)
    End Function

    ''' <summary>
    ''' SetDefaultValue and SetValue further down reach different table functions, so setting one
    ''' here does not call the other.
    ''' </summary>
    Public Function SetDefaultValue(ByVal Index As Integer, ByVal NewDefaultValue As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetDefaultValueFunction(_handle, Index, NewDefaultValue)
    End Function

    Public Function SetDescription(ByVal Index As Integer, ByVal NewDescription As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetDescriptionFunction(_handle, Index, NewDescription)
    End Function

    ''' <summary>
    ''' The integer is sent as a single value. This method neither reads nor merges any existing
    ''' flags, so any bit combining is up to the caller.
    ''' </summary>
    Public Function SetFlags(ByVal Index As Integer, ByVal NewFlags As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetFlagsFunction(_handle, Index, NewFlags)
    End Function

    Public Function SetFontIndex(ByVal Index As Integer, ByVal FontIndex As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetFontIndexFunction(_handle, Index, FontIndex)
    End Function

    Public Function SetMode(ByVal Index As Integer, ByVal NewMode As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetModeFunction(_handle, Index, NewMode)
    End Function

    ''' <summary>
    ''' IconType and CaptureID are forwarded together. No check is made here that CaptureID refers
    ''' to anything.
    ''' </summary>
    Public Function SetIconSource(ByVal Index As Integer, ByVal IconType As Integer, ByVal CaptureID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetIconSourceFunction(_handle, Index, IconType, CaptureID)
    End Function

    ''' <summary>
    ''' Five Integer layout arguments follow Index in a fixed order, and all share one type. A
    ''' transposed argument compiles and is forwarded unchanged.
    ''' </summary>
    Public Function SetIconLayout(ByVal Index As Integer, ByVal Placement As Integer, ByVal Scale As Integer, ByVal ScaleType As Integer, ByVal HorizontalShift As Integer, ByVal VerticalShift As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetIconLayoutFunction(_handle, Index, Placement, Scale, ScaleType, HorizontalShift, VerticalShift)
    End Function

    Public Function SetMaxLength(ByVal Index As Integer, ByVal NewMaxLen As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetMaxLengthFunction(_handle, Index, NewMaxLen)
    End Function

    Public Function SetNoExport(ByVal Index As Integer, ByVal NoExport As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetNoExportFunction(_handle, Index, NoExport)
    End Function

    Public Function SetOptionalContentGroup(ByVal Index As Integer, ByVal OptionalContentGroupID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetOptionalContentGroupFunction(_handle, Index, OptionalContentGroupID)
    End Function

    Public Function SetPage(ByVal Index As Integer, ByVal NewPage As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetPageFunction(_handle, Index, NewPage)
    End Function

    Public Function SetPrintable(ByVal Index As Integer, ByVal Printable As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetPrintableFunction(_handle, Index, Printable)
    End Function

    ''' <summary>
    ''' ReadOnly is a Visual Basic keyword, so the parameter name must stay in square brackets both
    ''' here and where it is passed on.
    ''' </summary>
    Public Function SetReadOnly(ByVal Index As Integer, ByVal [ReadOnly] As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetReadOnlyFunction(_handle, Index, [ReadOnly])
    End Function

    Public Function SetRequired(ByVal Index As Integer, ByVal Required As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetRequiredFunction(_handle, Index, Required)
    End Function

    ''' <summary>
    ''' ActionType is a String rather than a numeric code, so any spelling or case rules are
    ''' enforced only by SetActionTypeFunction.
    ''' </summary>
    Public Function SetActionType(ByVal Index As Integer, ByVal ActionType As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetActionTypeFunction(_handle, Index, ActionType)
    End Function

    ''' <summary>
    ''' Key and NewValue are both free-form strings sent side by side. Passing them in the wrong
    ''' order still compiles.
    ''' </summary>
    Public Function SetKeyValue(ByVal Index As Integer, ByVal Key As String, ByVal NewValue As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetKeyValueFunction(_handle, Index, Key, NewValue)
    End Function

    ''' <summary>
    ''' Angle is an Integer forwarded as given. Any rounding or restriction to particular angles
    ''' happens in the called function.
    ''' </summary>
    Public Function SetRotation(ByVal Index As Integer, ByVal Angle As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetRotationFunction(_handle, Index, Angle)
    End Function

    Public Function SetImage(ByVal Index As Integer, ByVal ImageID As Integer, ByVal Options As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetImageFunction(_handle, Index, ImageID, Options)
    End Function

    Public Function SetStandardFont(ByVal Index As Integer, ByVal StandardFontID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetStandardFontFunction(_handle, Index, StandardFontID)
    End Function

    ''' <summary>
    ''' SetLinkAction2 and SetLinkActionWithFlags below take the same first three arguments. The
    ''' second adds Flags and calls a separate table function rather than this one.
    ''' </summary>
    Public Function SetLinkAction2(ByVal Index As Integer, ByVal ActionType As String, ByVal Link As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetLinkAction2Function(_handle, Index, ActionType, Link)
    End Function

    Public Function SetLinkActionWithFlags(ByVal Index As Integer, ByVal ActionType As String, ByVal Link As String, ByVal Flags As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetLinkActionWithFlagsFunction(_handle, Index, ActionType, Link, Flags)
    End Function

    Public Function SetTabOrder(ByVal Index As Integer, ByVal Order As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetTabOrderFunction(_handle, Index, Order)
    End Function

    ''' <summary>
    ''' Five Integer switches are passed positionally after Index. Because they share one type,
    ''' swapping any two still compiles and is forwarded as written.
    ''' </summary>
    Public Function SetTextOptions(ByVal Index As Integer, ByVal Multiline As Integer, ByVal Password As Integer, ByVal FileSelect As Integer, ByVal DoNotSpellCheck As Integer, ByVal DoNotScroll As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetTextOptionsFunction(_handle, Index, Multiline, Password, FileSelect, DoNotSpellCheck, DoNotScroll)
    End Function

    ''' <summary>
    ''' NewTextSize is a Double, unlike most numeric arguments here, so fractional sizes reach the
    ''' called function without rounding.
    ''' </summary>
    Public Function SetTextSize(ByVal Index As Integer, ByVal NewTextSize As Double) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetTextSizeFunction(_handle, Index, NewTextSize)
    End Function

    Public Function SetValue(ByVal Index As Integer, ByVal NewValue As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetValueFunction(_handle, Index, NewValue)
    End Function

    ''' <summary>
    ''' This is the only field-value setter here that identifies its target by a Title string
    ''' instead of an integer Index. How a missing or repeated title is handled is left to
    ''' SetValueByTitleFunction.
    ''' </summary>
    Public Function SetValueByTitle(ByVal Title As String, ByVal NewValue As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetValueByTitleFunction(_handle, Title, NewValue)
    End Function

    Public Function SetVisible(ByVal Index As Integer, ByVal Visible As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetVisibleFunction(_handle, Index, Visible)
    End Function

    ''' <summary>
    ''' DLLFileName is forwarded unchanged. Path resolution and any load failure are handled by
    ''' LoadPluginFunction, and its result comes back as is.
    ''' </summary>
    Public Function LoadPlugin(ByVal DLLFileName As String) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.LoadPluginFunction(_handle, DLLFileName)
    End Function

    ''' <summary>
    ''' SetOption takes no Index, so only the handle, OptionID and NewValue reach the table
    ''' function.
    ''' </summary>
    Public Function SetOption(ByVal OptionID As Integer, ByVal NewValue As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetOptionFunction(_handle, OptionID, NewValue)
    End Function

    ''' <summary>
    ''' The four font-set methods from here on share one signature (FontSet, FontID). They differ
    ''' only in which table function receives the call.
    ''' </summary>
    Public Function SetFontSet(ByVal FontSet As String, ByVal FontID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetFontSetFunction(_handle, FontSet, FontID)
    End Function

    Public Function SetFallbackFontSet(ByVal FontSet As String, ByVal FontID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetFallbackFontSetFunction(_handle, FontSet, FontID)
    End Function

    Public Function SetSymbolFontSet(ByVal FontSet As String, ByVal FontID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetSymbolFontSetFunction(_handle, FontSet, FontID)
    End Function

    Public Function SetAsianFontSet(ByVal FontSet As String, ByVal FontID As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetAsianFontSetFunction(_handle, FontSet, FontID)
    End Function

    ''' <summary>
    ''' Only MaskType is sent along with the handle. As everywhere in this file, a missing table
    ''' yields 0 rather than an exception.
    ''' </summary>
    Public Function SetMaskType(ByVal MaskType As Integer) As Integer
        If _functionTable Is Nothing Then
            Return 0
        End If
        Return _functionTable.SetMaskTypeFunction(_handle, MaskType)
    End Function

End Class
