' Shared helpers for the plotting code: splitting file paths, laying out "name=value" text as an
' HTML table or as a two-column table drawn on a Graphics surface, formatting frequencies with
' unit suffixes, and converting between power and voltage units. ConvertUnits is the common back
' end, and Convert2Units and the unit-label routines work with the same PowerUnits codes. Trace
' text is checked against the Checksum library's Tools by writing it to a temporary file and
' reading it back. TableColor is module state that BMPTable reads, and the flag constants are bit
' masks combined with Or.
Imports System.IO
Imports Checksum

Module modPlots

    Declare Function GetKeyboardState Lib "user32" (ByVal pbKeyState As Byte) As Integer
    Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Short
    Private Declare Function GetTempFileName Lib "kernel32" Alias "GetTempFileNameA" (ByVal lpszPath As String, ByVal lpPrefixString As String, ByVal wUnique As Integer, ByVal lpTempFileName As String) As Integer
    Private Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer
    ''' <summary>
    ''' Read once, when the module is first used, from the current thread's culture, so a culture
    ''' change made later is not reflected here.
    ''' </summary>
    Public CultureDot As String = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator
    ''' <summary>
    ''' Passing False ignores user overrides, so this format always uses "." as the decimal
    ''' separator whatever the machine's regional settings are.
    ''' </summary>
    Public nfi As System.Globalization.NumberFormatInfo = New System.Globalization.CultureInfo("en-US", False).NumberFormat

    Structure RECT
        Public X1 As Integer
        Public Y1 As Integer
        Public X2 As Integer
        Public Y2 As Integer
    End Structure
    Public Const VK_CONTROL = &H11
    Public Const MAX_PATH = 260
    Enum MarkerTypes
        Line = 0
        Cirlce = 1
        Box = 2
        Triangle = 3
        InvertedTriangle = 4
    End Enum
    ' The unit codes that ConvertUnits takes.
    Enum PowerUnits
        dBm = 0
        dBV = 1
        dBmV = 2
        dBuV = 3
        V = 4
        W = 5
    End Enum
    Public ActiveTabPage As Integer = 0
    ''' <summary>
    ''' BMPTable takes both its text brush and its grid pen from this colour, so set it before
    ''' drawing.
    ''' </summary>
    Public TableColor As Color = Color.White

#Region "Types"
    ''' <summary>
    ''' Left/Top is the corner and Width/Height the size; InBox tests against it and BMPTable lays
    ''' out inside it.
    ''' </summary>
    Structure MyBox
        Public Left, Top As Integer
        Public Width, Height As Integer
    End Structure

    ''' <summary>
    ''' X and Y are paired by index, one point per element.
    ''' </summary>
    Structure OverlayStructure
        Public Name As String
        Public HaveData As Boolean
        Public X() As Double
        Public Y() As Double
        Public cColor As Color
        Public bShowOverlay As Boolean
    End Structure

#End Region

#Region "Variables"

    Public NoteText As String
    Public NoteCoords As Boolean

#Region "Marker/Limit flags & other definitions"
    ''' <summary>
    ''' Each marker flag is a single bit. Bits 0x1000 to 0x4000 select trace A, B or C, TRACE_MASK
    ''' is those three together, and MKR_FLAG_MASK (0x7FFF) is the union of every marker bit defined
    ''' here.
    ''' </summary>
    Public Const MKR_FLAG_ON_OFF As Integer = &H1I
    Public Const MKR_FLAG_NOISE As Integer = &H2I
    Public Const MKR_FLAG_PHASE_NOISE As Integer = &H4I
    Public Const MKR_FLAG_AMP_TRACK As Integer = &H8I
    Public Const MKR_FLAG_PEAK_TRACK As Integer = &H10I
    Public Const MKR_FLAG_DELTA_MKR As Integer = &H20I
    Public Const MKR_FLAG_DATA_INVALID As Integer = &H40I
    Public Const MKR_FLAG_DATA_STALE As Integer = &H80I
    Public Const MKR_FLAG_SELECTED As Integer = &H100I
    Public Const MKR_FLAG_COUNTER As Integer = &H200I
    Public Const MKR_FLAG_AMP_UPDATE As Integer = &H400I
    Public Const MKR_FLAG_DELT_DISPL_PER_HZ As Integer = &H800I
    Public Const MKR_FLAG_TRACE_A As Integer = &H1000I
    Public Const MKR_FLAG_TRACE_B As Integer = &H2000I
    Public Const MKR_FLAG_TRACE_C As Integer = &H4000I
    Public Const MKR_FLAG_TRACE_MASK As Integer = &H7000I
    Public Const MKR_FLAG_MASK As Integer = &H7FFFI
    ''' <summary>
    ''' Limit point flags use bit 0x01 and the upper nibble 0xF0 (skip 0x10, interp 0x20), and
    ''' LIMIT_POINT_FLAG_MASK 0xF1 is exactly that union.
    ''' </summary>
    Public Const LIMIT_POINT_FLAG_SEGMENT_TO_RIGHT_ON As Integer = &H1
    Public Const LIMIT_POINT_FLAG_SPAME_MASK As Integer = &HF0
    Public Const LIMIT_POINT_FLAG_SKIP As Integer = &H10
    Public Const LIMIT_POINT_FLAG_INTERP As Integer = &H20
    Public Const LIMIT_POINT_FLAG_MASK As Integer = &HF1
    ''' <summary>
    ''' These four are plain codes 0 to 3, not bits, so compare them with = rather than And.
    ''' </summary>
    Public Const UPPER_LIMIT As Integer = 0
    Public Const LOWER_LIMIT As Integer = 1
    Public Const NEITHER_LIMIT As Integer = 2
    Public Const PREVIOUS_LIMIT As Integer = 3
    ''' <summary>
    ''' The LIMIT_FLAG_ values are eleven single bits from 1 to 1024, and LIMIT_FLAG_MASK (2047) is
    ''' their sum.
    ''' </summary>
    Public Const LIMIT_FLAG_UPPER As Integer = 1
    Public Const LIMIT_FLAG_ON As Integer = 4
    Public Const LIMIT_FLAG_ALARM_ON As Integer = 2
    Public Const LIMIT_FLAG_UPDATE As Integer = 8
    Public Const LIMIT_FLAG_SELECTED As Integer = 16
    Public Const LIMIT_FLAG_SEGMENTED As Integer = 32
    Public Const LIMIT_FLAG_ALARM_EVENT As Integer = 64
    Public Const LIMIT_FLAG_LEFT_OF_START_FREQ As Integer = 128
    Public Const LIMIT_FLAG_RIGHT_OF_STOP_FREQ As Integer = 256
    Public Const LIMIT_FLAG_PREVIOUSLY_SELECTED As Integer = 512
    Public Const LIMIT_FLAG_CLEARED As Integer = 1024
    Public Const LIMIT_FLAG_MASK As Integer = 2047
    Public Const LimitUbound As Integer = 40
    Public Const OverlayUBound As Integer = 4
#End Region

#End Region

#Region "Functions and Subs"

    ' exchange values
    Public Sub Swap(ByRef a As Integer, ByRef b As Integer)
        Dim c As Integer

        c = a
        a = b
        b = c
    End Sub

    ''' <summary>
    ''' Only backslash counts as a separator here, and the extension is cut at the first dot:
    ''' "C:\d\a.b.txt" gives "a.b.txt", or "a" with DropExtension.
    ''' </summary>
    Public Function StripBasefile(ByVal Filename As String, Optional ByVal DropExtension As Boolean = False) As String
        Dim MyValue As String

        MyValue = (Mid(Filename, InStrRev(Filename, "\") + 1)) 'strip path
        ' optionally strip extension
        If DropExtension And (InStr(MyValue, ".") > 0) Then
            MyValue = Left(MyValue, InStr(MyValue, ".") - 1)
        End If
        Return MyValue
    End Function

    ''' <summary>
    ''' The comparisons are strict, so the edges are outside: with Left=10 and Width=20, only X from
    ''' 11 to 29 hits. An overflow in Left+Width lands in the Catch and returns False.
    ''' </summary>
    Public Function InBox(ByVal X As Integer, ByVal Y As Integer, ByVal ABox As MyBox) As Boolean
        Dim RetVal As Boolean

        RetVal = False
        Try
            If ((X > ABox.Left) And (X < ABox.Left + ABox.Width)) AndAlso ((Y > ABox.Top) And (Y < ABox.Top + ABox.Height)) Then
                RetVal = True
            End If
        Catch
            RetVal = False
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Goes through NoPath, so both "/" and "\" separate folders, then cuts at the first dot.
    ''' </summary>
    Public Function BaseFilename(ByVal Filename As String) As String
        Dim Base As String

        Base = NoPath(Filename)
        If InStr(Base, ".") > 0 Then
            Base = Left(Base, InStr(Base, ".") - 1)
        End If
        Return Base

    End Function

    Public Function NoPath(ByVal Filename As String) As String
        Dim Base As String
        ' With no separator, InStrRev returns 0 and Mid starts at 1, so the whole name comes back.
        Filename = Replace(Filename, "/", "\")
        Base = Mid(Filename, InStrRev(Filename, "\") + 1) + ""
        Return Base
    End Function
    Public Function Path(ByVal Filename As String) As String
        Dim Base As String

        Try
            ' With no backslash this becomes Left(..., -1), which raises and falls to the Catch,
            ' giving "". The trailing separator is never included.
            Base = Left(Filename, InStrRev(Filename, "\") - 1)
        Catch
            Base = ""
        End Try
        Return Base

    End Function

    ''' <summary>
    ''' Uses the first dot anywhere in the string and returns the text after it, uppercased and
    ''' without the dot: "a.b.csv" gives "B.CSV".
    ''' </summary>
    Public Function FileExtension(ByVal Filename As String) As String
        Dim n As Integer

        n = InStr(Filename, ".")
        If n > 0 Then
            Return Filename.Substring(n).ToUpper
        Else
            Return ""
        End If
    End Function

    Public Function HTMLTable(ByVal Title As String, ByVal Columns As Short, ByVal tText As String) As String
        Dim tLine() As String
        Dim i As Short
        Dim j As Short
        Dim sText() As String
        Dim Colspan As Short

        ' Each column group takes a name cell, a value cell and a spacer, except that the last
        ' group has no spacer: 2 columns give 3*2-1 = 5 cells.
        Colspan = Columns * 3 - 1
        HTMLTable = "<TABLE border=3 width=640 cols=" & Colspan & ">" & vbCrLf
        'name the table
        HTMLTable = HTMLTable & "<tr><td colspan=" & Colspan & _
                " align=center><b>" & Title & "</b></td></tr>" & vbCrLf

        ' A trailing CRLF leaves an empty last element, which becomes a pair of empty cells.
        tLine = Split(tText, vbCrLf)

        For i = 0 To UBound(tLine) Step Columns
            HTMLTable = HTMLTable & "<tr>"
            For j = 1 To Columns
                If (i + j - 1) <= UBound(tLine) Then
                    sText = Split(tLine(i + j - 1), "=")
                    ' Only a line with exactly one "=" fills its cells. "a=b=c" or a line with no
                    ' "=" gives two empty cells, so values cannot contain "=".
                    If UBound(sText) = 1 Then
                        HTMLTable = HTMLTable & "<td>" & sText(0) & "</td>"
                        HTMLTable = HTMLTable & "<td>" & sText(1) & "</td>"
                    Else
                        HTMLTable = HTMLTable & "<td></td><td></td>"
                    End If
                    ' A spacer follows every group but the last; when the lines run out partway
                    ' through a row, that row is simply shorter.
                    If j < Columns Then HTMLTable = HTMLTable & "<td></td>"
                End If
            Next
            HTMLTable = HTMLTable & "</tr>" & vbCrLf
        Next
        HTMLTable = HTMLTable & "</TABLE>" & vbCrLf
    End Function


    Public Sub BMPTable(ByVal Target As Graphics, ByVal MyFont As Font, _
            ByVal bBox As MyBox, ByVal tText As String)
        ' prints table text
        Dim Left As Short
        Dim Right As Short
        Dim Top As Integer
        Dim MidCol As Integer
        Dim i As Short
        Dim RowHeight As Integer
        Dim MyBrush As New SolidBrush(TableColor)
        Dim MyPen As New Pen(TableColor, 1)
        Dim TextArray() As String
        Dim LineArray() As String

        ' One row is the height of "Hy", a string with both a tall letter and a descender, rounded
        ' to Integer.
        RowHeight = Target.MeasureString("Hy", MyFont).Height
        Top = bBox.Top
        tText = Replace(tText, vbCrLf & vbCrLf, vbCrLf)
        ' Blank lines are collapsed first so they cannot become empty rows. The text must be at
        ' least two characters long, or Substring raises.
        If tText.Substring(tText.Length - 2) = vbCrLf Then tText = tText.Substring(0, tText.Length - 2)
        TextArray = Split(tText, vbCrLf)
        ' print title
        Target.DrawString(TextArray(0), MyFont, MyBrush, bBox.Left + ((bBox.Width - Target.MeasureString(TextArray(0), MyFont).Width) / 2), Top)

        ' Rounds half the entry count up so the left column gets the odd entry: a title plus 5
        ' entries gives UBound 5, MidCol Int(3.0) = 3, so left holds 1 to 3 and right holds 4 and
        ' 5.
        MidCol = Int((UBound(TextArray) / 2) + 0.5)

        For i = 1 To MidCol
            ' get left, right col text
            Top = Top + RowHeight
            ' A rule goes above each row; the rule after the loop closes the last row.
            Target.DrawLine(MyPen, bBox.Left, Top, bBox.Left + bBox.Width, Top)
            If i <= UBound(TextArray) Then
                LineArray = Split(TextArray(i), "=")
                If UBound(LineArray) = 1 Then
                    Target.DrawString(LineArray(0), MyFont, MyBrush, 6, Top)
                    ' Right-aligns the value so it ends 6 pixels short of the middle.
                    Left = bBox.Width / 2 - 6 - Target.MeasureString(LineArray(1), MyFont).Width
                    Target.DrawString(LineArray(1), MyFont, MyBrush, Left, Top)
                End If
            End If
            ' Row i of the right column holds entry i+MidCol and stays empty once that passes
            ' UBound.
            Right = i + MidCol
            If Right <= UBound(TextArray) Then
                LineArray = Split(TextArray(Right), "=")
                If UBound(LineArray) = 1 Then
                    Target.DrawString(LineArray(0), MyFont, MyBrush, 6 + (bBox.Width / 2), Top)
                    Left = bBox.Width - 6 - Target.MeasureString(LineArray(1), MyFont).Width
                    Target.DrawString(LineArray(1), MyFont, MyBrush, Left, Top)
                End If
            End If
        Next

        ' last line
        Top = Top + RowHeight
        Target.DrawLine(MyPen, bBox.Left, Top, bBox.Left + bBox.Width, Top)
        ' draw table lines
        For i = 0 To 1
            ' Across both passes, vertical lines are drawn at x = 2, W/4, W/2+2 and 3W/4, all from
            ' under the title down to the last rule.
            Left = i * bBox.Width / 2 + 2 ' first the lines on the left half
            Target.DrawLine(MyPen, Left, bBox.Top + RowHeight, Left, Top)
            Left = (i + 0.5) * bBox.Width / 2 ' then the lines on the right half
            Target.DrawLine(MyPen, Left, bBox.Top + RowHeight, Left, Top)
        Next
        Left = bBox.Width + 2 'finally the right edge line
        Target.DrawLine(MyPen, Left, bBox.Top + RowHeight, Left, Top)
        MyBrush.Dispose()
        MyPen.Dispose()

    End Sub

    ''' <summary>
    ''' Freq is scaled by magnitude: 1000 and up is divided by 1000 and shown as GHz, below 0.001 is
    ''' multiplied by 1e6 (Hz), below 1 by 1e3 (kHz), and otherwise shown unscaled as MHz.
    ''' </summary>
    Public Function ScaleFrequency(ByVal Freq As Double, Optional ByVal Precision As Integer = 6, Optional ByVal ZeroSpan As Boolean = False) As String
        Dim r As Double
        Dim Scale As String
        Dim _Units As String
        Dim _MyString As String = "000000000"
        Dim _FormatString As String = "0.00"

        If Precision >= 0 Then
            ' Digits after the decimal point wrap at 10 (12 becomes 2). A Precision of -1 skips
            ' this step and lets each branch choose its own digit count.
            Precision = Math.Abs(Precision) Mod 10
            _FormatString = "#,##0." & _MyString.Substring(0, Precision)
        End If
        _Units = ""
        r = Math.Abs(Freq)
        ' ZeroSpan ignores magnitude, always uses two decimals and " us", and sets Precision to 3,
        ' so no spaces are inserted below.
        If ZeroSpan Then
            _FormatString = "#,##0.00"
            Precision = 3
            Scale = Format(Freq, _FormatString)
            _Units = " us"
        ElseIf (r >= 1000) Then
            If Precision = -1 Then
                _FormatString = "#,##0.000000000"
                Precision = 9
            End If
            Scale = Format(Freq / 1000, _FormatString)
            _Units = " GHz"
        ElseIf (r < 0.001) Then
            If Precision = -1 Then
                _FormatString = "#,##0"
                Precision = 0
            End If
            Scale = Format(Freq * 1000000, _FormatString)
            _Units = " Hz"
        ElseIf (r < 1) Then
            If Precision = -1 Then
                _FormatString = "#,##0.000"
                Precision = 3
            End If
            Scale = Format(Freq * 1000, _FormatString)
            _Units = " kHz"
        Else
            If Precision = -1 Then
                _FormatString = "#,##0.000000"
                Precision = 6
            End If
            Scale = Format(Freq, _FormatString)
            _Units = " MHz"
        End If
        ' insert spaces between groups of 3 separated by commas
        If (Precision = 9) Then ' special case for 0 to 1 GHz
            Scale = Scale.Insert(Scale.Length - (3 + 3), " ")
            Scale = Scale.Insert(Scale.Length - 3, " ")
        ElseIf (Precision > 6) Then ' greater than 1 MHz
            Scale = Scale.Insert(Scale.Length - (3 + (Precision Mod 3)), " ")
            Scale = Scale.Insert(Scale.Length - (Precision Mod 3), " ")
        ElseIf (Precision = 6) Then ' special case for 1 - 10 MHz
            Scale = Scale.Insert(Scale.Length - 3, " ")
        ElseIf (Precision > 3) Then ' default
            Scale = Scale.Insert(Scale.Length - (Precision Mod 3), " ")
        End If
        Scale = Scale & _Units
        Return Scale
    End Function

    ''' <summary>
    ''' Non-numeric text gives 0 rather than raising. The implicit conversion follows the current
    ''' culture.
    ''' </summary>
    Public Function rVal(ByVal s As String) As Double
        Dim d As Double

        d = 0
        Try
            If IsNumeric(s) Then
                d = s
            End If
        Catch
            d = 0
        End Try
        Return d
    End Function

    ''' <summary>
    ''' True only when ResetChecksum returns 0. An exception shows a message box and returns False.
    ''' </summary>
    Public Function SetCheckSum(ByVal Filename As String) As Boolean
        Dim d As Boolean
        Try
            d = (Tools.ResetChecksum(Filename, "<checksum-key>") = 0)
        Catch ex As Exception
            MsgBox("Error writing Check Sum." + vbCrLf + ex.Message, MsgBoxStyle.Critical, "File Save Error")
        End Try
        Return d
    End Function

    ''' <summary>
    ''' Writes the trace text to a new temp file, asks VerifyChecksum about it, reads the file back
    ''' and compares the checksum found afterwards with the one in the original text.
    ''' </summary>
    Public Function TestCheckSum(ByVal TraceString As String) As Boolean
        Dim hFile As Integer

        Dim sum1 As String = "SUM1"
        Dim sum2 As String = "SUM2"
        Dim pos As Integer
        Dim result As Integer
        Dim text As String
        Dim fileName As String
        ' Buffers are filled with MAX_PATH spaces because the ANSI API calls write into them in
        ' place.
        Dim accessTemp As String = Space(MAX_PATH)
        Dim pathTemp As String = Space(MAX_PATH)

        'Get the temp Path
        GetTempPath(accessTemp.Length - 1, accessTemp)

        'Get the temp file name
        GetTempFileName(accessTemp, "XSUM", 0, pathTemp)
        ' The API leaves a null terminator followed by padding, so the name is cut at the first
        ' vbNullChar.
        pos = InStr(pathTemp, vbNullChar)
        If (pos > 0) Then
            pathTemp = Left(pathTemp, pos - 1)
        End If
        fileName = pathTemp

        Try
            TestCheckSum = False
            sum1 = ExtractChecksum(TraceString)
            ' Without a 10-character checksum, sum2 keeps its "SUM2" placeholder, so the result is
            ' False.
            If Len(sum1) = 10 Then
                hFile = FreeFile()
                FileOpen(hFile, fileName, OpenMode.Output, OpenAccess.Write)
                Print(hFile, TraceString)
                FileClose(hFile)
                result = Tools.VerifyChecksum(fileName, "<checksum-key>")
                ' Only a nonzero result rereads the file. A zero result also leaves "SUM2", which
                ' can never equal a 10-character sum1.
                If (result) Then
                    FileOpen(hFile, fileName, OpenMode.Binary, OpenAccess.Read)
                    text = Space(LOF(hFile))
                    FileGet(hFile, text)
                    FileClose()
                    sum2 = ExtractChecksum(text)
                End If
            End If
        Catch ex As Exception
            MsgBox("Error reading Check Sum." + vbCrLf + ex.Message, MsgBoxStyle.Critical, "File Open Error")
        Finally
            FileClose(hFile)
            If File.Exists(fileName) Then Kill(fileName)
            ' Runs even after an error message, so any failure still returns a comparison, and the
            ' temp file is deleted either way.
            TestCheckSum = (sum1 = sum2)
        End Try
    End Function

    ''' <summary>
    ''' Returns the 10 characters after "CHECKSUM=", or "" when the marker is missing or fewer than
    ''' 10 characters follow it.
    ''' </summary>
    Private Function ExtractChecksum(ByVal TraceString As String) As String
        Dim j As Integer
        Dim s As String
        Dim CheckSum As String = ""

        j = InStr(TraceString, "CHECKSUM=")
        If (j > 0) Then
            ' Searching from j+1 finds the "=" of the marker itself: in "CHECKSUM=ABCDEFGHIJ", j=1
            ' and the "=" is at 9, so the checksum starts at 10.
            j = InStr((j + 1), TraceString, "=") + 1
            If (j > 0) Then
                ' grab the checksum
                s = Mid(TraceString, j, 10)
                If Len(s) = 10 Then CheckSum = s
            End If
        End If
        Return CheckSum
    End Function

    ''' <summary>
    ''' Min and Max themselves count as inside the range.
    ''' </summary>
    Public Function OutOfRange(ByVal v As Double, ByVal Min As Double, ByVal Max As Double) As Boolean
        Return (v < Min) Or (v > Max)
    End Function

    ''' <summary>
    ''' A positive Increment lowers the percentage and a negative one raises it, in 0.5 steps near
    ''' the bottom and 1 steps above. From 4, +1 gives 3.5 and -1 gives 5. Zero changes nothing, and
    ''' the result is clamped to 0 to 100.
    ''' </summary>
    Public Sub ChangeSmoothingPercent(ByRef SPercent As Single, ByVal Increment As Integer)
        If Math.Sign(Increment) > 0 Then
            If SPercent <= 4 Then
                SPercent = SPercent - 0.5
            Else
                SPercent = SPercent - 1
            End If
        ElseIf Math.Sign(Increment) < 0 Then
            If SPercent < 4 Then
                SPercent = SPercent + 0.5
            Else
                SPercent = SPercent + 1
            End If
        End If
        If SPercent < 0 Then SPercent = 0
        If SPercent > 100 Then SPercent = 100
    End Sub

    ''' <summary>
    ''' Units is the PowerUnits code as a string ("0" to "5"). Unknown codes fall back to dBm.
    ''' </summary>
    Public Sub SetUnitStrings(ByVal Units As String, ByRef sUnits As String, ByRef sDeltaUnits As String, ByVal minY As Double, ByVal maxY As Double, Optional ByRef mul As Double = 1)
        ' Reset so that log units always return a multiplier of 1. For V and W, SubUnits may
        ' replace it.
        mul = 1
        Select Case Units
            Case CStr(PowerUnits.dBm)
                sUnits = " dBm"
                sDeltaUnits = " dB"
            Case CStr(PowerUnits.dBV)
                sUnits = " dBV"
                sDeltaUnits = " dB"
            Case CStr(PowerUnits.dBmV)
                sUnits = " dBmV"
                sDeltaUnits = " dB"
            Case CStr(PowerUnits.dBuV)
                sUnits = " dBuV"
                sDeltaUnits = " dB"
            Case CStr(PowerUnits.V)
                sUnits = " " + SubUnits(Units, minY, maxY, mul) + "V"
                sDeltaUnits = sUnits
            Case CStr(PowerUnits.W)
                sUnits = " " + SubUnits(Units, minY, maxY, mul) + "W"
                sDeltaUnits = sUnits
            Case Else
                sUnits = " dBm"
                sDeltaUnits = " dB"
        End Select

    End Sub

    ''' <summary>
    ''' Picks the largest metric prefix from pico (j=4) up to none (j=0) that can show maxY, and
    ''' returns the prefix together with mul = 10^(3j).
    ''' </summary>
    Public Function SubUnits(ByVal Units As String, ByVal minY As Double, ByVal maxY As Double, ByRef mul As Double) As String
        Dim j As Short
        Dim s() As String = {"", "m", "u", "n", "p", ""}
        Dim d As Double
        Dim r As String
        Dim Max As Double

        ' we choose the highest units within 3 digits of pData->LocalMax
        ' start with p, up to m if there are no digits in the millis
        j = 4
        ' A level fits once maxY, rounded to (j-1)*3 decimals, is no larger than 10^(-3j). For
        ' 0.002: j=1 rounds to 0, so the result is "m" with mul 1000. For 0.6: j=1 rounds to 1 and
        ' fails, and j=0 gives 1 >= 1, so "" with mul 1.
        Do
            d = 10 ^ ((-j) * 3)
            Max = Math.Round(maxY, Math.Max(j - 1, 0) * 3)
            ' if below and not Zero
            If (d >= Math.Abs(Max)) And (maxY <> 0) Then
                ' we are done
                Exit Do
            Else
                ' no, try next level
                j = j - 1
            End If
        Loop While j >= 0
        ' Reached when maxY is 0 or too large for j=0, for example 5. mul is then left as the
        ' caller passed it.
        If j < 0 Then ' not found
            r = "" ' use no units
        Else
            mul = 10 ^ (j * 3)
            r = s(j)
        End If
        Return r
    End Function

    ''' <summary>
    ''' Treats dBmValue as 10*log10 of Watts, and volts as the square root of 0.05*Watts. 0 dBm
    ''' gives Watts 1, volts about 0.2236, -13.01 dBV, 46.99 dBmV and 106.99 dBuV.
    ''' </summary>
    Public Function ConvertUnits(ByVal dBmValue As Double, ByVal Units As Integer) As Double
        Dim volts, Value, Watts As Double

        Watts = 10 ^ (dBmValue / 10)
        volts = Math.Sqrt(0.05 * Watts)
        Select Case Units
            Case 0
                Value = dBmValue
            Case 1
                Value = 20 * Math.Log10(volts)
            Case 2
                Value = 20 * Math.Log10(1000 * volts)
            Case 3
                Value = 20 * Math.Log10(1000000 * volts)
            Case 4
                Value = volts
            Case 5
                Value = Watts
            Case Else
                Value = dBmValue
        End Select
        ConvertUnits = Value
    End Function

    ''' <summary>
    ''' Converts the input to Watts on the same scale ConvertUnits uses, then to dBm, then to the
    ''' output unit. Watts = 20*volts² inverts ConvertUnits' volts formula: -13.01 dBV gives 0.2236
    ''' V, then 1, then 0 dBm.
    ''' </summary>
    Public Function Convert2Units(ByVal InputValue As Double, ByVal InputUnits As Integer, ByVal OutputUnits As Integer) As Double
        Dim volts, Watts As Double
        Dim DBmValue As Double

        Select Case InputUnits
            Case 0
                Watts = 10 ^ (InputValue / 10)
            Case 1
                volts = 10 ^ (InputValue / 20)
                Watts = 20 * volts * volts
            Case 2
                volts = 10 ^ (InputValue / 20) / 1000
                Watts = 20 * volts * volts
            Case 3
                volts = 10 ^ (InputValue / 20) / 1000000
                Watts = 20 * volts * volts
            Case 4
                volts = InputValue
                Watts = 20 * volts * volts
            Case 5
                Watts = InputValue
            ' With an unknown code Watts stays 0, so the check below leaves DBmValue as the raw
            ' input.
            Case Else
                DBmValue = InputValue
        End Select
        ' No voltage or power is minus infinity dBm. Other unit codes pass the value through.
        If Watts <> 0 Or InputUnits = PowerUnits.V Or InputUnits = PowerUnits.W Then
            DBmValue = 10 * Math.Log10(Watts)
        End If
        Convert2Units = ConvertUnits(DBmValue, OutputUnits)
    End Function

#End Region

End Module
