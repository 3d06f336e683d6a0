' Opens a measurement trace file chosen through the module-level PathVar and FilenameVar. A file
' ending in .GSM is read whole as text: its named header fields and up to 401 numbered point lines
' are pulled out with ExtractParameter and written as a tagged text block into Out_str_gsm. Any
' other file goes to Read_New_DAT_File, and to Read_DAT_File when that returns
' HDR_DAT_READ_CANCELLED. A failed read or any runtime error jumps to L1, which sets checkistrue
' to 1. ParseLineInto6Fields splits a comma-separated line into six Single values.
Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions
Imports System.Globalization

Partial Module File_IO

    Private crlf_length As Short

    ''' <summary>
    ''' Filename is ByRef and is overwritten below, so the caller gets back the full path that was
    ''' opened. FileTitle is only used for its length, to cut the file name off the path when
    ''' SavePath is True.
    ''' </summary>
    Sub OpenFile(ByRef Filename As String, ByRef FileTitle As String, ByRef SavePath As Boolean)
        Dim ReadResult As Short
        Dim Title As String
        Dim Item As Integer
        Dim Date_Time As String
        Dim Mode As String
        Dim Model As String
        Dim SerialNumber As String
        Dim Lower_CutOff_Freq As Single
        Dim version As String
        Dim TitleLength As Short, Path As String
        Dim Data_Points As Integer
        Dim TraceNumber As String
        Dim GSM_Filetype As Short
        Dim LNum As Single
        Dim SNum As Single
        Dim RNum As Single
        Dim Scale_Factor As Integer
        Dim Reference_Frequency As Single
        Dim SignalStandard As String = ""
        Dim SignalStd_int As Integer = 0
        Dim Displaytype As String
        Dim Current_View As Integer = 0
        Dim Displayunits As String
        Dim PowerOffset As Single
        Dim GPS_Lat As Long
        Dim GPS_Long As Long
        Dim GPS_Alt As Integer
        Dim MeasuredChPwr As Single
        Dim MeasuredBurstPwr As Single
        Dim FreqError As Single
        Dim OccupiedBw As Single
        Dim MeasTSC As Integer
        Dim ChNum As Integer = 0
        ' These arrays have 401 elements (0 to 400), one for each point the GSM loop reads.
        Dim Pvt_slot() As Single = New Single(400) {}
        Dim Pvt_frame() As Single = New Single(400) {}
        Dim pvt_spec() As Single = New Single(400) {}
        ' Each point's text. Without this, C would be SiteConstants' public string C.
        Dim C As String
        ' Any error, such as CInt or CSng failing on a missing or non-numeric header field, ends
        ' at L1.
        On Error GoTo L1
        Init_Public_Trace_Header()
        ' Since Filename is ByRef, this assignment also replaces the caller's variable.
        Filename = PathVar & FilenameVar

        ' UCase makes the extension test case-insensitive, so "trace.gsm" takes this branch too.
        If UCase(Microsoft.VisualBasic.Right$(Filename, 4)) = ".GSM" Then
            GSM_Filetype = FreeFile()
            FileOpen(GSM_Filetype, Filename, OpenMode.Binary)
            ' Title is padded with spaces to the file's length so that FileGet in binary mode
            ' fills it with the whole file.
            Title = Space(LOF(GSM_Filetype))
            FileGet(GSM_Filetype, Title)
            FileClose(GSM_Filetype)
            Dim k As Integer
            k = Trim(Val(ExtractParameter(Title, "Trace length", -1, 1, "")))
            Model = Trim(ExtractParameter(Title, "Model", -1, 1, ""))
            Version = Trim(ExtractParameter(Title, "Version", -1, 1, ""))
            Mode = Trim(ExtractParameter(Title, "Mode", -1, 1, ""))
            Date_Time = Trim(ExtractParameter(Title, "Date", -1, 1, ""))
            Dim Time As String = Trim(ExtractParameter(Title, "Time", -1, 1, ""))
            SerialNumber = Trim(ExtractParameter(Title, "Ref Number", -1, 1, ""))
            Data_Points = CInt(ExtractParameter(Title, "DataPoints", -1, 1, ""))
            TraceNumber = Trim(SerialNumber)
            Scale_Factor = CInt(ExtractParameter(Title, "Scale Divisor", -1, 1, ""))
            ' With Option Strict Off, the text produced by Trim(CStr(...)) is converted back to
            ' Single on assignment.
            Reference_Frequency = Trim(CStr(CSng(ExtractParameter(Title, "Center Frequency", -1, 1, ""))))
            Lower_CutOff_Freq = Trim(CStr(CSng(ExtractParameter(Title, "External Reference Frequency", -1, 1, ""))))
            SignalStandard = Trim(ExtractParameter(Title, "Signal Standard", -1, 1, ""))
            ' Mid from position 2 drops the first character of the extracted text before
            ' FromSignalStandard maps it to a number.
            SignalStandard = Mid$(SignalStandard, 2, Len(SignalStandard))
            SignalStd_int = FromSignalStandard(SignalStandard)
            Displaytype = Trim(ExtractParameter(Title, "Display Type", -1, 1, ""))
            Displaytype = Mid$(Displaytype, 2, Len(Displaytype))
            ' "Spectrum" gives view 1 and "Slot" gives view 3. Any other display type leaves
            ' Current_View at 0.
            If Displaytype = "Spectrum" Then
                Current_View = 1
            ElseIf Displaytype = "Slot" Then
                Current_View = 3
            ElseIf Displaytype = "Slot" Then
                Current_View = 2
            End If
            Displayunits = Trim(ExtractParameter(Title, "Display Units", -1, 1, ""))
            PowerOffset = Trim(CStr(CSng(ExtractParameter(Title, "Power Offset", -1, 1, ""))))
            ChNum = CInt(ExtractParameter(Title, "Channel", -1, 1, ""))
            GPS_Lat = CLng(ExtractParameter(Title, "GPS Latitude", -1, 1, ""))
            GPS_Long = CLng(ExtractParameter(Title, "GPS Longitude", -1, 1, ""))
            GPS_Alt = CInt(ExtractParameter(Title, "GPS Altitude", -1, 1, ""))
            MeasuredChPwr = Trim(CStr(CSng(ExtractParameter(Title, "Measured Channel Power", -1, 1, ""))))
            MeasuredBurstPwr = Trim(CStr(CSng(ExtractParameter(Title, "Measured Burst Power", -1, 1, ""))))
            FreqError = Trim(CStr(CSng(ExtractParameter(Title, "Frequency Error", -1, 1, ""))))
            OccupiedBw = Trim(CStr(CSng(ExtractParameter(Title, "Occupied Bandwidth", -1, 1, ""))))
            MeasTSC = CInt(ExtractParameter(Title, "Measured TSC", -1, 1, ""))

            ' Out_str_gsm is cleared so that each GSM open builds a fresh block rather than
            ' appending to the previous one.
            Pub_SiteMaster_Header(0).Measurement_Mode = 111
            Out_str_gsm = ""
            Dim mstr As String = (Date_Time.Trim & " " & Time.Trim).ToUpper
            Dim curDate As DateTime
            ' A leading 0 or 1 is taken as a numeric month (MM); anything else is parsed as a
            ' month name (MMM), with a 24-hour time, in the invariant culture. ParseExact throws on
            ' any other layout, which ends at L1.
            If System.Text.RegularExpressions.Regex.IsMatch(mstr, "^[0-1]") Then
                curDate = DateTime.ParseExact(mstr, "MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
            Else
                curDate = DateTime.ParseExact(mstr, "MMM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
            End If
            Out_str_gsm += "<ANRITSU>" & vbNewLine
            ' Format$(0, "000000") gives the fixed placeholder "000000". CHECKSUM and APP_MODE
            ' below are also fixed values.
            Out_str_gsm += "SN=" & Format$(0, "000000") & vbNewLine
            Out_str_gsm += "TYPE=DATA" & vbNewLine
            Out_str_gsm += "DESCR=" & Trim(TraceNumber) & vbNewLine
            ' The hh pattern gives a 12-hour clock, so an afternoon time is written with an hour
            ' from 1 to 12, between a literal "-xx-" and the date.
            Out_str_gsm += "DATE=" & Format$(curDate, "yyyy-MM-dd") & "-xx-" & Format$(curDate, "hh-mm-ss") & vbNewLine
            Out_str_gsm += "BASE_VER=" & Trim(Version) & vbNewLine
            Out_str_gsm += "APP_NAME=GSM" & vbNewLine
            Out_str_gsm += "APP_VER=" & Format$(0, "000000") & vbNewLine
            Out_str_gsm += "APP_MODE=" & vbNewLine
            Out_str_gsm += "CHECKSUM=0000000000" & vbNewLine & vbNewLine & vbNewLine
            Out_str_gsm += "# Begin GSM Setup" & vbNewLine
            Out_str_gsm += "<APP_SETUP>" & vbNewLine
            ' Every setup value is written with six decimals; for example, channel 62 becomes
            ' "62.000000".
            Out_str_gsm += "SCALE=" & Format$(10, "0.000000") & vbNewLine
            Out_str_gsm += "CENTER_FREQ=" & Format$(Reference_Frequency, "0.000000") & vbNewLine
            Out_str_gsm += "SIGNAL_STANDARD=" & Format$(SignalStd_int, "0.000000") & vbNewLine
            Out_str_gsm += "CHANNEL=" & Format$(ChNum, "0.000000") & vbNewLine
            Out_str_gsm += "CURRENT_VIEW=" & Format$(Current_View, "0.000000") & vbNewLine
            Out_str_gsm += "TSC=" & Format$(MeasTSC, "0.000000") & vbNewLine
            Out_str_gsm += "FREQ_ERROR_PPM=" & Format$(FreqError, "0.000000") & vbNewLine
            Out_str_gsm += "CURRENT_SPECTRUM_VIEW=" & Format$(1, "0.000000") & vbNewLine
            Out_str_gsm += "SPAN=" & Format$(50000, "0.000000") & vbNewLine
            Out_str_gsm += "GPS_LATITUDE=" & Format$(GPS_Lat, "0.000000") & vbNewLine
            Out_str_gsm += "GPS_LONGITUDE=" & Format$(GPS_Long, "0.000000") & vbNewLine
            Out_str_gsm += "GPS_ALTITUDE=" & Format$(GPS_Alt, "0.000000") & vbNewLine & vbNewLine
            Out_str_gsm += "<APP_CONFIG>" & vbNewLine & vbNewLine
            Out_str_gsm += "# Begin GSM Data" & vbNewLine
            Out_str_gsm += "<APP_DATA>" & vbNewLine
            Out_str_gsm += "<GSM_RF_MEAS>" & vbNewLine
            ' Point lines are looked up by a three-digit key, Item + 1, so keys run from "001" to
            ' "401".
            For Item = 0 To 400
                C = ExtractParameter(Title, Format$(Item + 1, "000"), -1, 1, "")
                ' Tabs become commas so that a single separator can be split on, and then the
                ' first character is dropped.
                C = Replace(C, vbTab, ",")
                C = Mid(C, 2, Len(C) - 1)

                Dim Index As Integer
                Dim Index1 As Integer
                ' As a trace, "-12.5,-30,-40" gives d1 "-12.5"; C becomes "-30,-40", so d2 is
                ' "-30" and d3 is "-40".
                Index = InStr(C, ",")
                If (Index <> 0) Then
                    Dim d1 As String
                    Dim d2 As String
                    Dim d3 As String
                    d1 = Microsoft.VisualBasic.Left(C, Index - 1)
                    C = Mid(C, Index + 1, Len(C))
                    Index1 = InStr(C, ",")
                    ' With no second comma the rest is the frame, and the slot is empty.
                    If Index1 = 0 Then Index1 = Len(C) + 1
                    d2 = Microsoft.VisualBasic.Left(C, Index1 - 1)
                    d3 = Mid(C, Index1 + 1)
                    ' Val returns 0 for empty text and stops at the first non-numeric character,
                    ' so absent fields become 0 instead of raising an error.
                    LNum = CSng(Val(d1))
                    SNum = CSng(Val(d2))
                    RNum = CSng(Val(d3))
                Else
                    ' A line with no comma holds only the spectrum value, and frame and slot are
                    ' set to 0.
                    LNum = CSng(Val(C))
                    SNum = 0
                    RNum = 0
                End If
                ' The first field goes to spectrum, the second to frame and the third to slot. The
                ' output line below lists them in the order slot, frame, spectrum.
                pvt_spec(Item) = CSng(LNum)
                Pvt_frame(Item) = CSng(SNum)
                Pvt_slot(Item) = CSng(RNum)
                ' Str adds a leading space for non-negative numbers, which Trim removes, giving
                ' "P_0", "P_1" and so on. ACPR is always written as 0, and -12.5 prints as
                ' "-12.500000".
                Out_str_gsm += "P_" & Trim(Str(Item)) & "  PVT(Slot) = " & Format(Pvt_slot(Item), "###.000000") & _
                ",  PVT(Frame) =  " & Format(Pvt_frame(Item), "###.000000") & _
                ",  PVT(Spectrum) =  " & Format(pvt_spec(Item), "###.000000") & _
                ",  PVT(ACPR) =  " & Format(0, "###.000000") & vbNewLine

            Next Item

        Else
            ' For a non-GSM file, the new DAT format is tried first, and the older reader is used
            ' only when the new one reports it was cancelled.
            ReadResult = Read_New_DAT_File(Filename)
            If ReadResult = HDR_DAT_READ_CANCELLED Then
                ReadResult = Read_DAT_File(Filename)
            End If
            If ReadResult = HDR_DAT_READ_SUCCESS Then
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Else
                ' Any result other than HDR_DAT_READ_SUCCESS goes to the error exit, so the path
                ' is not saved.
                GoTo L1
            End If
        End If
        ' For example, with Filename "dir\trace.dat" and FileTitle "trace.dat" (9 characters),
        ' Path becomes "dir\". It is stored under the executing assembly's name, in section
        ' "Settings".
        If SavePath Then
            ' Get length of path + file name but not file title and branch rest to file title
            TitleLength = Len(FileTitle)
            Path = Microsoft.VisualBasic.Left(Filename, Len(Filename) - TitleLength)
            SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Last_Open_File_Dir$", Path)
        End If
        ' The cursor is reset on this exit and on the L1 exit, undoing the WaitCursor set after a
        ' successful DAT read.
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub
L1:
        ' checkistrue = 1 is the only failure signal given to callers, because the Sub returns
        ' nothing.
        checkistrue = 1
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' temp is consumed as fields are read, since it is ByRef. For example, "1,2,3" gives v1 = 1,
    ''' v2 = 2 and v3 = 3, with v4 to v6 left at 0. Any text after a sixth comma stays in temp.
    ''' </summary>
    Private Sub ParseLineInto6Fields(ByRef temp As String, ByRef v1 As Single, ByRef v2 As Single, _
                                        ByRef v3 As Single, ByRef v4 As Single, ByRef v5 As Single, _
                                        ByRef v6 As Single)
        Dim i, j As Short
        ' Only slots 1 to 6 are used, and they start at 0, so fields that are missing come out as
        ' 0.
        Dim d(6) As Single
        On Error GoTo L0
        For j = 1 To 6
            i = InStr(temp, ",")
            If (i) Then
                Dim s As String
                s = Left(temp, i - 1)
                d(j) = CSng(Val(s))
                temp = Right(temp, Len(temp) - i)
            Else
                d(j) = CSng(Val(temp))
                ' Setting j to 6 makes Next step past the limit and end the loop after the last
                ' field, which has no comma after it.
                j = 6
            End If
        Next j
        v1 = d(1)
        v2 = d(2)
        v3 = d(3)
        v4 = d(4)
        v5 = d(5)
        v6 = d(6)
        Exit Sub
L0:
        ' On any conversion error, all six outputs are reset to 0 together rather than being left
        ' partly filled.
        v1 = 0 : v2 = 0 : v3 = 0 : v4 = 0 : v5 = 0 : v6 = 0
    End Sub
End Module
