''' <summary>
''' Converts trace files through frmConversion.DefInstance.ConvertFiles, reads back the .spa file
''' written beside each source, and also calls the parsing helpers directly. The conversion tests
''' all use the one default form, which DefInstance replaces only once disposed, so its list box,
''' status label and option buttons carry over from one test to the next. A test that switches an
''' option therefore sets it back itself. The checks cover trace points, the setup of a second trace
''' and the checksum field. The rest fix the return codes and field handling of Parse_DAT_String,
''' SInput, ExtractParameter and BreakLineIntoFields.
''' </summary>
Public Class ConversionTests

    ''' <summary>
    ''' ChangeExtension swaps only the last extension, so "two.dat" is read back as "two.spa" in the
    ''' same folder.
    ''' </summary>
    Private Shared Function Spa(ByVal Source As String) As String
        Return File.ReadAllText(IO.Path.ChangeExtension(Source, ".spa"))
    End Function

    ''' <summary>
    ''' Adding 9, the length of "CHECKSUM=", gives the first character of the field; ten uppercase
    ''' hex digits that are not all zeros pass.
    ''' </summary>
    Private Shared Sub AssertChecksumSet(ByVal Text As String)
        Assert.Matches("^[0-9A-F]{10}$", Text.Substring(Text.IndexOf("CHECKSUM=") + 9, 10))
        Assert.NotEqual("0000000000", Text.Substring(Text.IndexOf("CHECKSUM=") + 9, 10))
    End Sub

    <Fact>
    Public Sub EncodedDatWithTwoTracesConvertsEveryTraceWithChecksum()
        Dim source As String = WriteEncodedDat(NewFolder(), "two.dat", DatText(2))

        frmConversion.DefInstance.ConvertFiles({source})

        Dim text As String = Spa(source)
        Assert.Contains("P_1=-50.000000 , 100.000000 MHz", text)
        Assert.Contains("P_3=-52.000000 , 200.000000 MHz", text)
        Assert.Contains("P_1=-60.000000 , 100.000000 MHz", text)
        Assert.Contains("P_3=-62.000000 , 200.000000 MHz", text)
        AssertChecksumSet(text)
        ' The second trace, taken at 13:20:30, starts on its own line with its own setup.
        Assert.Contains("P_3=-52.000000 , 200.000000 MHz" & vbCrLf & "<RENDALOR>", text)
        Assert.Contains("DATE=2026-12-01-xx-01-20-30", text)
        Assert.Contains("STOP_FREQ=300.000000", text)
    End Sub

    <Fact>
    Public Sub OldLayoutDatConvertsBothTraces()
        Dim source As String = WriteOldDat(NewFolder(), "old.dat")

        frmConversion.DefInstance.ConvertFiles({source})

        Dim text As String = Spa(source)
        Assert.Contains("P_1=-40.000000 , 100.000000 MHz", text)
        Assert.Contains("P_3=-42.000000 , 200.000000 MHz", text)
        Assert.Contains("P_1=-70.000000 , 100.000000 MHz", text)
        Assert.Contains("P_3=-72.000000 , 200.000000 MHz", text)
        AssertChecksumSet(text)
        ' These three flags come from header 0 of the last file read, so they must be checked
        ' before any other read replaces them.
        Assert.Equal(0S, Pub_SiteMaster_Header(0).marker2DeltaStatus)
        Assert.Equal(1S, Pub_SiteMaster_Header(0).marker3DeltaStatus)
        Assert.Equal(1S, Pub_SiteMaster_Header(0).marker6DeltaStatus)

        ' A file without the GRAPH header is all rows, and their count gives the points.
        Dim rows As String = IO.Path.Combine(NewFolder(), "rows.dat")
        File.WriteAllText(rows, "100,-40,0" & vbCrLf & "150,-41,0" & vbCrLf & "200,-42,0" & vbCrLf)
        ' Three rows give three points, and the stop frequency is the first field of the last row,
        ' 200.
        Assert.Equal(1S, Read_DAT_File(rows))
        Assert.Equal(3S, Pub_SiteMaster_Header(0).dataPoints)
        Assert.Equal(200.0, Pub_SiteMaster_Header(0).StopFrequency)
    End Sub

    <Fact>
    Public Sub GsmFileConvertsItsPoints()
        Dim source As String = WriteGsm(NewFolder(), "trace.gsm")

        frmConversion.DefInstance.ConvertFiles({source})

        Dim text As String = Spa(source)
        Assert.Contains("P_0  PVT(Slot) = 2.000000,  PVT(Frame) =  1.000000,  PVT(Spectrum) =  -.500000", text)
        Assert.Contains("P_400  PVT(Slot) = 802.000000,  PVT(Frame) =  401.000000,  PVT(Spectrum) =  -200.500000", text)
        Assert.Contains("DATE=2026-12-01-xx-01-20-30", text)
        AssertChecksumSet(text)
    End Sub

    <Fact>
    Public Sub SeveralFilesConvertAndAFileThatIsNoTraceFileIsSkipped()
        Dim folder As String = NewFolder()
        Dim notes As String = IO.Path.Combine(folder, "notes.dat")
        File.WriteAllText(notes, "not a trace" & vbCrLf)
        Dim sources() As String = {WriteEncodedDat(folder, "one.dat", DatText(1)), notes, WriteOldDat(folder, "old.dat"), WriteGsm(folder, "g.gsm")}

        frmConversion.DefInstance.ConvertFiles(sources)

        Assert.True(File.Exists(IO.Path.Combine(folder, "one.spa")))
        Assert.True(File.Exists(IO.Path.Combine(folder, "old.spa")))
        Assert.True(File.Exists(IO.Path.Combine(folder, "g.spa")))
        Assert.False(File.Exists(IO.Path.Combine(folder, "notes.spa")))
        ' ConvertFiles puts a space before each name and keeps the input order, so the three
        ' converted names follow "Converted:" as " one.dat old.dat g.gsm".
        Assert.Equal("Converted: one.dat old.dat g.gsm" & vbCrLf & "Skipped: notes.dat", frmConversion.DefInstance.lblStatus.Text)
        ' The Convert dialog starts in the folder last converted from.
        Assert.Equal(folder & IO.Path.DirectorySeparatorChar, GetSetting("MeasConvertUtility", "Settings", "Last_Open_File_Dir$"))
    End Sub

    <Fact>
    Public Sub DatabaseOptionReadsNoFile()
        Dim source As String = WriteEncodedDat(NewFolder(), "db.dat", DatText(1))
        ' The database option is switched on the shared form, so Finally switches the DAT option
        ' back even if ConvertFiles throws, keeping later tests on DAT files.
        frmConversion.DefInstance.optnMDBFiles.Checked = True
        Try
            frmConversion.DefInstance.ConvertFiles({source})
        Finally
            frmConversion.DefInstance.optnDATFiles.Checked = True
        End Try

        Assert.False(File.Exists(IO.Path.ChangeExtension(source, ".spa")))
    End Sub

    <Fact>
    Public Sub ParseDatStringVersionBranches()
        Init_Public_Trace_Header()
        ' A GRAPH 1.50 tag gives 2 whether or not a row follows it, while a GRAFT tag gives 12.
        Assert.Equal(2S, Parse_DAT_String("""GRAPH 1.50""" & vbCrLf & "1" & vbCrLf))
        Assert.Equal(2S, Parse_DAT_String("""GRAPH 1.50"""))
        Assert.Equal(12S, Parse_DAT_String("""GRAFT 3.21""" & vbCrLf & "1" & vbCrLf))
        ' A bandwidth above 2 restarts the parse once, and the second pass reads the file through.
        Assert.Equal(1S, Parse_DAT_String(DatText(1, "3")))
        Assert.Equal(3.0, Pub_SiteMaster_Header(0).RBW)
        Assert.Equal(-52.0, Pub_Mag_array(0, 2))
        Assert.Equal("Cable", Pub_SiteMaster_Header(0).Cablename)
        Assert.Equal("WG", Pub_SiteMaster_Header(0).WGname)
    End Sub

    <Fact>
    Public Sub SInputConvertsEachFieldByItsTargetType()
        Dim buffer As String = "first" & vbCrLf & "12abc,""name"",1.5,#TRUE#,x" & vbCrLf & "7" & vbCrLf
        Dim number As Short, text As String = "", value As Double, flag As Boolean, rest As Short = 1
        SInput(buffer, text, Nothing, Nothing, Nothing, Nothing, Nothing, True)
        Assert.Equal("irs", text)

        ' Successive calls read successive lines of the same buffer. Here "12abc" gives 12 from
        ' its leading digits, the quotes around name are dropped, #TRUE# gives True, and the
        ' trailing x has no target.
        SInput(buffer, number, text, value, flag)
        Assert.Equal(12S, number)
        Assert.Equal("name", text)
        Assert.Equal(1.5, value)
        Assert.True(flag)

        SInput(buffer, rest)
        Assert.Equal(7S, rest)
    End Sub

    <Fact>
    Public Sub ExtractParameterReadsTheValueUpToTheLineEnd()
        ' The tab after the colon becomes part of the raw value; the call with the multiplier
        ' reformats the value, so it does not end up in that result.
        Dim trace As String = "Center Frequency:" & vbTab & "3.14159" & vbCr & "Name: abc" & vbCr & "Open:1"
        Assert.Equal("3.14", ExtractParameter(trace, "center frequency", 2))
        ' Val reads 3.14159 past the tab, and doubling it gives 6.28318 with no rounding because
        ' Resolution is -1.
        Assert.Equal("6.28318", ExtractParameter(trace, "Center Frequency", -1, 2.0))
        ' The value read is " abc", and Trim removes the leading space from " abc MHz".
        Assert.Equal("abc MHz", ExtractParameter(trace, "Name", -1, 1, "MHz"))
        ' "Open:1" has no closing vbCr, so no value is read and the result is an empty string, not
        ' "- -".
        Assert.Equal("", ExtractParameter(trace, "Open"))
        Assert.Equal("- -", ExtractParameter(trace, "Missing"))
    End Sub

    <Fact>
    Public Sub BreakLineIntoFieldsSplitsAtTheDelimiter()
        Dim fields(20) As String
        Dim count As Short = 9
        ' Fields are filled from index 1 with their leading spaces removed, and count is set to 3
        ' whatever it held before.
        BreakLineIntoFields("a, b,c", ",", fields, count)
        Assert.Equal(3S, count)
        Assert.Equal({"a", "b", "c"}, {fields(1), fields(2), fields(3)})

        ' An empty line leaves count at 3 from the previous call rather than setting it to 0.
        BreakLineIntoFields("", ",", fields, count)
        Assert.Equal(3S, count)
    End Sub
End Class
