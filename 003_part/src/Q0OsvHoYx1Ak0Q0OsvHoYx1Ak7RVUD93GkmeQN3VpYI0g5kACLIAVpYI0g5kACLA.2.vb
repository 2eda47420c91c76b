' Forwards each call, with the shared _handle put in front of its own arguments, to a matching
' member of _functionTable, and returns that member's Integer result unchanged. Every method first
' checks _functionTable and returns 0 without calling anything when it is Nothing, so results only
' carry meaning once that table has been set. The arguments are outline IDs, sign process IDs,
' table IDs, coordinates, strings and flags, and no method checks or changes them. The two methods
' that take a byte array copy it into a buffer obtained from the table, run one table call on that
' buffer, then release the buffer and unpin the array, in that order.
Partial Public Class Q0OsvHoYx1Ak0Q0OsvHoYx1Ak7RVUD93GkmeQN3VpYI0g5kACLIAVpYI0g5kACLA

    Public Function LokboRxV7PPW1P8cfy0rVYzjPDP8cfy0rVYzjP6jdtA6pPhkbI2AfaT3OPahq9vA(ByVal OutlineID As Integer, ByVal DestPage As Integer, ByVal DestPosition As Double) As Integer

        ' This Nothing check is repeated in every method here; without it the forwarding line
        ' would throw a NullReferenceException instead of returning 0.
        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' The handle goes first, then OutlineID, DestPage and DestPosition in their declared
            ' order; the table member must take exactly this order, or a page number would land in
            ' the outline ID slot.
            Return Me._functionTable.foi2bTsb9fpx4k7J7R2vbZEJF4k7J7R2vbZEJF2PdYUpU1OmoVWA1ZU9y2VOoOfA(_handle, OutlineID, DestPage, DestPosition)

        End If

    End Function

    ''' <summary>
    ''' Nine values, handle included, reach cg unchanged; nothing here checks that Left is below
    ''' Right or Top against Bottom.
    ''' </summary>
    Public Function faT3OPahq9vL2ZRwRiDXWf7ecDeN35YRLW6Kbt6eN35YRLW6KbtAWFnTjDuiKJyA(ByVal OutlineID As Integer, ByVal DestPage As Integer, ByVal Zoom As Integer, ByVal DestType As Integer, ByVal Left As Double, ByVal Top As Double, ByVal Right As Double, ByVal Bottom As Double) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.cg(_handle, OutlineID, DestPage, Zoom, DestType, Left, Top, Right, Bottom)

        End If

    End Function

    ''' <summary>
    ''' This differs from the first method only by the trailing Zoom; DestPosition stays a Double
    ''' and is passed on without rounding.
    ''' </summary>
    Public Function RBEXrouijW6S3RBEXrouijW6SDn2dsEc0XvVg46qzNa3CXXg2TOAqzNa3CXXg2TA(ByVal OutlineID As Integer, ByVal DestPage As Integer, ByVal DestPosition As Double, ByVal Zoom As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.F9nAYTzPlkfI6F9nAYTzPlkfI4t1ILjF5dwKuZ2oyw1sqSdeu2qAoyw1sqSdeu2A(_handle, OutlineID, DestPage, DestPosition, Zoom)

        End If

    End Function

    ''' <summary>
    ''' The JavaScript string goes through as given, so an empty string or Nothing reaches the table
    ''' member unchanged.
    ''' </summary>
    Public Function mf(ByVal OutlineID As Integer, ByVal JavaScript As String) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.OTTNDefRSWkV7UntT2EVRK4OO4UntT2EVRK4OO2gGcQQ0neX3O1AcbkVeEwevFkA(_handle, OutlineID, JavaScript)

        End If

    End Function

    Public Function uciPmbxYuPqV5I4DlKO3ksAj7DNPrS9bUkUaWR6NPrS9bUkUaWRAmtM9tOdZ49vA(ByVal OutlineID As Integer, ByVal DestName As String) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' Whatever the table does with DestName, this method just returns its Integer; no
            ' lookup or validation happens on this side.
            Return Me._functionTable.cbkVeEwevFkK8d3mDd18SqEJb4hOaundOSTRus2hOaundOSTRusATsvGKRif6PfA(_handle, OutlineID, DestName)

        End If

    End Function

    Public Function iDyrlzTZVlCy6iDyrlzTZVlCyDXiXCWnQlhLbe6b0oHgNyltvZYAb0oHgNyltvZA(ByVal OutlineID As Integer, ByVal FileName As String) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.NDPK9AYfWcaS9NDPK9AYfWcaS4phuhtRjTjaz42t05Mk0tTr87NAt05Mk0tTr87A(_handle, OutlineID, FileName)

        End If

    End Function

    ''' <summary>
    ''' Eleven arguments go out here, with the handle first and NewWindow last as a plain Integer
    ''' rather than a Boolean, so any value the caller gives, such as 2, is sent as is.
    ''' </summary>
    Public Function ZWhdR96aiW6B7USfJHNPa34tUDUSfJHNPa34tU6kJq1y9hmG3T6AQFWkqmWmgGlA(ByVal OutlineID As Integer, ByVal FileName As String, ByVal OpenPage As Integer, ByVal Zoom As Integer, ByVal DestType As Integer, ByVal PntLeft As Double, ByVal PntTop As Double, ByVal PntRight As Double, ByVal PntBottom As Double, ByVal NewWindow As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.ch(_handle, OutlineID, FileName, OpenPage, Zoom, DestType, PntLeft, PntTop, PntRight, PntBottom, NewWindow)

        End If

    End Function

    Public Function QFWkqmWmgGl0816z3PZlbsFQgD5208Z8ubjRPa65208Z8ubjRPaAwYpVYa9nWPqA(ByVal OutlineID As Integer, ByVal SetItalic As Integer, ByVal SetBold As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' SetItalic and SetBold are Integers passed straight through; a call with 1 and 0
            ' sends exactly 1 and 0.
            Return Me._functionTable.rFRCGPbUiVoUCL5RZzCght4O64R2aEqQqhhgpP2R2aEqQqhhgpPAjX4bPcFVVGkA(_handle, OutlineID, SetItalic, SetBold)

        End If

    End Function

    Public Function xrBBN8AnFcIX9xrBBN8AnFcIXDFLgXsxkcTbW96KgKcwZZcr9e3AKgKcwZZcr9eA(ByVal OutlineID As Integer, ByVal NewTitle As String) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.frkfaB4WHqVy0frkfaB4WHqVy5aKFAXcoiUSud2egt3NBeisADXAegt3NBeisADA(_handle, OutlineID, NewTitle)

        End If

    End Function

    Public Function o8Xw3LiQvmCjBlVV0TZroXKyADlVV0TZroXKyA6UxAMeLEA1vYGAYIf2Uw2ASWgA(ByVal OutlineID As Integer, ByVal Link As String) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.W7PRszdWuca91RUw5wbnXWBZT5RUw5wbnXWBZT2nwZT2NJj3975ArHnXUb7jTMtA(_handle, OutlineID, Link)

        End If

    End Function

    ''' <summary>
    ''' No outline or object ID is taken, so the three overprint values go with nothing but the
    ''' handle, in the order Stroking, Other, Mode.
    ''' </summary>
    Public Function YIf2Uw2ASWgZCcm9Onknoe5sCDX5oUvKdpwh156X5oUvKdpwh15AhaJo96f0lGmA(ByVal StrokingOverprint As Integer, ByVal OtherOverprint As Integer, ByVal OverprintMode As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.rHnXUb7jTMtA24ljseNrXgKUf584daUyiYvXla284daUyiYvXlaAyZsInmakjWoA(_handle, StrokingOverprint, OtherOverprint, OverprintMode)

        End If

    End Function

    Public Function PE4rXFZxwCdG9PE4rXFZxwCdGEoimDk1Y8qQCX6s1EItFN8SMxoAs1EItFN8SMxA(ByVal NewMode As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.HDeLRtU2x1Cj0HDeLRtU2x1Cj6rh8hghdro0bM2n0QNWHTrRDYGAn0QNWHTrRDYA(_handle, NewMode)

        End If

    End Function

    ''' <summary>
    ''' The colour parts are declared Integer, not Byte, so a value outside 0 to 255, such as 300,
    ''' is not clamped here and reaches the table as 300.
    ''' </summary>
    Public Function mg(ByVal RedByte As Integer, ByVal GreenByte As Integer, ByVal BlueByte As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.RWJ5k3o28C6u1VSwQtHy3ZNsC6VSwQtHy3ZNsC2eJT7C36slMTTAaFsD1gRspZmA(_handle, RedByte, GreenByte, BlueByte)

        End If

    End Function

    Public Function mXxWAKo00qN20mXxWAKo00qN2ENNUEk7HpDSRJ62Krvbj6qd0jcA2Krvbj6qd0jA(ByVal MenuItem As String) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.uWUzwMkk24PW3uWUzwMkk24PW5IMxK89MYFhp82NJ2PAMBZfFI2ANJ2PAMBZfFIA(_handle, MenuItem)

        End If

    End Function

    ''' <summary>
    ''' The box is given as Left, Top, Width and Height rather than the Right and Bottom edges used
    ''' by the outline methods, so a box from 10 to 60 across is passed as Left 10 and Width 50.
    ''' </summary>
    Public Function uBeGgXp1oAHF1y7iLp6g1mBv8Ey7iLp6g1mBv86CcQhGXbqZ9dQAHwZN66mrCMbA(ByVal BoxType As Integer, ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.m9Qlk9ulqqVi4i6DSamllkRec5i6DSamllkRec2Xbe9hZWZY0DFAbvNrp8haEcyA(_handle, BoxType, Left, Top, Width, Height)

        End If

    End Function

    ''' <summary>
    ''' Source must not be Nothing, because its Length is read to size the native buffer.
    ''' </summary>
    Public Function HwZN66mrCMb42rPw5quK2PLxLEQlOQhW92QY6e6QlOQhW92QY6eARDs7aItryXhA(ByVal Source As Byte()) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' Pinning stops the garbage collector from moving the array while its raw address is
            ' used by the copy call below.
            Dim pinnedSource As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(Source, System.Runtime.InteropServices.GCHandleType.Pinned)

            ' The buffer is asked for at exactly Source.Length bytes, so a 1024-byte array gets a
            ' 1024-byte buffer.
            Dim buffer As IntPtr = Me._functionTable.y(_handle, Source.Length)

            ' Copies from the pinned array's address into the new buffer; the same Length is
            ' passed again, so the copy can never be larger than the buffer just requested.
            Me._functionTable.U0iN1SP1KOPM9U0iN1SP1KOPM1fWDjmFhEYNNAAbpqPcTXEvZlIAbpqPcTXEvZlA(_handle, buffer, pinnedSource.AddrOfPinnedObject, Source.Length)

            ' The result is stored before the buffer is released so that the value returned comes
            ' from the call made while the buffer still existed.
            Dim result As Integer = Me._functionTable.bvNrp8haEcyY5ZOVCGZPmRCZB5UkXH58Fmpmg52UkXH58Fmpmg5AkC1dpwxaxMtA(_handle, buffer)

            ' The buffer is released only after the table call has finished with it.
            Me._functionTable.X5n1RKpFhFJ98cbjNg6SSUEVo6Yud3XjcTHRf51Yud3XjcTHRf5AgOsPkXVGVPDA(_handle, buffer)

            ' The pin is freed last; if it were left in place, the array would stay fixed in
            ' memory for as long as the handle lived.
            pinnedSource.Free()

            Return result


        End If

    End Function

    Public Function VZ7DkWjsa4TC3VZ7DkWjsa4TCEf0jZNJY3Nh0q6aMHFDti3OGQ7AaMHFDti3OGQA(ByVal NewPageWidth As Double, ByVal NewPageHeight As Double) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' Width and height are Doubles passed as a pair with no check that either is positive.
            Return Me._functionTable.oYhJhYQbZw116oYhJhYQbZw1151AC1aKTn0YlI25LqkkYenP6NbA5LqkkYenP6NA(_handle, NewPageWidth, NewPageHeight)

        End If

    End Function

    Public Function epacwiNsbrMO4j9SgnHDtzSqhEj9SgnHDtzSqh6ReP0U4w4Q1iKAAbc4dIm4OcWA(ByVal NewPageLayout As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.xoM3MLTbd4PE7x8z8CvIcyHj75x8z8CvIcyHj72FdWVwkxQmGInAKapBnKqQcTvA(_handle, NewPageLayout)

        End If

    End Function

    Public Function Abc4dIm4OcWE5rS6SU4Vt9CvsEvOm6JhfuanCB6vOm6JhfuanCBA8FGUwUS5mNbA(ByVal NewPageMode As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.KapBnKqQcTv38oRgXU6PcCSeL5kNgceKaAcAbe2kNgceKaAcAbeAUEpwT6XoQcyA(_handle, NewPageMode)

        End If

    End Function

    Public Function ECuYt3G5oxYk6ECuYt3G5oxYkEu2RtAUzucY6N6pAuaX3pv86sHApAuaX3pv86sA(ByVal PaperName As String) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.YBX0JjLonB6B9YBX0JjLonB6B5b1yMwWuAbngp2XzA2s5u0BMT6AXzA2s5u0BMTA(_handle, PaperName)

        End If

    End Function

    ''' <summary>
    ''' This is the only method here that takes no arguments; the table member receives the handle
    ''' alone.
    ''' </summary>
    Public Function NUbJasS6M5Tv7SolzRTc6lImDESolzRTc6lImD6hHlLpGVvxHQUAddcPzTKwdTRA() As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.hTqOcWApNx1NBmQ9UX5XpnXQg5mQ9UX5XpnXQg2cGhoaua0y6NJA2cKWPVO1ciqA(_handle)

        End If

    End Function

    Public Function ddcPzTKwdTRm8b4tm5Gw7RSqPEgRSSRrs7L0HK6gRSSRrs7L0HKAUtvBhfNwYdWA(ByVal CS As Integer, ByVal Isolate As Integer, ByVal Knockout As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' CS, Isolate and Knockout are sent to ci as three separate Integers in that order,
            ' with no mapping applied.
            Return Me._functionTable.ci(_handle, CS, Isolate, Knockout)


        End If

    End Function

    Public Function sGZld0V9rj0ICK634eSbygImaEO3i9n0Rz5sMr6O3i9n0Rz5sMrAkYDWJppBJURA(ByVal NewPrecision As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.aFsD1gRspZmm2e6dZmUg3eYQP6j2jFd2W476RJ2j2jFd2W476RJARYnceUltKjqA(_handle, NewPrecision)

        End If

    End Function

    ''' <summary>
    ''' This runs the same pin, allocate, copy, call, release and unpin sequence as the earlier byte
    ''' array method; only the member applied to the buffer differs, here cj.
    ''' </summary>
    Public Function gsrC8RyBi2iP0gsrC8RyBi2iPFYLNYsD4zu1H26dhxdkRSAhDwLAdhxdkRSAhDwA(ByVal Source As Byte()) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Dim pinnedSource As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(Source, System.Runtime.InteropServices.GCHandleType.Pinned)

            Dim buffer As IntPtr = Me._functionTable.y(_handle, Source.Length)

            Me._functionTable.U0iN1SP1KOPM9U0iN1SP1KOPM1fWDjmFhEYNNAAbpqPcTXEvZlIAbpqPcTXEvZlA(_handle, buffer, pinnedSource.AddrOfPinnedObject, Source.Length)

            Dim result As Integer = Me._functionTable.cj(_handle, buffer)

            Me._functionTable.X5n1RKpFhFJ98cbjNg6SSUEVo6Yud3XjcTHRf51Yud3XjcTHRf5AgOsPkXVGVPDA(_handle, buffer)

            pinnedSource.Free()

            Return result


        End If

    End Function

    Public Function X8YxXDfCUCdc1SVQ1hoUCIOctFSVQ1hoUCIOct6mxhNPcnAVNxYApIf3FCw0ta5A(ByVal NewCropType As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.ck(_handle, NewCropType)

        End If

    End Function

    Public Function pIf3FCw0ta5T23nqPzA7DtZh5F75VVpCODV6SO675VVpCODV6SOAybypRAi03j0A(ByVal NewErasePage As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.pHHYhqr6uQgI5NmbtPeDvrOsZ6S4RaFE2vUy1q2S4RaFE2vUy1qAhaRJy1n65amA(_handle, NewErasePage)

        End If

    End Function

    ''' <summary>
    ''' The offsets are Integers, unlike the Double coordinates elsewhere in this class, so
    ''' fractional offsets cannot be passed through this method.
    ''' </summary>
    Public Function vX1XbcY1UInw3vX1XbcY1UInwFHOoFXOkEgtMb6LKBwMctEuUrVALKBwMctEuUrA(ByVal NewOffsetX As Integer, ByVal NewOffsetY As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.dWbzoEc7V7NO6dWbzoEc7V7NO6bN5LR1fwi6R12gJlPbeowsJjKAgJlPbeowsJjA(_handle, NewOffsetX, NewOffsetY)

        End If

    End Function

    Public Function nCgHtOC1j2i74j7LMvz022eXRFj7LMvz022eXR6VAWi1nlFFEw3AawWOUNbFfoBA(ByVal OptionID As Integer, ByVal NewValue As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' OptionID selects what NewValue applies to; both go through as a pair, and an unknown
            ' ID gets whatever result the table member gives.
            Return Me._functionTable.UBFmWRH7hIHb7O6tSL0584Vvt6O6tSL0584Vvt2ocPBuRpxHUdYAsvvrv0gxh1bA(_handle, OptionID, NewValue)

        End If

    End Function

    Public Function awWOUNbFfoBz5aR06d9g2rPceFVlfoTNq3kyXY6VlfoTNq3kyXYAjE98QBFGXa5A(ByVal NewScale As Double) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.svvrv0gxh1bS86PaD1oc8sex46BlmHVPm9iD6N2BlmHVPm9iD6NAxDkecCKyWohA(_handle, NewScale)

        End If

    End Function

    ''' <summary>
    ''' This has the same shape as the method above, taking one Double, but it forwards to a
    ''' different table member, so the two are not interchangeable.
    ''' </summary>
    Public Function nZoEwm4GE8rU6nZoEwm4GE8rUF01Ka8aQ3S7S664MyGc9e4qKn0A4MyGc9e4qKnA(ByVal NewScale As Double) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.sZdKTP8yGOTv9sZdKTP8yGOTv6K0s2QDs9Ty0a2PMTlxQjBrZQUAPMTlxQjBrZQA(_handle, NewScale)

        End If

    End Function

    ''' <summary>
    ''' SignProcessID is forwarded without any check here; every signing method below takes the same
    ''' ID as its first argument, so the caller must use one consistent value across them.
    ''' </summary>
    Public Function vqVcjadHwJng7y9qhZ9QHYVSaFy9qhZ9QHYVSa6Efe0hxI40UrEAJbi5qZ75R2GA(ByVal SignProcessID As Integer, ByVal SignatureFieldName As String) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.kpw47cYzu8M6Bg939NCjzXkqR6g939NCjzXkqR2ZenWjcNB2Ki3AdbDCZCDCStWA(_handle, SignProcessID, SignatureFieldName)

        End If

    End Function

    Public Function Jbi5qZ75R2GX8pTQSFLrIdfX9FmOY74ZhIxEc36mOY74ZhIxEc3ATGxUpLa5moBA(ByVal SignProcessID As Integer, ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' The signature rectangle, like the box method above, is given by Left, Top, Width and
            ' Height rather than by the opposite corner.
            Return Me._functionTable.dbDCZCDCStWyCXSeYizwAfVwd6SONdrbmAw3CX2SONdrbmAw3CXAmFUxFNVCk2cA(_handle, SignProcessID, Left, Top, Width, Height)

        End If

    End Function

    Public Function XCNZgwk6AOwA9XCNZgwk6AOwAFd3rtblLJCzXG6Y07blKBJcaiZAY07blKBJcaiA(ByVal SignProcessID As Integer, ByVal ImageFileName As String, ByVal Options As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' Options is an Integer forwarded as given alongside the image file name; no flag
            ' values are checked here.
            Return Me._functionTable.qCY14bfD1FYT0qCY14bfD1FYT7322NoNR0EE5527Ai3fyG0ePsAA7Ai3fyG0ePsA(_handle, SignProcessID, ImageFileName, Options)

        End If

    End Function

    '设置签章页面
    Public Function gVjKL7u6o9rCBkpIACLl7nkA6FkpIACLl7nkA66OIZMv7XKaKnmA1eTRmkhKBuLA(ByVal SignProcessID As Integer, ByVal SignaturePage As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' The page number is an Integer sent after the sign process ID, with no range check
            ' against the document's page count.
            Return Me._functionTable.yUCPcnzDpOSg1voqVlMoElbma7voqVlMoElbma2HHMpL9S1ZaQDAMdyXBNc1D8RA(_handle, SignProcessID, SignaturePage)

        End If

    End Function

    '设置签名原因、定位、联系方式等信息
    Public Function mh(ByVal SignProcessID As Integer, ByVal Reason As String, ByVal Location As String, ByVal ContactInfo As String) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' The three text values go in the order Reason, Location, ContactInfo; since all are
            ' strings, swapping two arguments would compile but send the wrong text.
            Return Me._functionTable.MdyXBNc1D8RW2n4XFu9VEPkq87jRowmmJFoJH22jRowmmJFoJH2AWthHVZw2yuWA(_handle, SignProcessID, Reason, Location, ContactInfo)

        End If

    End Function

    Public Function PXSfNJTMaPwL1UUuKYWIMyc4fGUUuKYWIMyc4f6gKb3ZJy9oaiIAbHllOuqBP8SA(ByVal SignProcessID As Integer, ByVal PFXFileName As String, ByVal PFXPassword As String) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' The file name and password are forwarded as given; this method neither opens the
            ' file nor checks the password.
            Return Me._functionTable.jWz6xxY3cFYC4QT0orYM3zph57QT0orYM3zph520Jp8OLtGnRslA4G9EZYvHNA0A(_handle, SignProcessID, PFXFileName, PFXPassword)

        End If

    End Function

    Public Function GFmsI6QLbFx80GFmsI6QLbFx8GsjHExuT8OEcQ6o2vIrWe9NRd4Ao2vIrWe9NRdA(ByVal SignProcessID As Integer, ByVal SignatureLength As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' SignatureLength is passed as a plain Integer; a zero or negative length is not
            ' rejected here.
            Return Me._functionTable.aEgMf8s2aVdc3aEgMf8s2aVdc7aipiSZOFA4CF2V1WOI8ZGOfxZAV1WOI8ZGOfxA(_handle, SignProcessID, SignatureLength)

        End If

    End Function

    Public Function bHllOuqBP8SC2d7l5qiPN8lAqGi4b9yIbNZKn76i4b9yIbNZKn7ASZuX44WBlvLA(ByVal SignProcessID As Integer, ByVal SubFilter As Integer) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            Return Me._functionTable.cl(_handle, SignProcessID, SubFilter)


        End If

    End Function

    '设置表格的边框色
    Public Function ctRCSILCpVrh3ctRCSILCpVrhGqMvZf4uOd4hK6ui4dWhtO7gXEAui4dWhtO7gXA(ByVal TableID As Integer, ByVal BorderIndex As Integer, ByVal Red As Double, ByVal Green As Double, ByVal Blue As Double) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' The colour parts are Doubles here, unlike the Integer parts of mg, and BorderIndex
            ' chooses the border they apply to.
            Return Me._functionTable.JsVhxKRIQLi76JsVhxKRIQLi77pLA036p5cKHn2lhf5SKy59Xw4Alhf5SKy59XwA(_handle, TableID, BorderIndex, Red, Green, Blue)

        End If

    End Function

    Public Function mi(ByVal TableID As Integer, ByVal BorderIndex As Integer, ByVal C As Double, ByVal M As Double, ByVal Y As Double, ByVal K As Double) As Integer

        If Me._functionTable Is Nothing Then

            Return 0

        Else

            ' This takes the same TableID and BorderIndex as the RGB border method above but four
            ' colour parts, C, M, Y and K, so it makes one argument more for the table member.
            Return Me._functionTable.T88Sf64IMVdL7XVQ7VjSJm3ce7XVQ7VjSJm3ce2dxJUmXe6xgxHAYIxZu5U6dF5A(_handle, TableID, BorderIndex, C, M, Y, K)

        End If

    End Function

End Class
