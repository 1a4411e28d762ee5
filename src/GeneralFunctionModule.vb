Imports System.IO
Imports System.Text
Imports ADSecurityAssessmentAndAudit.InsertRecords
Imports FontAwesome.Sharp
Imports Standard.Licensing
Imports Standard.Licensing.Validation
Imports System.Security.Cryptography

Module GeneralFunctionModule

    ''' <summary>
    ''' Builds the image list for the tree view. The order of the Add calls fixes each icon's index,
    ''' from 0 (Sitemap) to 6 (LayerGroup), so nodes refer to icons by that position, and inserting
    ''' or reordering an icon shifts every later index.
    ''' </summary>
    Public Function GetTvImageList() As ImageList
        Dim imgListTreeView As ImageList = Nothing

        Try
            imgListTreeView = New ImageList With {
            .ColorDepth = ColorDepth.Depth32Bit,
            .ImageSize = New Size(22, 22)}

            ' Glyphs are rendered at 256 pixels and the ImageList scales them down to its 22 by 22
            ' size; all of them are drawn in white.
            Dim intIconSize As Integer = 256

            imgListTreeView.Images.Add(FormsIconHelper.ToBitmap(IconChar.Sitemap, intIconSize, intIconSize, Color.White))
            imgListTreeView.Images.Add(FormsIconHelper.ToBitmap(IconChar.Desktop, intIconSize, intIconSize, Color.White))
            imgListTreeView.Images.Add(FormsIconHelper.ToBitmap(IconChar.Users, intIconSize, intIconSize, Color.White))
            ' Folder is the one icon drawn from the Regular icon font, through the overload that
            ' takes an IconFont and a single size in place of a width and a height.
            imgListTreeView.Images.Add(FormsIconHelper.ToBitmap(IconChar.Folder, IconFont.Regular, intIconSize, Color.White))
            imgListTreeView.Images.Add(FormsIconHelper.ToBitmap(IconChar.UserLarge, intIconSize, intIconSize, Color.White))
            imgListTreeView.Images.Add(FormsIconHelper.ToBitmap(IconChar.Box, intIconSize, intIconSize, Color.White))
            imgListTreeView.Images.Add(FormsIconHelper.ToBitmap(IconChar.LayerGroup, intIconSize, intIconSize, Color.White))

        Catch ex As Exception
            ' On failure the list is returned with whatever icons were added so far, or Nothing if
            ' the ImageList itself could not be made.
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
        End Try

        Return imgListTreeView
    End Function


    ''' <summary>
    ''' Parses any value through its ToString and returns it in the sortable "u" layout (yyyy-MM-dd
    ''' HH:mm:ssZ). The string "0" stands for no usable date, both for unparsable input and for
    ''' years up to 1700.
    ''' </summary>
    Public Function ConvertValueToUniversalDateTime(objDate As Object) As String
        Dim strDate As String = "0"
        Dim dtDate As Date

        Try

            ' Parsing follows the current culture, so a day/month string read on a month/day
            ' machine gives a different date or fails. A Nothing argument throws here and also
            ' ends as "0".
            dtDate = DateTime.Parse(objDate.ToString)

            ' A value that falls in daylight saving time is passed through ToLocalTime before
            ' formatting; any other value is formatted as parsed.
            If dtDate.IsDaylightSavingTime Then
                dtDate = dtDate.ToLocalTime
            End If

            ' Years of 1700 or earlier are treated as empty: a zero AD file time becomes year
            ' 1601, and ConvertADPropertyToDate's 1601 fallback also lands here, so both come back
            ' as "0".
            If dtDate.Year > 1700 Then

                ' The "u" format writes the value as it is, with a trailing Z; it does not shift
                ' the value to UTC, so the string keeps whatever clock the value was in.
                strDate = dtDate.ToString("u")
            Else
                strDate = "0"
            End If

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
            strDate = "0"
        End Try

        Return strDate
    End Function

    ''' <summary>
    ''' Turns an AD large-integer property into a "u" date string. A non-zero longInterval is added
    ''' to the raw file time in 100-nanosecond ticks before conversion, so an interval of
    ''' 864000000000 moves the result one day later.
    ''' </summary>
    Public Function ConvertValueToUniversalDateTime(comobjDate As Object, longInterval As Long) As String
        Dim strDate As String = "0"
        Dim dtDate As Date

        Try
            If (longInterval = 0) Then
                ' With no interval the property goes through ConvertADPropertyToDate, which
                ' returns its 1601 fallback for zero or missing values, so the year test below
                ' turns them into "0".
                dtDate = ConvertADPropertyToDate(comobjDate)
            Else
                ' Here the raw value is used directly. A zero property plus a small interval still
                ' lands near 1601 and ends as "0", and a sum outside the file-time range throws
                ' and is returned as "0".
                dtDate = DateTime.FromFileTime(ConvertADPropertyToLong(comobjDate) + longInterval)
            End If


            If dtDate.IsDaylightSavingTime Then
                dtDate = dtDate.ToLocalTime
            End If

            If dtDate.Year > 1700 Then

                strDate = dtDate.ToString("u")
            Else
                strDate = "0"
            End If


        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
            strDate = "0"
        End Try

        Return strDate
    End Function

    ''' <summary>
    ''' String overload with the same parse, daylight-saving and 1700 rules as the Object overload;
    ''' an empty or unparsable string is logged and returns "0".
    ''' </summary>
    Public Function ConvertValueToUniversalDateTime(strDate As String) As String
        Dim dtDate As Date
        Dim strUniversalDate As String = "0"

        Try
            dtDate = DateTime.Parse(strDate)

            If dtDate.IsDaylightSavingTime Then
                dtDate = dtDate.ToLocalTime
            End If

            If dtDate.Year > 1700 Then

                strUniversalDate = dtDate.ToString("u")
            Else
                strUniversalDate = "0"
            End If

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
            strUniversalDate = "0"
        End Try

        Return strUniversalDate
    End Function

    ''' <summary>
    ''' Reformats a parsed date string straight into the "u" layout, with no year floor and no
    ''' daylight-saving step. On failure it returns an empty string, not the "0" that the
    ''' ConvertValueToUniversalDateTime overloads return.
    ''' </summary>
    Public Function ConvertMachineDateTimeToUniversalDateTime(strDate As String) As String
        Dim strUniversalDateTime As String = ""

        Try

            strUniversalDateTime = DateTime.Parse(strDate).ToString("u")
        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
            strUniversalDateTime = ""
        End Try

        Return strUniversalDateTime
    End Function

    ''' <summary>
    ''' Rearranges a fixed-position DD/MM/YYYY string: characters 6-9 become the year, 3-4 the month
    ''' and 0-1 the day, and anything from position 10 on (such as a time) is kept, so "DD/MM/YYYY
    ''' hh:mm" becomes "YYYY/MM/DD hh:mm".
    ''' </summary>
    Public Function ConvertSTRDateToYYYYMMDD(StrDate As String) As String
        Dim strReturn As String = ""

        Try
            ' Only positions are used and separators are not checked. A string shorter than ten
            ' characters throws at this first Substring, is logged, and yields an empty string.
            strReturn = StrDate.Substring(6, 4) & "/"
            strReturn &= StrDate.Substring(3, 2) & "/"
            strReturn &= StrDate.Substring(0, 2)
            strReturn &= StrDate.Substring(10)
        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Date conversion that reads HighPart and LowPart from the COM large integer by late binding.
    ''' It keeps the fixed 1601 fallback for Nothing and for parts that meet the -1 checks below.
    ''' </summary>
    Public Function ConvertADPropertyToDateOldAndInacurate(DateProperty As Object) As Date
        Dim ad_Ticks As Long

        Dim ad_date As Date = Nothing

        Try
            ' The fallback is parsed from a string under the current culture before any AD value
            ' is read, so it is also what an exception returns.
            ad_date = CType("01/01/1601 08:00:00", Date)

            If Not IsNothing(DateProperty) Then
                Dim Value = DateProperty.GetType.InvokeMember("LowPart", Reflection.BindingFlags.GetProperty, Nothing, DateProperty, Nothing)
                Dim High = DateProperty.GetType.InvokeMember("HighPart", Reflection.BindingFlags.GetProperty, Nothing, DateProperty, Nothing)
                ' The parts are joined by shifting High up 32 bits and adding the signed LowPart,
                ' so High 1 with LowPart -1 gives 4294967296 - 1 = 4294967295.
                ad_Ticks = (Convert.ToInt64(High) << 32) + Convert.ToInt64(Value)

                If ((Not ((Convert.ToInt64(High) << 32) = -1)) And (Not (Convert.ToInt64(Value) = -1))) Then
                    ad_date = Date.FromFileTime(ad_Ticks)
                End If
            End If

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)

        End Try

        Return ad_date
    End Function

    ''' <summary>
    ''' Converts an AD large-integer property to a local Date through ConvertADPropertyToLong.
    ''' Nothing, zero and negative tick counts all keep the 1601 fallback, which the callers' year
    ''' &gt; 1700 test then reports as "0".
    ''' </summary>
    Public Function ConvertADPropertyToDate(DateProperty As Object) As Date
        Dim ad_Ticks As Long
        Dim ad_date As Date = Nothing

        Try

            ad_date = CType("01/01/1601 08:00:00", Date)
            ad_Ticks = ConvertADPropertyToLong(DateProperty)

            ' Only positive counts reach FromFileTime; a count beyond the file-time range still
            ' throws, is logged, and returns the fallback.
            If ad_Ticks > 0 Then
                ad_date = Date.FromFileTime(ad_Ticks)
            End If

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
        End Try


        Return ad_date
    End Function

    ''' <summary>
    ''' Long conversion in which a LowPart at the Integer minimum is first raised by one so that
    ''' Math.Abs cannot overflow. The absolute value is then ORed under High shifted up 32 bits, so
    ''' High 1 with LowPart -1 gives 4294967296 Or 1 = 4294967297. A Nothing argument throws on
    ''' GetType, is logged, and returns 0.
    ''' </summary>
    Public Function ConvertADPropertyToLongOldAndInacurate(objProperty As Object) As Long
        Dim ADProperty As Long = 0

        Try
            Dim objInterop As Type = objProperty.[GetType]()
            Dim high As Integer = Convert.ToInt32(objInterop.InvokeMember("HighPart", Reflection.BindingFlags.[GetProperty], Nothing, objProperty, Nothing))
            Dim low As Integer = Convert.ToInt32(objInterop.InvokeMember("LowPart", Reflection.BindingFlags.[GetProperty], Nothing, objProperty, Nothing))
            If low = -2147483648 Then
                low = low + 1
            End If
            ADProperty = Convert.ToInt64(high) << 32 Or Math.Abs(low)

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
            Return (0)
        End Try

        Return ADProperty
    End Function

    ''' <summary>
    ''' Joins a COM large integer's HighPart and LowPart, read through late-bound property calls,
    ''' into one 64-bit value. Nothing returns 0 without logging; an object lacking those members
    ''' throws, is logged, and also returns 0.
    ''' </summary>
    Public Function ConvertADPropertyToLong(objDateProperty As Object, Optional strPropertyName As String = "") As Long
        Dim Value As Object
        Dim High As Object
        Dim longValue As Long = 0

        Try
            If Not IsNothing(objDateProperty) Then
                    Dim objInterop As Type = objDateProperty.[GetType]()
                    ' Worked case: High 1 with LowPart -1 gives 4294967296 Or 4294967295 =
                    ' 8589934591, the same as reading the two halves as one unsigned 64-bit pair.
                    High = objInterop.InvokeMember("HighPart", Reflection.BindingFlags.[GetProperty], Nothing, objDateProperty, Nothing)
                    Value = objInterop.InvokeMember("LowPart", Reflection.BindingFlags.[GetProperty], Nothing, objDateProperty, Nothing)

                    ' LowPart is signed, so only its 32 bits are joined below High, for every
                    ' value (as unsigned: a negative LowPart would otherwise take 2^32 off).
                    longValue = (CLng(High) << 32) Or (CLng(Value) And &HFFFFFFFFL)
            End If

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
        End Try

        Return longValue
    End Function
    ''' <summary>
    ''' Returns the MD5 digest of the string's UTF-8 bytes as 32 uppercase hex characters, two per
    ''' byte from the X2 format. The ByRef argument is only read; on failure the empty string is
    ''' returned.
    ''' </summary>
    Public Function GetMD5Hash(ByRef strStringToHash As String) As String
        Dim strMD5Hash As String = ""
        Dim strResultList As String = ""
        Dim resultByteList() As Byte
        Try
            resultByteList = MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(strStringToHash))

            strResultList = ""
            For Each byteItem In resultByteList
                strResultList &= byteItem.ToString("X2")
            Next

            strMD5Hash = strResultList

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
        End Try

        Return strMD5Hash
    End Function

    ''' <summary>
    ''' Reads the machine's ActiveTimeBias from the TimeZoneInformation registry key and converts it
    ''' from minutes to seconds, so a bias of -120 returns -7200. If the key cannot be opened or
    ''' reading throws, 0 is returned.
    ''' </summary>
    Public Function GetMachineActiveTimeBias() As Long
        Dim longActiveTimeBias As Long = 0

        Try
            Dim strWhere As String = "System\\CurrentControlSet\\Control\\TimeZoneInformation"

            Dim key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strWhere, False)

            If key IsNot Nothing Then
                ' A missing value defaults to 0; the stored number is converted to Long before it
                ' is multiplied.
                longActiveTimeBias = CType(key.GetValue("ActiveTimeBias", 0), Long)
                longActiveTimeBias *= 60S
                key.Close()
            End If


        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
        End Try

        Return longActiveTimeBias
    End Function

    ''' <summary>
    ''' Maps an index to a label that begins with the index itself, so 5 gives "5 - Windows Server
    ''' 2012". Any value outside 0 to 7 gets the Unknown label with its number, so the result always
    ''' holds the number and a label.
    ''' </summary>
    Public Function GetWindowsServerVersion(intWSIndex As Integer) As String

        Dim strWSVersion As String = ""

        Try

            Select Case intWSIndex

                Case 0
                    strWSVersion = intWSIndex.ToString & " - Windows 2000"
                Case 1
                    strWSVersion = intWSIndex.ToString & " - Windows Server 2003 Interim (Mixed Domains)"
                Case 2
                    strWSVersion = intWSIndex.ToString & " - Windows Server 2003"
                Case 3
                    strWSVersion = intWSIndex.ToString & " - Windows Server 2008"
                Case 4
                    strWSVersion = intWSIndex.ToString & " - Windows Server 2008 R2"
                Case 5
                    strWSVersion = intWSIndex.ToString & " - Windows Server 2012"
                Case 6
                    strWSVersion = intWSIndex.ToString & " - Windows Server 2012 R2"
                Case 7
                    strWSVersion = intWSIndex.ToString & " - Windows Server 2016"

                Case Else
                    strWSVersion = intWSIndex.ToString & " - Unknown Windows Server Version"

            End Select

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
        End Try

        'Return value
        Return strWSVersion
    End Function

    ''' <summary>
    ''' Converts an interval string counted in 100-nanosecond units into whole days, hours, minutes
    ''' or seconds, chosen by the exact strTimeMesure text. Any other unit text, or a blank string,
    ''' returns 0.
    ''' </summary>
    Public Function GetTimeFromNano(strNanos As String, strTimeMesure As String) As Integer
        Dim intReturnTime As ULong = 0
        Dim ulTotalNanoSeconds As ULong = 0
        Dim ulTotalSeconds As ULong = 0
        Dim ulTotalMinutes As ULong = 0
        Dim ulTotalHours As ULong = 0
        Dim ulTotalDays As ULong = 0

        Try
            If strNanos.Trim().Length > 0 Then

                ' A leading minus is dropped so only the magnitude is converted; any other
                ' non-digit text throws in ToUInt64, and the function returns 0.
                If (strNanos.Trim().Substring(0, 1) = "-") Then
                    ulTotalNanoSeconds = Convert.ToUInt64(strNanos.Trim().Substring(1))
                Else
                    ulTotalNanoSeconds = Convert.ToUInt64(strNanos.Trim())
                End If

                ' Each / is floating-point division and each CType back to ULong rounds to
                ' nearest, with ties to even, so a step can round up. For example, 864000000000
                ' units × 100 = 86400000000000 ns → 86400 s → 1440 min → 24 h → 1 day, while 5400
                ' s gives 90 min, and 1.5 h becomes 2 h. Inputs large enough for the × 100 to
                ' overflow throw and return 0.
                ulTotalSeconds = CType(CType(CType(CType(ulTotalNanoSeconds * 100, ULong) / 1000, ULong) / 1000, ULong) / 1000, ULong)
                ulTotalMinutes = CType(ulTotalSeconds / 60, ULong)
                ulTotalHours = CType(ulTotalMinutes / 60, ULong)
                ulTotalDays = CType(ulTotalHours / 24, ULong)


                ' Unit names are matched case-sensitively, so "days" returns 0.
                Select Case strTimeMesure
                    Case "Days"
                        intReturnTime = ulTotalDays
                    Case "Hours"
                        intReturnTime = ulTotalHours
                    Case "Minutes"
                        intReturnTime = ulTotalMinutes
                    Case "Seconds"
                        intReturnTime = ulTotalSeconds

                End Select

            End If

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
        End Try
        Return intReturnTime
    End Function

    ''' <summary>
    ''' Turns a string of hex digit pairs into bytes, so "0AFF" gives {10, 255}. The array is sized
    ''' from half the length before the loop, so if a pair fails to parse, the error is logged and
    ''' the bytes converted so far come back with the rest left at 0.
    ''' </summary>
    Public Function HexToBin(s As String) As Byte()

        Dim byteReturn(CInt(s.Length / 2) - 1) As Byte
        Dim i As Integer
        Dim intNumber As Integer

        Try
            ' Step 2 reads one pair per pass, and i counts output bytes, so i is always Idx / 2.
            For Idx As Integer = 0 To s.Length - 1 Step 2
                intNumber = Convert.ToInt32(s.Substring(Idx, 2), 16)
                byteReturn(i) = Convert.ToByte(intNumber)
                i += 1
            Next
        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
        End Try
        Return byteReturn
    End Function

    ''' <summary>
    ''' Turns the pixel width of the rendered text into a column width in character units plus
    ''' padding. For a 70-pixel measure, (70 / 7 × 256 − 18.2857) / 256 ≈ 9.93; adding 0.5 gives
    ''' 10.43, or adding 2.5 gives 12.43 when boolWFilter is set. The sum is rounded as a Decimal to
    ''' two places.
    ''' </summary>
    Public Function GetColumnWidth(strFontName As String, intFontSize As Integer, strTextToMeasure As String, boolWFilter As Boolean) As Double
        Dim clSizeToMeasureText As Size
        Dim dbSizeReturn As Double

        Try
            clSizeToMeasureText = TextRenderer.MeasureText(strTextToMeasure, New Font(strFontName, intFontSize))

            dbSizeReturn = ((clSizeToMeasureText.Width / 7 * 256) - 18.285714285714285) / 256


            If boolWFilter Then
                dbSizeReturn = Decimal.Round(CDec(dbSizeReturn) + CDec(2.5), 2)
            Else
                dbSizeReturn = Decimal.Round(CDec(dbSizeReturn) + CDec(0.5), 2)
            End If

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
        End Try

        'Return
        Return dbSizeReturn

    End Function

    ''' <summary>
    ''' Returns the raw pixel width of the text as measured with the given font, with no padding and
    ''' no unit conversion, unlike GetColumnWidth.
    ''' </summary>
    Public Function GetListViewColumnWidth(strFontName As String, intFontSize As Single, strTextToMeasure As String) As Double
        Dim clSizeToMeasureText As Size
        Dim dbSizeReturn As Double

        Try
            ' Spaces are measured as digits (the same width in the monospaced grid font): Mono's
            ' MeasureText leaves trailing spaces out, so a run of spaces measured almost nothing.
            clSizeToMeasureText = TextRenderer.MeasureText(strTextToMeasure.Replace(" ", "0"), New Font(strFontName, intFontSize))

            dbSizeReturn = clSizeToMeasureText.Width

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
        End Try

        'Return
        Return dbSizeReturn

    End Function

    ''' <summary>
    ''' Draws a font glyph into a square bitmap whose side is the glyph's measured width, with the
    ''' font size taken in pixels; the background stays transparent because only the glyph is
    ''' painted.
    ''' </summary>
    Public Function GenerateBitMapFromFontGlyph(chrFontGlyph As String, strFontName As String, intFontSize As Integer, clrFontColorRGB As Color) As Bitmap
        Dim newFont As Font
        Dim objBmpImage As Bitmap = Nothing

        Try


            newFont = New Font(strFontName, intFontSize, FontStyle.Regular, GraphicsUnit.Pixel)

            ' A 1×1 bitmap supplies a Graphics only for measuring, because MeasureString needs a
            ' surface; it is then replaced by a scaled copy at the measured size.
            objBmpImage = New Bitmap(1, 1)

            Dim intWidth As Integer = CInt(Graphics.FromImage(objBmpImage).MeasureString(chrFontGlyph, newFont).Width)
            ' Height is set equal to the width, which makes the image square.
            Dim intHeight As Integer = intWidth

            objBmpImage = New Bitmap(objBmpImage, New Size(intWidth, intHeight))

            Dim space As Graphics = Graphics.FromImage(objBmpImage)

            space.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            space.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

            space.DrawString(chrFontGlyph, newFont, New SolidBrush(clrFontColorRGB), 0, 0)

            space.Flush()
            space.Dispose()

        Catch ex As Exception
            ' If anything fails after the first bitmap is made, that 1×1 or unfinished image is
            ' returned rather than Nothing.
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
        End Try

        'Return
        Return objBmpImage

    End Function

    ''' <summary>
    ''' Returns the part of a SID string before its fourth dash, walking it one character at a time.
    ''' For "S-1-5-21-A-B-C-R" the dashes sit at positions 1, 3, 5 and 8, so the result is
    ''' "S-1-5-21". A string with fewer than four dashes comes back whole, an empty string gives an
    ''' empty result, and Nothing throws, is logged, and gives "".
    ''' </summary>
    Public Function GetSIDFromObjectSID(strObjectSID As String) As String
        Dim strSID As String = ""
        Dim intCount As Integer = 0
        Dim intIdx As Integer = 0

        Try
            Do Until intIdx >= strObjectSID.Length
                If strObjectSID.Substring(intIdx, 1) = "-" Then
                    intCount = intCount + 1
                End If

                ' The count is tested after each character, so the fourth dash ends the loop at
                ' its own index and Substring stops just before it.
                If intCount = 4 Then
                    strSID = strObjectSID.Substring(0, intIdx)
                    Exit Do
                End If

                intIdx = intIdx + 1
            Loop

            If intCount < 4 Then
                strSID = strObjectSID
            End If

            Return strSID

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)

        End Try

        Return strSID
    End Function

    ''' <summary>
    ''' Returns the text after the last dash only when the SID has at least four dashes, that is,
    ''' when GetSIDFromObjectSID shortens it. "S-1-5-21-A-B-C-R" gives "R", while "S-1-5-32", with
    ''' three dashes, gives an empty string.
    ''' </summary>
    Public Function GetRIDFromObjectSID(strObjectSID As String) As String
        Dim strObjectRID As String = ""

        Try

            If strObjectSID.Length > 0 Then
                If strObjectSID <> GetSIDFromObjectSID(strObjectSID) Then
                    strObjectRID = strObjectSID.Split("-").Last
                End If
            End If

            Return strObjectRID

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)

        End Try

        Return strObjectRID
    End Function


    ''' <summary>
    ''' Picks the later of two formatted log-on strings. "0" and the empty string count as absent,
    ''' and when both are absent the result is "0". GetFailedLogOnInformation calls it with each
    ''' user's LASTLOGON and LASTLOGONTIMESTAMP.
    ''' </summary>
    Public Function GetLastLogOn(strLASTLOGON As String, strLASTLOGONTIMESTAMP As String) As String
        Dim strLastLogOnResult As String = "0"
        Dim bLASTLOGON As Boolean = True
        Dim bLASTLOGONTIMESTAMP As Boolean = True
        Try



            If (strLASTLOGON = "0") Or (strLASTLOGON = "") Then bLASTLOGON = False
            If (strLASTLOGONTIMESTAMP = "0") Or (strLASTLOGONTIMESTAMP = "") Then bLASTLOGONTIMESTAMP = False

            If (bLASTLOGON And bLASTLOGONTIMESTAMP) Then
                ' Both strings are parsed with Convert.ToDateTime under the current culture. If
                ' either fails to parse, the error is logged and "0" is returned even though a
                ' value was present. Equal times choose the timestamp.
                If (Convert.ToDateTime(strLASTLOGON) > Convert.ToDateTime(strLASTLOGONTIMESTAMP)) Then
                    strLastLogOnResult = strLASTLOGON
                Else
                    strLastLogOnResult = strLASTLOGONTIMESTAMP
                End If
            Else
                If (bLASTLOGON) Then
                    strLastLogOnResult = strLASTLOGON
                Else
                    If (bLASTLOGONTIMESTAMP) Then
                        strLastLogOnResult = strLASTLOGONTIMESTAMP
                    Else
                        strLastLogOnResult = "0"
                    End If
                End If

            End If


        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
        Return strLastLogOnResult
    End Function
    ''' <summary>
    ''' Groups every user in the current inventory that has a recorded bad-password time into year,
    ''' month, day and hour buckets. Each bucket counts accounts and sums bad-password counts, and
    ''' the buckets are returned sorted, with overall totals.
    ''' </summary>
    Public Function GetFailedLogOnInformation() As ClassAllFailedLogOnInformation
        '-----------------------------------------------------
        'Lists that will store all te information
        '-----------------------------------------------------
        Dim lstClFailedLogOnByYear As New List(Of ClassFailedLogOnByYear)
        Dim lstClFailedLogOnByYearMonth As New List(Of ClassFailedLogOnByYearMonth)
        Dim lstClFailedLogOnByYearMonthDay As New List(Of ClassFailedLogOnByYearMonthDay)
        Dim lstClFailedLogOnByYearMonthDayHour As New List(Of ClassFailedLogOnByYearMonthDayHour)
        Dim lstClFailedLogOnUserInformation As New List(Of ClassFailedLogOnUserInformation)
        Dim clAllFailedLogOnInformation As New ClassAllFailedLogOnInformation
        Dim clFailedLogOnByYear As ClassFailedLogOnByYear
        Dim clFailedLogOnByYearMonth As ClassFailedLogOnByYearMonth
        Dim clFailedLogOnByYearMonth_In_Day As ClassFailedLogOnByYearMonthDay
        Dim clFailedLogOnByYearMonth_In_Day_Hour As ClassFailedLogOnByYearMonthDayHour
        Dim clFailedLogOnUserInformation As ClassFailedLogOnUserInformation

        '-'----------------------------------------------------
        'Input String date
        '-----------------------------------------------------
        Dim strSQLCommand As String
        Dim sqlReader As Microsoft.Data.Sqlite.SqliteDataReader

        '----------------------------------------------------
        'Values to Procured from the DB
        '----------------------------------------------------
        Dim strBADPASSWORDTIME As String


        '-----------------------------------------------
        'Usefull variables
        '-----------------------------------------------
        Dim strSplittedTemp As String()
        Dim strSplittedDateTemp As String()
        Dim strSplittedTimeTemp As String()

        'Year, Month, Day and Hour of the user's BADPASSWORDTIME
        Dim strFailedLogOnByYear As String = ""      'Initialized with "", in order to have a clean variable
        Dim strFailedLogOnByMonth As String = ""     'Initialized with "", in order to have a clean variable
        Dim strFailedLogOnByDay As String = ""       'Initialized with "", in order to have a clean variable
        Dim strFailedLogOnByTime As String = ""      'Initialized with "", in order to have a clean variable
        Dim strFailedLogOnByYEAR_DAY As String = ""      'Initialized with "", in order to have a clean variable
        Dim strFailedLogOnByYEAR_MONTH As String = ""     'Initialized with "", in order to have a clean variable
        Dim strFailedLogOnByYEAR_MONTH_DAY As String = ""       'Initialized with "", in order to have a clean variable
        Dim strFailedLogOnByYEAR_MONTH_DAY_HOUR As String = ""      'Initialized with "", in order to have a clean variable


        ' Bucket positions found by FindIndex: -1 means no bucket with that key exists yet, so a
        ' new one is created.
        Dim intSorter_Year As Integer = -1
        Dim intSorter_Month As Integer = -1
        Dim intSorter_Day As Integer = -1
        Dim intSorter_Hour As Integer = -1
        Dim intTotalNumberOfAccounts As Integer = 0
        Dim intTotalNumberOfAttempts As Integer = 0

        Try
            '----------------------------------------------------
            '1 - Getting information for all the users
            '----------------------------------------------------

            strSQLCommand = "SELECT O.IDAdObject AS IDAdObject, O.ObjectGUID AS ObjectGUID, DC.Name as DCName " &
                                    ", MAX(IIF(UPPER(AN.name)=UPPER('BADPASSWORDTIME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS BADPASSWORDTIME " &
                                    ", SUM(IIF(UPPER(AN.name)=UPPER('BADPWDCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS BADPWDCOUNT " &
                                    ", MAX(IIF(UPPER(AN.name)=UPPER('LASTLOGON'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LASTLOGON " &
                                    ", MAX(IIF(UPPER(AN.name)=UPPER('LASTLOGONTIMESTAMP'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LASTLOGONTIMESTAMP " &
                                    ", MAX(IIF(UPPER(AN.name)=UPPER('NAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS NAME " &
                                    ", MAX(IIF(UPPER(AN.name)=UPPER('DISTINGUISHEDNAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS DISTINGUISHEDNAME " &
                                    "FROM Inventory I " &
                                    vbTab & "INNER JOIN Forest F ON (I.IDInventory = F.IDInventory) " &
                                    vbTab & "INNER JOIN Domain D ON (F.IDForest = D.IDForest) " &
                                    vbTab & "INNER JOIN DomainController DC ON (D.IDDomain = DC.IDDomain) " &
                                    vbTab & "INNER JOIN ADObject O ON (DC.IDDomainController = O.IDDomainController) " &
                                    vbTab & "INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) " &
                                    vbTab & "INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) " &
                                    vbTab & "INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) " &
                                    vbTab & "INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) " &
                                    "WHERE I.IDInventory  = " & PublicVariables.lngIDInventory.ToString & " " &
                                    vbTab & "AND UPPER(SC.SchemaClassName) = UPPER('USER') " &
                                    "   AND (UPPER(AN.Name) IN ( " &
                                    vbTab & "UPPER('BADPASSWORDTIME'), " &
                                    vbTab & "UPPER('BADPWDCOUNT'), " &
                                    vbTab & "UPPER('LASTLOGON'), " &
                                    vbTab & "UPPER('LASTLOGONTIMESTAMP'), " &
                                    vbTab & "UPPER('NAME'), " &
                                    vbTab & "UPPER('DISTINGUISHEDNAME'))) " &
                                    "GROUP BY O.ObjectGUID, DC.Name " &
                                    "ORDER BY UPPER(O.Name); "

            ' The query pivots attribute rows into columns. For each object and controller, each
            ' IIF yields the value only on the row of its own attribute name and '' elsewhere, so
            ' MAX keeps that value and SUM adds up the bad-password counts as a number. Grouping
            ' is by ObjectGUID and DC name, so an account read from two controllers gives two
            ' rows, each counted on its own. The index reads below rely on the column order 0 to
            ' 8.
            sqlReader = New Microsoft.Data.Sqlite.SqliteCommand(strSQLCommand, PublicVariables.sqlDBConnection).ExecuteReader

            '----------------------------------------------------
            'Grouping the failed log ons of all users
            '----------------------------------------------------
            Do While sqlReader.Read

                ' BADPASSWORDTIME is expected in the "u" layout "YYYY-MM-DD hh:mm:ssZ"; rows with
                ' an empty or "0" value are skipped and counted nowhere.
                strBADPASSWORDTIME = sqlReader.GetString(3)

                If strBADPASSWORDTIME.Length > 0 And strBADPASSWORDTIME <> "0" Then

                    ' Splitting on the space and then on '-' and ':' gives the bucket keys. For
                    ' "YYYY-MM-DD hh:mm:ssZ" the year key is "YYYY", the month key "YYYY-MM", the
                    ' day key "YYYY-MM-DD" and the hour key "YYYY-MM-DD-hh". A value without a
                    ' space throws on index 1 and ends the whole read in the Catch.
                    strSplittedDateTemp = strBADPASSWORDTIME.Split(CType(" ", Char))

                    strSplittedTemp = strSplittedDateTemp(0).Split(CType("-", Char))
                    strSplittedTimeTemp = strSplittedDateTemp(1).Split(CType(":", Char))


                    strFailedLogOnByYear = strSplittedTemp(0)
                    strFailedLogOnByMonth = strSplittedTemp(0) & "-" & strSplittedTemp(1)
                    strFailedLogOnByDay = strSplittedTemp(0) & "-" & strSplittedTemp(1) & "-" & strSplittedTemp(2)
                    strFailedLogOnByTime = strSplittedTemp(0) & "-" & strSplittedTemp(1) & "-" & strSplittedTemp(2) & "-" & strSplittedTimeTemp(0)

                    ' These single parts (year, month number, day number and hour) fill the bucket
                    ' fields that hold one component each, while the joined keys above identify
                    ' the buckets.
                    strFailedLogOnByYEAR_DAY = strSplittedTemp(0)
                    strFailedLogOnByYEAR_MONTH = strSplittedTemp(1)
                    strFailedLogOnByYEAR_MONTH_DAY = strSplittedTemp(2)
                    strFailedLogOnByYEAR_MONTH_DAY_HOUR = strSplittedTimeTemp(0)

                    'Populating clFailedLogOnUserInformationnrmation in all Time segments
                    clFailedLogOnUserInformation = New ClassFailedLogOnUserInformation With {
                                                        .IDAdObject = sqlReader.GetInt32(0),
                                                        .ObjectGUID = sqlReader.GetString(1),
                                                        .DCNAME = sqlReader.GetString(2),
                                                        .DISTINGUISHEDNAME = sqlReader.GetString(8),
                                                        .BADPASSWORDTIME_IN_DC = sqlReader.GetString(3),
                                                        .BADPWDCOUNT_IN_DC = Convert.ToInt32(sqlReader.GetDouble(4)),
                                                        .LASTLOGON_IN_DC = GetLastLogOn(sqlReader.GetString(5), sqlReader.GetString(6))
                                                        }

                    'Checking for an existing identical FailedLogOnYear into the FailedLogOnByYear collection
                    intSorter_Year = lstClFailedLogOnByYear.FindIndex(Function(F) F.FailedLogOnByYear = strFailedLogOnByYear)
                    '-----------------------------------------------------------------------
                    If intSorter_Year >= 0 Then
                        ' A matching year bucket gets one more account, this row's bad-password
                        ' count and the user record. FindIndex is a linear search by key, so each
                        ' row scans every bucket list.
                        lstClFailedLogOnByYear.Item(intSorter_Year).intNumberOfAccounts += 1
                        lstClFailedLogOnByYear.Item(intSorter_Year).intNumberOfAttempts += Convert.ToInt32(sqlReader.GetDouble(4))

                        ' The overall totals are raised only inside the year step, once in each of
                        ' its two branches, so every qualifying row is counted exactly once.
                        intTotalNumberOfAccounts += 1
                        intTotalNumberOfAttempts += Convert.ToInt32(sqlReader.GetDouble(4))


                        lstClFailedLogOnByYear.Item(intSorter_Year).lstClFailedLogOnUserInformation.Add(clFailedLogOnUserInformation)
                    Else
                        intTotalNumberOfAccounts += 1
                        intTotalNumberOfAttempts += Convert.ToInt32(sqlReader.GetDouble(4))

                        ' A fresh list is made for every new bucket, so no two buckets share a
                        ' list. The single ClassFailedLogOnUserInformation object from this row
                        ' is, however, added at all four levels, so changing it in one bucket
                        ' changes it in all of them.
                        lstClFailedLogOnUserInformation = New List(Of ClassFailedLogOnUserInformation)
                        clFailedLogOnByYear = New ClassFailedLogOnByYear With {
                                          .FailedLogOnByYear = strFailedLogOnByYear,
                                          .FailedLogOn_Year = strFailedLogOnByYear,
                                          .intNumberOfAccounts = 1,
                                          .intNumberOfAttempts = Convert.ToInt32(sqlReader.GetDouble(4)),
                                          .lstClFailedLogOnUserInformation = lstClFailedLogOnUserInformation
                                           }
                        'Populating clFailedLogOnUserInformationnrmation in FailedLogOn_Year
                        clFailedLogOnByYear.lstClFailedLogOnUserInformation.Add(clFailedLogOnUserInformation)
                        lstClFailedLogOnByYear.Add(clFailedLogOnByYear)
                    End If


                    'Checking for an existing identical FailedLogOn_Year/Month into the FailedLogOnByMonth collection
                    intSorter_Month = lstClFailedLogOnByYearMonth.FindIndex(Function(F) F.FailedLogOnByYearMonth = strFailedLogOnByMonth)
                    '-----------------------------------------------------------------------
                    If intSorter_Month >= 0 Then
                        lstClFailedLogOnByYearMonth.Item(intSorter_Month).intNumberOfAccounts += 1
                        lstClFailedLogOnByYearMonth.Item(intSorter_Month).intNumberOfAttempts += Convert.ToInt32(sqlReader.GetDouble(4))

                        lstClFailedLogOnByYearMonth.Item(intSorter_Month).lstClFailedLogOnUserInformation.Add(clFailedLogOnUserInformation)
                    Else
                        lstClFailedLogOnUserInformation = New List(Of ClassFailedLogOnUserInformation)
                        clFailedLogOnByYearMonth = New ClassFailedLogOnByYearMonth With {
                                                       .FailedLogOnByYearMonth = strFailedLogOnByMonth,
                                                       .FailedLogOnByYear = strFailedLogOnByYear,
                                                       .FailedLogOn_Year = strFailedLogOnByYear,
                                                       .FailedLogOn_Month = strFailedLogOnByYEAR_MONTH,
                                                       .intNumberOfAccounts = 1,
                                                       .intNumberOfAttempts = Convert.ToInt32(sqlReader.GetDouble(4)),
                                                       .lstClFailedLogOnUserInformation = lstClFailedLogOnUserInformation
                                                        }
                        'Populating clFailedLogOnUserInformationnrmation in FailedLogOn_Month
                        clFailedLogOnByYearMonth.lstClFailedLogOnUserInformation.Add(clFailedLogOnUserInformation)
                        lstClFailedLogOnByYearMonth.Add(clFailedLogOnByYearMonth)
                    End If


                    'Checking for an existing identical FailedLogOn_Year/Month/Day into the FailedLogOnByMonthAndDay collection
                    intSorter_Day = lstClFailedLogOnByYearMonthDay.FindIndex(Function(F) F.FailedLogOnByYearMonthDay = strFailedLogOnByDay)
                    '-----------------------------------------------------------------------

                    If intSorter_Day >= 0 Then
                        lstClFailedLogOnByYearMonthDay.Item(intSorter_Day).intNumberOfAccounts += 1
                        lstClFailedLogOnByYearMonthDay.Item(intSorter_Day).intNumberOfAttempts += Convert.ToInt32(sqlReader.GetDouble(4))

                        lstClFailedLogOnByYearMonthDay.Item(intSorter_Day).lstClFailedLogOnUserInformation.Add(clFailedLogOnUserInformation)
                    Else
                        lstClFailedLogOnUserInformation = New List(Of ClassFailedLogOnUserInformation)
                        clFailedLogOnByYearMonth_In_Day = New ClassFailedLogOnByYearMonthDay With {
                                                       .FailedLogOnByYearMonthDay = strFailedLogOnByDay,
                                                       .FailedLogOnByYearMonth = strFailedLogOnByMonth,
                                                       .FailedLogOn_Year = strFailedLogOnByYear,
                                                       .FailedLogOn_Month = strFailedLogOnByYEAR_MONTH,
                                                       .FailedLogOn_Day = strFailedLogOnByYEAR_MONTH_DAY,
                                                       .intNumberOfAccounts = 1,
                                                       .intNumberOfAttempts = Convert.ToInt32(sqlReader.GetDouble(4)),
                                                       .lstClFailedLogOnUserInformation = lstClFailedLogOnUserInformation
                                                        }
                        'Populating clFailedLogOnUserInformationnrmation in FailedLogOn_Day
                        clFailedLogOnByYearMonth_In_Day.lstClFailedLogOnUserInformation.Add(clFailedLogOnUserInformation)
                        lstClFailedLogOnByYearMonthDay.Add(clFailedLogOnByYearMonth_In_Day)

                    End If
                    '-----------------------------------------------------------------------

                    'Checking for an existing identical FailedLogOn_Year/Month/Day Hour into the FailedLogOnTime collection
                    intSorter_Hour = lstClFailedLogOnByYearMonthDayHour.FindIndex(Function(F) F.FailedLogOnByYearMonthDayHour = strFailedLogOnByTime)
                    '-----------------------------------------------------------------------

                    If intSorter_Hour >= 0 Then
                        lstClFailedLogOnByYearMonthDayHour.Item(intSorter_Hour).intNumberOfAccounts += 1
                        lstClFailedLogOnByYearMonthDayHour.Item(intSorter_Hour).intNumberOfAttempts += Convert.ToInt32(sqlReader.GetDouble(4))

                        lstClFailedLogOnByYearMonthDayHour.Item(intSorter_Hour).lstClFailedLogOnUserInformation.Add(clFailedLogOnUserInformation)
                    Else
                        lstClFailedLogOnUserInformation = New List(Of ClassFailedLogOnUserInformation)
                        clFailedLogOnByYearMonth_In_Day_Hour = New ClassFailedLogOnByYearMonthDayHour With {
                                                       .FailedLogOnByYearMonthDayHour = strFailedLogOnByTime,
                                                       .FailedLogOnByYearMonthDay = strFailedLogOnByDay,
                                                       .FailedLogOn_Year = strFailedLogOnByYear,
                                                       .FailedLogOn_Month = strFailedLogOnByYEAR_MONTH,
                                                       .FailedLogOn_Day = strFailedLogOnByYEAR_MONTH_DAY,
                                                       .FailedLogOn_Hour = strFailedLogOnByYEAR_MONTH_DAY_HOUR,
                                                       .intNumberOfAccounts = 1,
                                                       .intNumberOfAttempts = Convert.ToInt32(sqlReader.GetDouble(4)),
                                                       .lstClFailedLogOnUserInformation = lstClFailedLogOnUserInformation
                                                        }
                        'Populating clFailedLogOnUserInformationnrmation in FailedLogOn_Time
                        clFailedLogOnByYearMonth_In_Day_Hour.lstClFailedLogOnUserInformation.Add(clFailedLogOnUserInformation)
                        lstClFailedLogOnByYearMonthDayHour.Add(clFailedLogOnByYearMonth_In_Day_Hour)
                    End If
                End If
            Loop

            '-----------------------------------------------------------------------
            'Sorting all the lists by their period
            '-----------------------------------------------------------------------
            lstClFailedLogOnByYear.Sort(
                Function(X, Y)
                    ' String comparison of the zero-padded keys taken from the "u" layout puts
                    ' each list in time order, earliest first.
                    Return X.FailedLogOnByYear.CompareTo(Y.FailedLogOnByYear)
                End Function)

            lstClFailedLogOnByYearMonth.Sort(
                Function(X, Y)
                    Return X.FailedLogOnByYearMonth.CompareTo(Y.FailedLogOnByYearMonth)
                End Function)

            lstClFailedLogOnByYearMonthDay.Sort(
                Function(X, Y)
                    Return X.FailedLogOnByYearMonthDay.CompareTo(Y.FailedLogOnByYearMonthDay)
                End Function)

            lstClFailedLogOnByYearMonthDayHour.Sort(
                Function(X, Y)
                    Return X.FailedLogOnByYearMonthDayHour.CompareTo(Y.FailedLogOnByYearMonthDayHour)
                End Function)

            ' The result object is filled only here, after reading and sorting succeed; an
            ' exception anywhere earlier returns the object as constructed, without these values.
            clAllFailedLogOnInformation.NumberOfYears = lstClFailedLogOnByYear.Count
            clAllFailedLogOnInformation.NumberOfMonths = lstClFailedLogOnByYearMonth.Count
            clAllFailedLogOnInformation.NumberOfDays = lstClFailedLogOnByYearMonthDay.Count
            clAllFailedLogOnInformation.NumberOfHours = lstClFailedLogOnByYearMonthDayHour.Count
            clAllFailedLogOnInformation.TotalNumberOfAccountsWithFailedLog = intTotalNumberOfAccounts
            clAllFailedLogOnInformation.TotalNumberofFailedLogOnAttempts = intTotalNumberOfAttempts
            clAllFailedLogOnInformation.lstClFailedLogOnByYear = lstClFailedLogOnByYear
            clAllFailedLogOnInformation.lstClFailedLogOnByYearMonth = lstClFailedLogOnByYearMonth
            clAllFailedLogOnInformation.lstClFailedLogOnByYearMonthDay = lstClFailedLogOnByYearMonthDay
            clAllFailedLogOnInformation.lstClFailedLogOnByYearMonthDayHour = lstClFailedLogOnByYearMonthDayHour


        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try

        Return clAllFailedLogOnInformation
    End Function

    ''' <summary>
    ''' Grades one period's count against the mean per period, rounded to a whole number: up to a
    ''' quarter of the mean is "01", up to half is "02", up to the mean is "03", up to double is
    ''' "04", and above that is "05". With 100 occurrences over 10 periods the mean is 10, so 2
    ''' gives "01", 5 gives "02", 10 gives "03", 20 gives "04" and 21 gives "05".
    ''' </summary>
    Public Function GetRiskLevel(intTotalNumberOfOccurrences As Integer, intNumberOfPeriods As Integer, intNumberOfPeriodOccurrences As Integer) As String

        Dim strRiskLevel As String = "03"

        Try

            ' Math.Round rounds halves to even, so 25 occurrences over 10 periods give a mean of
            ' 2, not 3. Zero periods make the division infinite or NaN, ToInt32 throws, and the
            ' default "03" is returned.
            Dim intMean As Integer = Convert.ToInt32(Math.Round(intTotalNumberOfOccurrences / intNumberOfPeriods, 0))

            If (intNumberOfPeriodOccurrences <= (intMean / 4)) Then
                strRiskLevel = "01"
            Else
                If (intNumberOfPeriodOccurrences <= (intMean / 2)) Then
                    strRiskLevel = "02"
                Else
                    If (intNumberOfPeriodOccurrences <= intMean) Then
                        strRiskLevel = "03"
                    Else
                        If (intNumberOfPeriodOccurrences <= intMean * 2) Then
                            strRiskLevel = "04"
                        Else
                            strRiskLevel = "05"
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try

        Return strRiskLevel
    End Function

    ''' <summary>
    ''' Reads license.lic from the current working directory with Standard.Licensing, records what
    ''' it finds in PublicVariables.clLicenseInformation, and returns the mode. The mode is 0 for a
    ''' valid Standard license, 1 for a Trial or any other type and also when no file exists, and
    ''' intAppMode_FREE when validation reports failures.
    ''' </summary>
    Public Function GetApplicationOperatingMode() As Integer
        Dim intAppMode As Integer = PublicVariables.intAppMode_FREE

        Try

            Dim strLicenseFileName As String = "license.lic"

            If File.Exists(strLicenseFileName) Then

                Dim licentext = File.ReadAllText(strLicenseFileName)

                ' The copy is marked as licensed as soon as the file loads, so boolCopyIsLicensed
                ' means a license file was read, while boolLicenseIsValid holds the validation
                ' result.
                Dim objLicense = Standard.Licensing.License.Load(licentext)
                PublicVariables.clLicenseInformation.boolCopyIsLicensed = True

                ' The type is matched by its enum name; any type other than Standard is treated as
                ' Trial.
                Dim strLicenseType As String = objLicense.Type.ToString
                Select Case strLicenseType
                    Case "Standard"
                        PublicVariables.clLicenseInformation.intLicenseType = 0 '0 = Standard
                        intAppMode = 0
                    Case "Trial"
                        PublicVariables.clLicenseInformation.intLicenseType = 1 '1 = Trial
                        intAppMode = 1
                    Case Else
                        PublicVariables.clLicenseInformation.intLicenseType = 1 '1 = Trial
                        intAppMode = 1
                End Select

                PublicVariables.clLicenseInformation.strCustomerName = objLicense.AdditionalAttributes.[Get]("CustomerName")
                PublicVariables.clLicenseInformation.strCompanyName = objLicense.AdditionalAttributes.[Get]("CompanyName")
                PublicVariables.clLicenseInformation.strCustomerEmail = objLicense.AdditionalAttributes.[Get]("CustomerEmail")

                ' Validation checks the expiry date only when the license type is Standard, then
                ' checks the signature against strPublicLicenseKey for every license; the failures
                ' are collected into a list.
                Dim validationFailures = objLicense.Validate().ExpirationDate().When(Function(lic As Standard.Licensing.License) (lic.Type = Standard.Licensing.LicenseType.Standard)).[And]().Signature(PublicVariables.strPublicLicenseKey).AssertValidLicense().ToList()

                Dim strValidationFailedDetails As String = ""

                If validationFailures.Count > 0 Then
                    For Each failure In validationFailures

                        ' Each failure adds one line with its type name, message and
                        ' how-to-resolve text, which is then stored as the invalid-license reason.
                        strValidationFailedDetails &= failure.[GetType]().Name + ": " + failure.Message + " - " + failure.HowToResolve + vbCrLf

                    Next
                    PublicVariables.clLicenseInformation.strInvalidLicenseReason = strValidationFailedDetails
                    PublicVariables.clLicenseInformation.boolLicenseIsValid = False

                    ' An invalid license overrides the type found above, so even a Standard file
                    ' drops to the free mode.
                    intAppMode = PublicVariables.intAppMode_FREE
                Else
                    PublicVariables.clLicenseInformation.strInvalidLicenseReason = ""
                    PublicVariables.clLicenseInformation.boolLicenseIsValid = True
                End If

            Else
                ' With no license file the copy runs as Trial (mode 1), not in the free mode used
                ' for an invalid license.
                PublicVariables.clLicenseInformation.boolCopyIsLicensed = False
                PublicVariables.clLicenseInformation.intLicenseType = 1 '1 = Trial

                intAppMode = 1
            End If

            '-------------------------------------------------

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try

        Return intAppMode

    End Function

    ''' <summary>
    ''' Maps the numbers 1 to 11 to fixed text parts; any other value, including Nothing, returns an
    ''' empty string. The argument is an Object and is compared by late binding against each Case,
    ''' so text that cannot be compared as a number throws, is logged, and also returns an empty
    ''' string.
    ''' </summary>
    Public Function GenerateDBKey(intPair As Object) As String

        Dim strDBKey As String = ""

        Try

            Select Case intPair
                Case 1
                    strDBKey = "KEY_PART_01"
                Case 2
                    strDBKey = "KEY_PART_02"
                Case 3
                    strDBKey = "KEY_PART_03"
                Case 4
                    strDBKey = "KEY_PART_04"
                Case 5
                    strDBKey = "KEY_PART_05"
                Case 6
                    strDBKey = "KEY_PART_06"
                Case 7
                    strDBKey = "KEY_PART_07"
                Case 8
                    strDBKey = "KEY_PART_08"
                Case 9
                    strDBKey = "KEY_PART_09"
                Case 10
                    strDBKey = "KEY_PART_10"
                Case 11
                    strDBKey = "KEY_PART_11"
            End Select

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try

        Return strDBKey

    End Function

    'Function for SORTING ListView items
    'First Class that will sort the listview command buttons when CONTROL KEY is pressed
    Public Class ListViewItemComparer_String
        Implements IComparer
        ''' <summary>
        ''' Comparer for a ListView item sorter that orders items by the text of sub-item col, using
        ''' String.Compare under the current culture; the default constructor sorts column 0
        ''' ascending.
        ''' </summary>
        Private col As Integer
        Private order As SortOrder
        Public Sub New()
            col = 0
            order = SortOrder.Ascending
        End Sub

        Public Sub New(column As Integer, order As SortOrder)
            col = column
            Me.order = order
        End Sub

        ''' <summary>
        ''' If either item is not a ListViewItem or lacks sub-item col, the error is logged and -1
        ''' is kept; the Finally block still runs, so in descending order that becomes 1.
        ''' </summary>
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            Dim retVal As Integer = -1
            Try
                'Compare by string
                retVal = String.Compare(DirectCast(x, ListViewItem).SubItems(col).Text, DirectCast(y, ListViewItem).SubItems(col).Text)

            Catch ex As Exception
                Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
            Finally
                'Invert the return value In Case the order is descending
                If (order = SortOrder.Descending) Then
                    retVal *= -1
                End If
            End Try

            Return retVal
        End Function
    End Class

    ''' <summary>
    ''' Same shape as the string comparer, but it compares the Val of each cell's text as a Double,
    ''' so "10" sorts after "9", and text with no leading number, such as "abc", counts as 0.
    ''' </summary>
    Public Class ListViewItemComparer_Number
        Implements IComparer
        Private col As Integer
        Private order As SortOrder
        Public Sub New()
            col = 0
            order = SortOrder.Ascending
        End Sub

        Public Sub New(column As Integer, order As SortOrder)
            col = column
            Me.order = order
        End Sub

        ''' <summary>
        ''' Val reads only the leading number, skipping spaces and stopping at the first other
        ''' character, so "12 KB" compares as 12 and "1,000" as 1.
        ''' </summary>
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            Dim retVal As Integer = -1
            Try
                'Compare by number
                retVal = Val(DirectCast(x, ListViewItem).SubItems(col).Text).CompareTo(Val(DirectCast(y, ListViewItem).SubItems(col).Text))

            Catch ex As Exception
                Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
            Finally
                'Invert the return value In Case the order is descending
                If (order = SortOrder.Descending) Then
                    retVal *= -1
                End If
            End Try

            Return retVal
        End Function
    End Class

    ''' <summary>
    ''' Orders items by the date in sub-item col, parsed with Date.Parse under the current culture;
    ''' the sort direction is handled as in the other two comparers.
    ''' </summary>
    Public Class ListViewItemComparer_Date
        Implements IComparer
        Private col As Integer
        Private order As SortOrder
        Public Sub New()
            col = 0
            order = SortOrder.Ascending
        End Sub

        Public Sub New(column As Integer, order As SortOrder)
            col = column
            Me.order = order
        End Sub

        ''' <summary>
        ''' A cell that is empty or does not parse throws, so that pair returns -1, or 1 when
        ''' descending, whatever the other cell holds.
        ''' </summary>
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            Dim retVal As Integer = -1
            Try
                Dim firstDate As Date = Date.Parse(DirectCast(x, ListViewItem).SubItems(col).Text)
                Dim secondDate As Date = Date.Parse(DirectCast(y, ListViewItem).SubItems(col).Text)
                'Compare by date
                retVal = Date.Compare(firstDate, secondDate)

            Catch ex As Exception
                Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strFunction, ex)
            Finally
                'Invert the return value In Case the order is descending
                If (order = SortOrder.Descending) Then
                    retVal *= -1
                End If
            End Try

            Return retVal
        End Function
    End Class

End Module
