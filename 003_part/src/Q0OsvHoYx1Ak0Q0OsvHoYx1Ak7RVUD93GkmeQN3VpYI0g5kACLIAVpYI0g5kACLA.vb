Partial Public Class Q0OsvHoYx1Ak0Q0OsvHoYx1Ak7RVUD93GkmeQN3VpYI0g5kACLIAVpYI0g5kACLA

#Region "Auto Fit Font Size Height"

    ''' <summary>
    ''' Every public method checks this table before calling through it. While it is Nothing, no
    ''' native code runs and each method returns 0 at once.
    ''' </summary>
    Private _functionTable As NativeFunctionTable
    ''' <summary>
    ''' Passed unchanged as the first argument of every native call, so all calls made through one
    ''' instance act on the same native state.
    ''' </summary>
    Private _handle As Integer


    ''' <summary>
    ''' Compute font size to adjust text height where text in single line
    ''' </summary>
    ''' <param name="FontName">Text font</param>
    ''' <param name="SubsetChars">String containing characters to measure. Can be null to meausre all characters.</param>
    ''' <param name="Options">One of predefined AW_GET_FS_* constants.</param>
    ''' <returns>Font size to fit text into bounding rectangle or 0 for error</returns>
    ''' <remarks>
    ''' This function always operates in Twips mode.
    ''' </remarks>

    Public Function GetAutoFitFontSize(ByVal FontName As String, ByVal SubsetChars As String, ByVal Options As Integer) As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.MLpTyRQHtOP51RIB8o0dHhyoO2RIB8o0dHhyoOAi8hVSoe5Val1Ae5KacPQ5H8UA.Invoke(_handle, FontName, SubsetChars, Options)
        End If
        ' The fallback 0 matches the documented error result, so a missing table is never mistaken
        ' for a usable font size.
        Return 0
    End Function

    ''' <summary>
    ''' Render slide to PNG image.
    ''' </summary>
    ''' <param name="FileName">Output filname. Filename extension determines output format.</param>
    ''' <returns>Zero if succeeded</returns>
    ''' <remarks>
    ''' This function always operates in pixel coordinates. (Twips are converted to pixels with 96 DPI assumption).
    ''' </remarks>

    Public Function RenderSlideToImage(ByVal FileName As String) As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.e5KacPQ5H8Uw2aaXuVCIIV7tb2fuVbLP6IsJEVAfuVbLP6IsJEVAVNAKuCq6tIZA.Invoke(_handle, FileName)
        End If
        ' Zero is also the documented success code here. Without a table this reports success, but
        ' no image file is written.
        Return 0
    End Function

    ''' <summary>
    ''' Advanced rendering of slide to image. Allows to specify boundaries in output image.
    ''' </summary>
    ''' <param name="Left">Rectangle boundary to render slide. Measured in twips (1/1440 of inch).</param>
    ''' <param name="Top">Rectangle boundary to render slide. Measured in twips (1/1440 of inch).</param>
    ''' <param name="Width">Rectangle boundary to render slide. Measured in twips (1/1440 of inch).</param>
    ''' <param name="Height">Rectangle boundary to render slide. Measured in twips (1/1440 of inch).</param>
    ''' <param name="FileName">Output filename. Filename extension determines output format (BMP, JPEG, PNG or SVG are supported)</param>
    ''' <param name="Options">Options that control rendering process. One of "DESKTOP_*" constants</param>
    ''' <returns>
    ''' Zero if succeeded. 
    ''' </returns>
    ''' <remarks>
    ''' Function operates in pixel coordinates. Twips are converted to pixels with assumption of 96 DPI.
    ''' </remarks>

    Public Function RenderSlideToImageEx(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double, ByVal FileName As String, ByVal Options As Integer) As Integer
        ' Left, Top, Width and Height are passed as twips. At 96 DPI one pixel is 1440 / 96 = 15
        ' twips, so Width 14400 and Height 10800 become a 960 by 720 pixel image.
        If Not _functionTable Is Nothing Then
            Return _functionTable.Pjf0uQh6WVaR3Pjf0uQh6WVaR2QB9M0cbJ3U83ArXQSVBlJU2uzArXQSVBlJU2uA.Invoke(_handle, Left, Top, Width, Height, FileName, Options)
        End If
        ' Zero also means success for this call. Without a table, the caller sees success even
        ' though nothing was rendered.
        Return 0
    End Function

    ''' <summary>
    ''' Decrypt protected document. This function decrypts document and saves file in decrypted form.
    ''' </summary>
    ''' <param name="InputFileName">Filename to decrypt</param>
    ''' <param name="Password">Password to use for decryption.</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function DecryptDocument(ByVal InputFileName As String, ByVal Password As String) As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.u.Invoke(_handle, InputFileName, Password)
        End If
        ' Without a table, no decrypted file is written, yet 0 comes back, which matches the
        ' documented success value.
        Return 0
    End Function

    ''' <summary>
    ''' End adding shapes to slide
    ''' </summary>
    ''' <returns>Zero if succeeded</returns>

    Public Function EndSlideShapes() As Integer
        If Not _functionTable Is Nothing Then
            ' This closes the span opened by BeginSlideContent, and later shapes are no longer
            ' tied to that slide.
            Return _functionTable.t7rtxbkK2OOU5JceE7NX8Fzo62NZjJObi8fZJ0ANZjJObi8fZJ0AlPngiNOLq8UA.Invoke(_handle)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Initiate slide content. Function tells pptserv image that to subsequent shape drawing calls are belongs to specific slide
    ''' If function is not called before drawing, shapes will be added to last active slide. 
    ''' </summary>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants otherwise.</returns>

    Public Function BeginSlideContent() As Integer
        If Not _functionTable Is Nothing Then
            ' This must be called before the drawing calls meant for a given slide; otherwise
            ' those shapes land on the last active slide.
            Return _functionTable.hMZLYyELkkfa6hMZLYyELkkfa2XDw4imw9YKEEAc9OmrMn9EuzXAc9OmrMn9EuzA.Invoke(_handle)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Set space (in Twips units) between characters. This function is similar to Win32 SetTextCharacterExtra.
    ''' </summary>
    ''' <param name="RelativeSpace">Normal distance between characters in em-spaces</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function SetCharacterSpacing(ByVal RelativeSpace As Double) As Integer
        If Not _functionTable Is Nothing Then
            ' RelativeSpace is passed as a Double without rounding, so fractional em values reach
            ' the native side intact.
            Return _functionTable.Y0s6E9UMSWa97Ty6B3MfNp3f32Ty6B3MfNp3f3AlSkYQ9SBw2ujAonHDflHBZF2A.Invoke(_handle, RelativeSpace)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Change column count in table. Columns are added to end of table.
    ''' </summary>
    ''' <param name="TableID">Table object handle</param>
    ''' <param name="NewColumnCount">Desired number of columns in table</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>
    ''' <remarks>
    ''' This function for now supports addition of columns only from RTL. 
    ''' </remarks>

    Public Function SetTableColumnCount(ByVal TableID As Integer, ByVal NewColumnCount As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' NewColumnCount is the desired total, not the number of columns to add. For example,
            ' 3 on a 2-column table adds one column at the end.
            Return _functionTable.onHDflHBZF2A82FaacZyN0EkG26bSem8pOPROZA6bSem8pOPROZAx2PzKZRCdOOA.Invoke(_handle, TableID, NewColumnCount)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Changes row count in table.
    ''' </summary>
    ''' <param name="TableID">Table object handle</param>
    ''' <param name="NewRowCount">Desired number of rows in table</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>
    ''' <remarks>
    ''' This function for now supports addition of rows only at the bottom.
    ''' </remarks>

    Public Function SetTableRowCount(ByVal TableID As Integer, ByVal NewRowCount As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' NewRowCount is the desired total, not the number of rows to add. For example, 5 on a
            ' 3-row table adds two rows at the bottom.
            Return _functionTable.wOc2B8bCxbk69wOc2B8bCxbk62Gr5PuwWOmaJmALCl4lYKPA8u2ALCl4lYKPA8uA.Invoke(_handle, TableID, NewRowCount)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Draw text. Before text can be drawn, base properties of text must be created by calling P_TextBaseProps.CreateProperties.
    ''' </summary>
    ''' <param name="Text">Raw text content</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>
    ''' <remarks>
    ''' If at the moment of this function call there is an active table cell, this function outputs text at specified cell. 
    ''' Base properties specify only font-related properties that are inherit by all text parts inside shape and differentiators 
    ''' that are overriden by each part
    ''' </remarks>

    Public Function DrawText(ByVal Text As String) As Integer
        If Not _functionTable Is Nothing Then
            ' The text takes the base properties created beforehand. If a table cell is active,
            ' the output goes into that cell instead of a free shape.
            Return _functionTable.QgGSWKvDClfJBkAuWfYtDcJZc2kAuWfYtDcJZcAVURrSLbPQuzFAZRuYHvYRnV8A.Invoke(_handle, Text)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Sets active shape as StyleName copy
    ''' </summary>
    ''' <param name="StyleName">Source style shape name</param>

    Public Function CopyShapeStyle(ByVal StyleName As String) As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.ZRuYHvYRnV88CbHbHykZEb4fQ2WEmyqJNEBgV4AWEmyqJNEBgV4Ai4kJO6sRNG2A.Invoke(_handle, StyleName)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Selects active notes using index
    ''' </summary>
    ''' <param name="Index">Index</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function SelectNotes(ByVal Index As Integer) As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.m1cOZKwSnppf0m1cOZKwSnppf3AWtkY62FzROIA3qSRNjVFcAoCA3qSRNjVFcAoA.Invoke(_handle, Index)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Removes active notes
    ''' </summary>

    Public Function RemoveNotes() As Integer
        If Not _functionTable Is Nothing Then
            ' This acts on the notes chosen by SelectNotes.
            Return _functionTable.uJv8sWcSOckq1zf3qx5STMBU73zf3qx5STMBU7AD6nB3WpGa8uOAITEGT5zGyLEA.Invoke(_handle)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Begin adding shapes to far layer
    ''' </summary>
    ''' <param name="Options">Options key</param>
    ''' <returns>Returns nonzero if succeeded</returns>

    Public Function BeginFarLayer(ByVal Options As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' This call reports success as nonzero, unlike EndFarLayer and most calls here, so its
            ' result must not be tested against zero for success.
            Return _functionTable.ITEGT5zGyLEh2qvdceu5ToKaK3nGOIVVSUPXaEAnGOIVVSUPXaEASkT0mIfH8W7A.Invoke(_handle, Options)
        End If
        ' Because success is nonzero, the 0 fallback reads as failure.
        Return 0
    End Function

    ''' <summary>
    ''' Finalize adding shapes to far layer
    ''' </summary>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants otherwise.</returns>

    Public Function EndFarLayer() As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.W3ZjvWVHZ3uB3W3ZjvWVHZ3uB3eY229ImUlgUSAZVi70twVpFkkAZVi70twVpFkA.Invoke(_handle)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Begin drawing to specific slide. This function finalizes drawing into existing slide and sets "current slide" pointer.
    ''' Shapes then added to this slides becomes last in z-order
    ''' </summary>
    ''' <param name="Page">Handle to existing slide already created by calling SL_NewPage</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function BeginDrawingPage(ByVal Page As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' Page is a slide handle, not a position. Shapes drawn afterwards go to the top of
            ' that slide's z-order.
            Return _functionTable.fLDUlh8IeqoN4kIr9bHNI7ROH3kIr9bHNI7ROHAP9NWg3jVK0pvA05xbpHYWkbJA.Invoke(_handle, Page)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Begin drawing to specific slide and set layer. Layer can be EMBEDDED_SHAPES_FAR or EMBEDDED_SHAPES_BACK
    ''' </summary>
    ''' <param name="Page">Handle to existing slide already created by calling S_NewPage</param>
    ''' <param name="Options">EMBEDDED_SHAPES_FAR or EMBEDDED_SHAPES_BACK</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function BeginDrawingPageLayer(ByVal Page As Integer, ByVal Options As Integer) As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.v.Invoke(_handle, Page, Options)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Return true if font contains definition for glyph with specified character code. 
    ''' </summary>
    ''' <param name="CharCode">Unicoide character code</param>
    ''' <returns>Returns non-zero if font defines character  with given character code.</returns>

    Public Function FontHasGlyph(ByVal CharCode As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' CharCode is passed as an Integer, so code points beyond 0xFFFF can be given directly
            ' rather than as a surrogate pair.
            Return _functionTable.Fjf1h21XJwzK6Fjf1h21XJwzK3tCqNaUmKXXZyApXVTj3bKu5fGApXVTj3bKu5fA.Invoke(_handle, CharCode)
        End If
        ' A 0 here means the glyph is absent, so without a table every character appears missing.
        Return 0
    End Function

    ''' <summary>
    ''' Decrypt protected document. This function decrypts document and saves file in decrypted form.
    ''' </summary>
    ''' <param name="InputFileName">Filename to decrypt</param>
    ''' <param name="Password">Password to use for decryption.</param>
    ''' <param name="ComplianceTest">One of OWX_* constnats</param>
    ''' <param name="Options">Options</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function DecryptDocumentEx(ByVal InputFileName As String, ByVal Password As String, ByVal ComplianceTest As Integer, ByVal Options As Integer) As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.OAyQNrgXr4tX7TK0VDTpYTH2o3TK0VDTpYTH2oAhopDwFGL5GlTAc7BuQT4LWSOA.Invoke(_handle, InputFileName, Password, ComplianceTest, Options)
        End If
        ' The same zero-as-success overlap as DecryptDocument applies. ComplianceTest and Options
        ' are passed through unchanged.
        Return 0
    End Function

    ''' <summary>
    ''' Cancel filling
    ''' </summary>
    ''' <returns>
    ''' Zero if succeeded
    ''' </returns>

    Public Function CancelFill() As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.c7BuQT4LWSOM8cdgFTFoYiRPA3hZLKdqfZsAkJAhZLKdqfZsAkJATRWgUedMhcJA.Invoke(_handle)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' End drawing
    ''' </summary>
    ''' <returns>Flag that indicates whether shape can receive custom gradient mode</returns>

    Public Function EndDrawing() As Integer
        If Not _functionTable Is Nothing Then
            ' The result is a flag about custom gradient mode, not an error code, so 0 does not
            ' signal failure.
            Return _functionTable.OMVMKEnM4Bur9OMVMKEnM4Bur3pEA4v1JZHnfWAt9fntE7ahLaPAt9fntE7ahLaA.Invoke(_handle)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Begin drawing specified list
    ''' </summary>
    ''' <param name="ListName">List name</param>
    ''' <returns>Nonzero if succeeded. One of POI_ERR_* constants otherwise.</returns>

    Public Function BeginList(ByVal ListName As String) As Integer
        If Not _functionTable Is Nothing Then
            ' Success is nonzero here, so the 0 fallback reads as failure.
            Return _functionTable.w.Invoke(_handle, ListName)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Begin image drawing
    ''' </summary>
    ''' <param name="ImageID">Image ID</param>
    ''' <returns>Nonzero if succeeded. One of POI_ERR_* constants otherwise.</returns>

    Public Function BeginImage(ByVal ImageID As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' Success is nonzero, the same convention as BeginList and EndImage.
            Return _functionTable.rnyER0kbGiUtCLGUapRMOUH2Z3Pbrfz0COrroTAPbrfz0COrroTAj3eA5ovbuTOA.Invoke(_handle, ImageID)
        End If
        ' The 0 fallback reads as failure under the nonzero-success convention.
        Return 0
    End Function

    ''' <summary>
    ''' Finalize image drawing
    ''' </summary>
    ''' <returns>Nonzero if succeeded. One of POI_ERR_* constants otherwise.</returns>

    Public Function EndImage() As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.fPi3PPlcX1pO0fPi3PPlcX1pO4ZsQRhCWP20k1AeDY5XPgPTCVwAeDY5XPgPTCVA.Invoke(_handle)
        End If
        ' The 0 fallback reads as failure under the nonzero-success convention, the same as
        ' BeginImage.
        Return 0
    End Function

    ''' <summary>
    ''' Ends drawing of outline
    ''' </summary>
    ''' <returns>Zero if succeeded</returns>

    Public Function EndOutline() As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.WhxTkDPcfBub1S0OXsQFdvNDV4S0OXsQFdvNDVAnVssDcyRkMa7AqS7Z2CQR1ZZA.Invoke(_handle)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Begin drawing of outline
    ''' </summary>
    ''' <param name="OutlineID">Outline object handle</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function BeginOutline(ByVal OutlineID As Integer) As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.qS7Z2CQR1ZZS23IjIncTdEY7448FIyeCdee5tzA8FIyeCdee5tzAz5ZKdzUSpiUA.Invoke(_handle, OutlineID)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Adds custom slides to presenatation using relative slides ID
    ''' </summary>
    ''' <param name="StartPage">Slide ID concerning the first slide in sequence</param>
    ''' <param name="EndPage">Slide ID concerning the last slide in sequence</param>
    ''' <param name="RepeatCount">Repeat count</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function AddCustomSlides(ByVal StartPage As Integer, ByVal EndPage As Integer, ByVal RepeatCount As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' RepeatCount repeats the whole StartPage to EndPage sequence as one unit.
            Return _functionTable.u2SOnbISlHlY3u2SOnbISlHlY4IXPlJNxeZsoBAMrcR8brfDTPUAMrcR8brfDTPA.Invoke(_handle, StartPage, EndPage, RepeatCount)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Selects active outline
    ''' </summary>
    ''' <param name="OutlineID">Outline</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function SelectOutline(ByVal OutlineID As Integer) As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.mK69tNPTR1p64igmqkyaTodI04igmqkyaTodI0AW7HCXnXfxDVgAbUvGhMLgaQeA.Invoke(_handle, OutlineID)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Clears active outline
    ''' </summary>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function ClearOutline() As Integer
        If Not _functionTable Is Nothing Then
            ' This acts on the outline chosen by SelectOutline.
            Return _functionTable.bUvGhMLgaQeb5ZwRdP9uUAODE4UHuIGNuUPxyXAUHuIGNuUPxyXAklb1z90gcZZA.Invoke(_handle)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Deletes all slides from user presentation
    ''' </summary>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function DeleteAllSlides() As Integer
        If Not _functionTable Is Nothing Then
            ' This removes every slide from the user presentation.
            Return _functionTable.Q4lkpmXhy7g36Q4lkpmXhy7g341Zl3RZaVn6tjA5Wb8a8PVNJ1AA5Wb8a8PVNJ1A.Invoke(_handle)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Swap two outlines in presentation
    ''' </summary>
    ''' <param name="FirstOutlineID">Outline object handle</param>
    ''' <param name="SecondOutlineID">Outline object handle</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function SwapOutlines(ByVal FirstOutlineID As Integer, ByVal SecondOutlineID As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' Both arguments are outline handles, the same kind BeginOutline and SelectOutline
            ' take.
            Return _functionTable.wMuVXZqhBIlG7xJSBM8xibUNZ4xJSBM8xibUNZAF9vXtw3WnTPDAK64cwYTWQ1jA.Invoke(_handle, FirstOutlineID, SecondOutlineID)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' End actions concerning correct close of active package
    ''' </summary>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants otherwise</returns>

    Public Function ClosePackage() As Integer
        If Not _functionTable Is Nothing Then
            ' This runs the steps that complete closing the active package.
            Return _functionTable.K64cwYTWQ1j68obmw2LdiceIm4lvF0UYTj9Dv2AlvF0UYTj9Dv2ATOcMdLQXMQeA.Invoke(_handle)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Enables ZOOM content
    ''' </summary>
    ''' <param name="Compress">Compress flag where nonzero means enabled.</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants otherwise</returns>

    Public Function EnableZoomContent(ByVal Compress As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' Compress is a flag where any nonzero value enables the content.
            Return _functionTable.YkO2TwyXmNbc9YkO2TwyXmNbc4cCTOnk6jyyyFAXYZUwKPkdZ68AXYZUwKPkdZ6A.Invoke(_handle, Compress)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Enables NOTES content
    ''' </summary>
    ''' <param name="Compress">Compress flag where nonzero means enabled.</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants otherwise</returns>

    Public Function EnableNotesContent(ByVal Compress As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' Compress is a flag where any nonzero value enables the content.
            Return _functionTable.hA3o86hYP8gQBlLjWbKWYLjT54lLjWbKWYLjT5ANoEEj6lkZJ1MA28svajulxtQA.Invoke(_handle, Compress)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Select first shape in slide. This function reserved for future use
    ''' </summary>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error. If no shapes left, AW_ERR_READ_PAST_END_OF_SHAPES returned.</returns>

    Public Function SelectFirstShape() As Integer
        If Not _functionTable Is Nothing Then
            ' When no shapes are left, the documented end-of-shapes code comes back instead of
            ' zero.
            Return _functionTable.x.Invoke(_handle)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Changes active slide STYLE_REFERENCE to be a copy of fill properties of reference shape
    ''' </summary>
    ''' <returns>Zero no error. One of POI_ERR_* constants otherwise</returns>

    Public Function CopyReferenceFill() As Integer
        If Not _functionTable Is Nothing Then
            ' This copies only fill properties from the reference shape.
            Return _functionTable.HNQN55ZmYEW70HNQN55ZmYEW75rEi5puiakDvOAQBeQgWraqPChAQBeQgWraqPCA.Invoke(_handle)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Gets number of "master" cards (layouts) in user presentations
    ''' </summary>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function GetLayoutCount() As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.R1q7bIEmfObK1VzVDkW2n6bYF5VzVDkW2n6bYFAfTyZMInbJZ6tAaQ1FCtdbj7sA.Invoke(_handle)
        End If
        ' Without a table this reports zero layouts.
        Return 0
    End Function

    ''' <summary>
    ''' Sets custom slides configuration. This call removes existing custom slides from the package and sets new
    ''' </summary>
    ''' <param name="DocumentID">Document handle</param>
    ''' <param name="RangeList">Slide ranges list</param>

    Public Function SetCustomSlides(ByVal DocumentID As Integer, ByVal RangeList As String) As Integer
        If Not _functionTable Is Nothing Then
            ' This replaces the package's existing custom slides rather than adding to them. Use
            ' AddCustomSlides to append instead.
            Return _functionTable.aQ1FCtdbj7sB2eGobvhenukTS5jcCgmHoQgJmkAjcCgmHoQgJmkAR3fAU4HcTuQA.Invoke(_handle, DocumentID, RangeList)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Sets custom slides configuration hidding or showing recieved slides
    ''' </summary>
    ''' <param name="DocumentID">Document handle</param>
    ''' <param name="RangeList">Slide ranges list</param>
    ''' <param name="Options">Options</param>

    Public Function SetCustomSlidesVisibility(ByVal DocumentID As Integer, ByVal RangeList As String, ByVal Options As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' Options chooses whether the listed ranges are hidden or shown.
            Return _functionTable.APL4eH6bIURH3APL4eH6bIURH5qsWRT4pQW3qvAvDW6IggotfHDAvDW6IggotfHA.Invoke(_handle, DocumentID, RangeList, Options)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Checks if there are custom slides in a package
    ''' </summary>
    ''' <returns>Returns nonzero if there are custom slides</returns>

    Public Function HasCustomSlides() As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.d2qPyTiq3L1o6d2qPyTiq3L1o5bYfm4GN1GJmTAgrhSRqD1gWNNAgrhSRqD1gWNA.Invoke(_handle)
        End If
        ' Without a table this reads as "no custom slides", not as an error.
        Return 0
    End Function

    ''' <summary>
    ''' Begin adding table
    ''' </summary>
    ''' <param name="RowCount">Number of rows in table</param>
    ''' <param name="ColumnCount">Number of columns in table</param>
    ''' <returns>Returns handle to table created and selected object.</returns>

    Public Function BeginTable(ByVal RowCount As Integer, ByVal ColumnCount As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' The result is the new table's handle, which SetTableRowCount and SetTableColumnCount
            ' take as TableID.
            Return _functionTable.ULQBgfwqrVR07PgYrWEnrj3jJ5PgYrWEnrj3jJAo8xDl1V2WgHaAsUNHuFf2FEvA.Invoke(_handle, RowCount, ColumnCount)
        End If
        ' Without a table, 0 comes back where a table handle is expected.
        Return 0
    End Function

    ''' <summary>
    ''' Prepare resource for rendering
    ''' </summary>
    ''' <param name="FileHandle">File handle</param>
    ''' <returns>One if succeeded. Zero or one of POI_ERR_* constants in case of error.</returns>

    Public Function PrepareRendering(ByVal FileHandle As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' FileHandle identifies the render target. AddRenderPage, AddRenderPageEx and
            ' ClearRenderPages take the same handle.
            Return _functionTable.sUNHuFf2FEvr85xreC1SrTpdW5BH8J1eGsqPbPABH8J1eGsqPbPAxmi2mRz3vAxA.Invoke(_handle, FileHandle)
        End If
        ' Success is 1 for this call and failure is 0 or an error code, so the fallback reads as
        ' failure.
        Return 0
    End Function

    ''' <summary>
    ''' Adds page to rendering list
    ''' </summary>
    ''' <param name="FileHandle">File handle</param>
    ''' <param name="PageRef">Page reference</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function AddRenderPage(ByVal FileHandle As Integer, ByVal PageRef As Integer) As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.s4Ikc0p3Xb6L9s4Ikc0p3Xb6L5KaZ4eRRt1BhbAOWT8Q0ctSlTuAOWT8Q0ctSlTA.Invoke(_handle, FileHandle, PageRef)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Adds page to rendering list
    ''' </summary>
    ''' <param name="FileHandle">File handle</param>
    ''' <param name="PageRef">Page reference</param>
    ''' <param name="Options">Drawing options</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function AddRenderPageEx(ByVal FileHandle As Integer, ByVal PageRef As Integer, ByVal Options As Integer) As Integer
        If Not _functionTable Is Nothing Then
            ' Options adds drawing control over AddRenderPage. Both add to the same per-FileHandle
            ' list that ClearRenderPages empties.
            Return _functionTable.lNOWIpV4eL0ZBgJdB7PK4wvQT5gJdB7PK4wvQTAYB7YrDwulXM5Ad6mcjPsu05qA.Invoke(_handle, FileHandle, PageRef, Options)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Clear page rendeing list
    ''' </summary>
    ''' <param name="FileHandle">File handle</param>
    ''' <returns>Zero if succeeded. One of POI_ERR_* constants in case of error.</returns>

    Public Function ClearRenderPages(ByVal FileHandle As Integer) As Integer
        If Not _functionTable Is Nothing Then
            Return _functionTable.d6mcjPsu05qOCXcHxYDN5D3i15Tvv0ioZ5dGWwATvv0ioZ5dGWwAmPSNOcYvoFwA.Invoke(_handle, FileHandle)
        End If
        Return 0
    End Function

#End Region


End Class
