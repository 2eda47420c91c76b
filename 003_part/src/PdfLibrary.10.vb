' PdfLibrary forwards table, text, colour, drawing-state and file calls to the object held in
' _functionTable, putting this instance's _handle first so each call acts on this instance's own
' state. Each method here follows one pattern: if _functionTable is Nothing it returns 0 at once
' and makes no call; otherwise it passes its arguments through unchanged and returns the callee's
' Integer as it stands. So _functionTable must be set before any of these calls can take effect,
' and a caller gets 0 both when no table is present and whenever the forwarded call itself returns
' 0. No argument is checked, clamped or converted in this layer, and exceptions from the callee
' propagate, since no method catches them.
Partial Public Class PdfLibrary

    ''' <summary>
    ''' Takes only a table and a border index, with no row or column bounds, so the width is not
    ''' limited to a cell range. SetRangeBorderWidth below takes the same width together with a
    ''' rectangle of cells.
    ''' </summary>
    Public Function SetBorderWidth(ByVal TableID As Integer, ByVal BorderIndex As Integer, ByVal NewWidth As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetBorderWidth(Me._handle, TableID, BorderIndex, NewWidth)
    End Function
    ''' <summary>
    ''' The range is given as FirstRow, FirstColumn, LastRow, LastColumn and forwarded in that
    ''' order. This layer does not swap reversed bounds or reject out-of-range indices. For example,
    ''' (1, 1, 3, 2) reaches the callee exactly as written.
    ''' </summary>
    Public Function SetCellAlignment(ByVal TableID As Integer, ByVal FirstRow As Integer, ByVal FirstColumn As Integer, ByVal LastRow As Integer, ByVal LastColumn As Integer, ByVal NewCellAlignment As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetCellAlignment(Me._handle, TableID, FirstRow, FirstColumn, LastRow, LastColumn, NewCellAlignment)
    End Function
    ''' <summary>
    ''' The three channel Doubles go through without clamping. Whatever scale the callee expects
    ''' must already be applied by the caller.
    ''' </summary>
    Public Function SetCellBackgroundRgb(ByVal TableID As Integer, ByVal FirstRow As Integer, ByVal FirstColumn As Integer, ByVal LastRow As Integer, ByVal LastColumn As Integer, ByVal Red As [Double], ByVal Green As [Double], ByVal Blue As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetCellBackgroundRgb(Me._handle, TableID, FirstRow, FirstColumn, LastRow, LastColumn, Red, Green, Blue)
    End Function
    ''' <summary>
    ''' This is the four-channel twin of SetCellBackgroundRgb, with the same table and cell-range
    ''' arguments. C, M, Y and K are forwarded unchanged.
    ''' </summary>
    Public Function SetCellBackgroundCmyk(ByVal TableID As Integer, ByVal FirstRow As Integer, ByVal FirstColumn As Integer, ByVal LastRow As Integer, ByVal LastColumn As Integer, ByVal C As [Double], ByVal M As [Double], ByVal Y As [Double], ByVal K As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetCellBackgroundCmyk(Me._handle, TableID, FirstRow, FirstColumn, LastRow, LastColumn, C, M, Y, K)
    End Function
    ''' <summary>
    ''' BorderIndex comes after the cell range and before the colour channels. Keep that order if
    ''' arguments are added, because the forwarded call is positional.
    ''' </summary>
    Public Function SetBorderColorRgb(ByVal TableID As Integer, ByVal FirstRow As Integer, ByVal FirstColumn As Integer, ByVal LastRow As Integer, ByVal LastColumn As Integer, ByVal BorderIndex As Integer, ByVal Red As [Double], ByVal Green As [Double], ByVal Blue As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetBorderColorRgb(Me._handle, TableID, FirstRow, FirstColumn, LastRow, LastColumn, BorderIndex, Red, Green, Blue)
    End Function
    Public Function SetBorderColorCmyk(ByVal TableID As Integer, ByVal FirstRow As Integer, ByVal FirstColumn As Integer, ByVal LastRow As Integer, ByVal LastColumn As Integer, ByVal BorderIndex As Integer, ByVal C As [Double], ByVal M As [Double], ByVal Y As [Double], ByVal K As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetBorderColorCmyk(Me._handle, TableID, FirstRow, FirstColumn, LastRow, LastColumn, BorderIndex, C, M, Y, K)
    End Function
    ''' <summary>
    ''' This is the same call shape as SetBorderColorRgb, with a single width in place of the colour
    ''' channels.
    ''' </summary>
    Public Function SetRangeBorderWidth(ByVal TableID As Integer, ByVal FirstRow As Integer, ByVal FirstColumn As Integer, ByVal LastRow As Integer, ByVal LastColumn As Integer, ByVal BorderIndex As Integer, ByVal NewWidth As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetRangeBorderWidth(Me._handle, TableID, FirstRow, FirstColumn, LastRow, LastColumn, BorderIndex, NewWidth)
    End Function
    ''' <summary>
    ''' This method addresses exactly one cell by RowNumber and ColumnNumber, unlike the range
    ''' setters around it. HTMLText is passed as is, including Nothing or an empty string.
    ''' </summary>
    Public Function SetCellHtml(ByVal TableID As Integer, ByVal RowNumber As Integer, ByVal ColumnNumber As Integer, ByVal HTMLText As String) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetCellHtml(Me._handle, TableID, RowNumber, ColumnNumber, HTMLText)
    End Function
    ''' <summary>
    ''' Takes a BorderIndex next to the cell range, as the border setters do. All values are
    ''' forwarded unchanged.
    ''' </summary>
    Public Function SetCellPadding(ByVal TableID As Integer, ByVal FirstRow As Integer, ByVal FirstColumn As Integer, ByVal LastRow As Integer, ByVal LastColumn As Integer, ByVal BorderIndex As Integer, ByVal NewPadding As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetCellPadding(Me._handle, TableID, FirstRow, FirstColumn, LastRow, LastColumn, BorderIndex, NewPadding)
    End Function
    Public Function SetRangeColorRgb(ByVal TableID As Integer, ByVal FirstRow As Integer, ByVal FirstColumn As Integer, ByVal LastRow As Integer, ByVal LastColumn As Integer, ByVal Red As [Double], ByVal Green As [Double], ByVal Blue As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetRangeColorRgb(Me._handle, TableID, FirstRow, FirstColumn, LastRow, LastColumn, Red, Green, Blue)
    End Function
    Public Function SetRangeColorCmyk(ByVal TableID As Integer, ByVal FirstRow As Integer, ByVal FirstColumn As Integer, ByVal LastRow As Integer, ByVal LastColumn As Integer, ByVal C As [Double], ByVal M As [Double], ByVal Y As [Double], ByVal K As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetRangeColorCmyk(Me._handle, TableID, FirstRow, FirstColumn, LastRow, LastColumn, C, M, Y, K)
    End Function
    ''' <summary>
    ''' Sets one size for every cell in the rectangle with a single forwarded call, rather than
    ''' looping cell by cell here.
    ''' </summary>
    Public Function SetRangeTextSize(ByVal TableID As Integer, ByVal FirstRow As Integer, ByVal FirstColumn As Integer, ByVal LastRow As Integer, ByVal LastColumn As Integer, ByVal NewTextSize As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetRangeTextSize(Me._handle, TableID, FirstRow, FirstColumn, LastRow, LastColumn, NewTextSize)
    End Function
    ''' <summary>
    ''' Only columns are bounded here, and SetRowHeight below bounds only rows. Each is one
    ''' forwarded call covering the whole span.
    ''' </summary>
    Public Function SetColumnWidth(ByVal TableID As Integer, ByVal FirstColumn As Integer, ByVal LastColumn As Integer, ByVal NewWidth As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetColumnWidth(Me._handle, TableID, FirstColumn, LastColumn, NewWidth)
    End Function
    Public Function SetRowHeight(ByVal TableID As Integer, ByVal FirstRow As Integer, ByVal LastRow As Integer, ByVal NewHeight As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetRowHeight(Me._handle, TableID, FirstRow, LastRow, NewHeight)
    End Function
    ''' <summary>
    ''' ThinBorders is an Integer forwarded with the colour and is not interpreted in this layer.
    ''' </summary>
    Public Function SetThinBordersRgb(ByVal TableID As Integer, ByVal ThinBorders As Integer, ByVal Red As [Double], ByVal Green As [Double], ByVal Blue As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetThinBordersRgb(Me._handle, TableID, ThinBorders, Red, Green, Blue)
    End Function
    Public Function SetThinBordersCmyk(ByVal TableID As Integer, ByVal ThinBorders As Integer, ByVal C As [Double], ByVal M As [Double], ByVal Y As [Double], ByVal K As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetThinBordersCmyk(Me._handle, TableID, ThinBorders, C, M, Y, K)
    End Function
    ''' <summary>
    ''' The file name goes through without any path checks. No Try block wraps the call, so a
    ''' failure shows up either as the returned Integer or as an exception from the callee.
    ''' </summary>
    Public Function OpenFile(ByVal FileName As [String]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.OpenFile(Me._handle, FileName)
    End Function
    ''' <summary>
    ''' NewPath is passed verbatim, in the same way as OpenFile.
    ''' </summary>
    Public Function SaveFileAs(ByVal NewPath As [String]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SaveFileAs(Me._handle, NewPath)
    End Function
    ''' <summary>
    ''' From here on the setters take no TableID, only the handle and their values.
    ''' </summary>
    Public Function SetTextAlignment(ByVal TextAlign As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetTextAlignment(Me._handle, TextAlign)
    End Function
    Public Function SetCharacterSpacing(ByVal CharSpacing As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetCharacterSpacing(Me._handle, CharSpacing)
    End Function
    Public Function SetTextColorRgb(ByVal Red As [Double], ByVal Green As [Double], ByVal Blue As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetTextColorRgb(Me._handle, Red, Green, Blue)
    End Function
    Public Function SetTextColorCmyk(ByVal C As [Double], ByVal M As [Double], ByVal Y As [Double], ByVal K As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetTextColorCmyk(Me._handle, C, M, Y, K)
    End Function
    ''' <summary>
    ''' The colour name and tint are forwarded together. This layer does not look up or validate the
    ''' name.
    ''' </summary>
    Public Function SetTextSpotColor(ByVal ColorName As [String], ByVal Tint As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetTextSpotColor(Me._handle, ColorName, Tint)
    End Function
    ''' <summary>
    ''' Four Doubles are forwarded in the order Left, Top, Width, Height. Swapping any two still
    ''' compiles but changes the result.
    ''' </summary>
    Public Function SetBounds(ByVal Left As [Double], ByVal Top As [Double], ByVal Width As [Double], ByVal Height As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetBounds(Me._handle, Left, Top, Width, Height)
    End Function
    ''' <summary>
    ''' OptionID and NewValue are plain Integers passed through, so this one method reaches any
    ''' option the callee supports.
    ''' </summary>
    Public Function SetOption(ByVal OptionID As Integer, ByVal NewValue As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetOption(Me._handle, OptionID, NewValue)
    End Function
    Public Function SetOffset(ByVal Options As Integer, ByVal Horizontal As [Double], ByVal Vertical As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetOffset(Me._handle, Options, Horizontal, Vertical)
    End Function
    ''' <summary>
    ''' The public name ends in 2, but the call goes to _functionTable.SetWordSpacing. Renaming
    ''' either side must keep this mapping intact.
    ''' </summary>
    Public Function SetWordSpacing2(ByVal NewWordGap As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetWordSpacing(Me._handle, NewWordGap)
    End Function
    Public Function SetTextHighlight(ByVal Highlight As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetTextHighlight(Me._handle, Highlight)
    End Function
    ''' <summary>
    ''' The fill colour setters mirror the text and stroke colour setters, each with an RGB, a CMYK
    ''' and a spot-colour form.
    ''' </summary>
    Public Function SetFillColorRgb(ByVal Red As [Double], ByVal Green As [Double], ByVal Blue As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetFillColorRgb(Me._handle, Red, Green, Blue)
    End Function
    Public Function SetFillColorCmyk(ByVal C As [Double], ByVal M As [Double], ByVal Y As [Double], ByVal K As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetFillColorCmyk(Me._handle, C, M, Y, K)
    End Function
    Public Function SetFillSpotColor(ByVal ColorName As [String], ByVal Tint As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetFillSpotColor(Me._handle, ColorName, Tint)
    End Function
    Public Function SetTextRenderMode(ByVal TextMode As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetTextRenderMode(Me._handle, TextMode)
    End Function
    Public Function SetTextRise(ByVal Rise As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetTextRise(Me._handle, Rise)
    End Function
    ''' <summary>
    ''' ScalePercentage is forwarded as given. No conversion from a fraction happens here, so 50 and
    ''' 0.5 reach the callee as different values.
    ''' </summary>
    Public Function SetHorizontalScale(ByVal ScalePercentage As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetHorizontalScale(Me._handle, ScalePercentage)
    End Function
    ''' <summary>
    ''' The shader is chosen by name only, and the string is forwarded unchanged.
    ''' </summary>
    Public Function ApplyShader(ByVal ShaderName As [String]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.ApplyShader(Me._handle, ShaderName)
    End Function
    Public Function SetFontSize(ByVal TextSize As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetFontSize(Me._handle, TextSize)
    End Function
    Public Function SetLeading(ByVal Spacing As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetLeading(Me._handle, Spacing)
    End Function
    Public Function SetUnderline(ByVal Underline As Integer) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetUnderline(Me._handle, Underline)
    End Function
    ''' <summary>
    ''' These stroke colour setters take the same channel arguments as the fill and text versions.
    ''' </summary>
    Public Function SetStrokeColorRgb(ByVal Red As [Double], ByVal Green As [Double], ByVal Blue As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetStrokeColorRgb(Me._handle, Red, Green, Blue)
    End Function
    Public Function SetStrokeColorCmyk(ByVal C As [Double], ByVal M As [Double], ByVal Y As [Double], ByVal K As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetStrokeColorCmyk(Me._handle, C, M, Y, K)
    End Function
    Public Function SetStrokeSpotColor(ByVal ColorName As [String], ByVal Tint As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetStrokeSpotColor(Me._handle, ColorName, Tint)
    End Function
    ''' <summary>
    ''' DashPattern is a string and DashPhase a Double, and both are forwarded unparsed.
    ''' </summary>
    Public Function SetDashPattern(ByVal DashPattern As [String], ByVal DashPhase As [Double]) As Integer
        If _functionTable Is Nothing Then Return 0
        Return _functionTable.SetDashPattern(Me._handle, DashPattern, DashPhase)
    End Function
End Class
