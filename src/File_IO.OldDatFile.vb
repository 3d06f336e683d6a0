' Reads a measurement .dat file into the shared trace arrays and Pub_SiteMaster_Header(0),
' returning 1 on success and 0 when the open fails or any run-time error occurs. A first line
' holding a quoted GRAPH tag starts a fixed run of header lines, and they must be consumed in
' exactly this order. A header line with an unexpected field count falls back to defaults such as
' -999 or N/A. Without that tag the first line is already a data row. Data rows are split into x,
' y and z values for one or two traces, and header fields and axis labels are derived from them.
Option Strict Off
Option Explicit On

Partial Friend Module File_IO

	' Sitemaster .dat file format
	Public Function Read_DAT_File(ByRef Filename As String) As Short
		
		' Reads the data from a file into the site master header
		
		Const TRACEFMT_INIT As Short = 0
		
		Dim i, FileNumber As Short
		Dim LineIn As String
		Dim ValueString() As String
		Dim subTitleFields() As String
		Dim titleFields() As String
		Dim ReadCount As Short
		Dim subTitleCount, titleCount As Short
		Dim measType, measOption As Short
		Dim delim, Cablename As String
		Dim scaleMin As Single
		Dim scaleMax As Single
		Dim limitValue As Single
		Dim limitStatus As Short
		Dim IcalStatusFlag As Short
		Dim calStatusFlag, calType As Short
		Dim correctedGainStatus As Short
		Dim timestamp, datestamp As String
		Dim designator, stack As String
		Dim marker1ArrayPoint, marker2ArrayPoint, marker3ArrayPoint, marker4ArrayPoint, marker5ArrayPoint, marker6ArrayPoint As Short
		Dim marker12DeltaStatus, marker34DeltaStatus, marker56DeltaStatus As Short
		Dim limitDisplayStatus, thresholdDisplayStatus, thresholdValue As Short
		Dim marker1Status, marker2Status, marker3Status, marker4Status, marker5Status, marker6Status As Short
		Dim marker1Frequency, marker2Frequency, marker3Frequency, marker4Frequency, marker5Frequency, marker6Frequency As Single
		Dim marker1Value, marker2Value, marker3Value, marker4Value, marker5Value, marker6Value As Single
		Dim OutputPowerStatus, BiasTeeStatus As Short
		Dim OutputPower As Single
		Dim tempNumPts As Short
		Dim MainTitle As String
		Dim SubTitle As String
		Dim XAxisTitle As String
		Dim YAxisTitle As String
		Dim YAxisStyle As Short
		Dim YAxisTicks As Short
		Dim FontFamily As Short
		Dim FrequencyUnit As String
		Dim MeasurementUnit As String
		' dtf_type comes from the GRAPH header, where 2 selects the distance domain. dtfType comes
		' from the DTF parameter line, where 1 marks waveguide and 0 everything else.
		Dim dtfType, dtf_type, dtfWindow, measModeFlag As Short
		Dim domain, measMode As Short
		Dim insertionLoss, dielectricConstant As Single
		Dim waveguideCutoffFreq, waveguideInsertLoss As Single
		Dim status As String
		Dim ThickLinesStatus As Short
		' oldTitleFormat is -1 when each title line is one quoted string, and 0 when it holds
		' quote-delimited title and axis-title pairs.
		Dim oldTitleFormat, oldStyleFile As Short
		' Each trace array is indexed (trace, point). After the ReDim below, rows 0 and 1 carry
		' the first and second trace.
		Dim xTrace(,), yTrace(,), zTrace(,) As Double
		' Number of traces in the data rows, 1 or 2, derived from the field count of the first
		' data row.
		Dim FileTraceType As Short
		
		Dim tmp As String
		Dim Field1, Field2, Field3, Field4, Field5, Field6 As Single
		' Index of the header slot the axis-label section writes through hID. It is 0, the same
		' slot written directly elsewhere.
		Const HEADER_POINTER As Short = 0
		
		Dim XAxisUnit As String
		Dim rangeStr As String
		Dim calOnPos, calOffPos As Integer
		' BEGIN DAT FILE backwards compatibility section
		Dim tag_line, x_unit_line As String
		'END DAT FILE backwards compatibility section

		On Error GoTo err_Handler
		' FreeFile supplies an unused file number, which is closed after the data loop or in
		' err_Handler.
		FileNumber = FreeFile()
		
		' A failed open is reported here rather than in err_Handler.
		On Error Resume Next
		FileOpen(FileNumber, Filename, OpenMode.Input)
		
		If Err.Number <> 0 Then
			MsgBox("Can't open file: " & Filename)
			' TRACEFMT_INIT is 0, the failure result; success returns 1.
			Read_DAT_File = TRACEFMT_INIT
			Exit Function
		End If
		On Error GoTo err_Handler
		
		' trap for old style dat files
		tmp = LineInput(FileNumber)

		' The comparison includes the double quotes, so only a line holding GRAPH in quotes starts
		' the header branch. Any letter case and outer spaces are accepted.
		If UCase(Trim(tmp)) = """GRAPH""" Then
#Region "Backwards Compatibility Section"
            '************************************************************************************************************'
            '      BEGIN BACKWARDS COMPATIBILITY SECTION
			oldStyleFile = -1
            ' The two lines after the tag hold the titles. They are kept raw and interpreted
            ' further down, once the measurement type and frequency unit have been read.
            tag_line = LineInput(FileNumber)
			x_unit_line = LineInput(FileNumber)
			
			'read in the header information
			Input(FileNumber, ThickLinesStatus)
			Input(FileNumber, YAxisStyle)
			tmp = LineInput(FileNumber)
			' Val reads the leading number of the line, so -20.5 gives -20.5 and a line with no
			' leading number gives 0.
			scaleMin = Val(tmp)
			tmp = LineInput(FileNumber)
			scaleMax = Val(tmp)
			Input(FileNumber, YAxisTicks)
			Input(FileNumber, FontFamily)
			Input(FileNumber, limitStatus)
			tmp = LineInput(FileNumber)
			limitValue = Val(tmp)
			
			'get marker status
			tmp = LineInput(FileNumber)
			' Field1 to Field6 carry the six numbers parsed from each such line.
			ParseLineInto6Fields(tmp, Field1, Field2, Field3, Field4, Field5, Field6)
			' Int rounds toward negative infinity before CShort, so 1.9 gives 1 and -0.5 gives -1.
			marker1Status = CShort(Int(Field1))
			marker2Status = CShort(Int(Field2))
			marker3Status = CShort(Int(Field3))
			marker4Status = CShort(Int(Field4))
			marker5Status = CShort(Int(Field5))
			marker6Status = CShort(Int(Field6))
			
			'get marker numbers
			tmp = LineInput(FileNumber)
			ParseLineInto6Fields(tmp, Field1, Field2, Field3, Field4, Field5, Field6)
			' Marker numbers 3 to 6 that are 0 are raised to 1, so the later minus-one conversion
			' gives index 0 rather than -1. Markers 1 and 2 are not adjusted.
			If Field3 = 0 Then
				Field3 = 1
			End If
			If Field4 = 0 Then
				Field4 = 1
			End If
			If Field5 = 0 Then
				Field5 = 1
			End If
			If Field6 = 0 Then
				Field6 = 1
			End If
			' These are one-based point numbers from the file. They become zero-based when copied
			' into the header.
			marker1ArrayPoint = CShort(Int(Field1))
			marker2ArrayPoint = CShort(Int(Field2))
			marker3ArrayPoint = CShort(Int(Field3))
			marker4ArrayPoint = CShort(Int(Field4))
			marker5ArrayPoint = CShort(Int(Field5))
			marker6ArrayPoint = CShort(Int(Field6))
			
			'get marker frequencies
			tmp = LineInput(FileNumber)
			ParseLineInto6Fields(tmp, marker1Frequency, marker2Frequency, marker3Frequency, marker4Frequency, marker5Frequency, marker6Frequency)
			
			'get marker values
			tmp = LineInput(FileNumber)
			ParseLineInto6Fields(tmp, marker1Value, marker2Value, marker3Value, marker4Value, marker5Value, marker6Value)
			
			tmp = LineInput(FileNumber)
			' The measurement type and option share one line, and truncation turns them into the
			' integers used by the mode selection below.
			ParseFileLine(tmp, Field1, Field2)
			measType = CShort(Int(Field1))
			measOption = CShort(Int(Field2))
			Input(FileNumber, FrequencyUnit)
			Input(FileNumber, MeasurementUnit)
			Input(FileNumber, dtf_type)
			Input(FileNumber, measModeFlag)
			Input(FileNumber, tempNumPts)
			' Trimmed because the unit is tested by its first letter later and embedded in axis
			' titles.
			FrequencyUnit = Trim(FrequencyUnit)
			' A flag of 1 forces mode 3 in the frequency domain, whatever measType says. Otherwise
			' dtf_type 2 selects the distance domain.
			If (measModeFlag = 1) Then
				measMode = 3
				domain = 0
			ElseIf (dtf_type = 2) Then
				domain = 1
				' In the distance domain only types 0, 1 and 4 are kept, so a type 6 file in this
				' branch is read as mode 0.
				Select Case measType
					Case 0
						measMode = 0
					Case 1
						measMode = 1
					Case 4
						measMode = 4
					Case Else
						measMode = 0
				End Select
			Else
				domain = 0
				' In the frequency domain types 6 and 7 are also kept. Any other value falls back
				' to 0.
				Select Case measType
					Case 0
						measMode = 0
					Case 1
						measMode = 1
					Case 4
						measMode = 4
					Case 6
						measMode = 6
					Case 7
						measMode = 7
					Case Else
						measMode = 0
				End Select
			End If
			
			' Each split array gets 21 slots, indices 0 to 20, before the calls that fill them.
			ReDim subTitleFields(20)
			ReDim titleFields(20)
			ReDim ValueString(20)
			' A tag line longer than 3 characters that contains a quote-comma-quote sequence holds
			' quoted pairs. Splitting on the quote character puts the title texts in fields 2 and
			' 4.
			If Len(tag_line) > 3 Then
				If InStr(tag_line, """,""") > 0 Then
					oldTitleFormat = 0
					delim = """"
					BreakLineIntoFields(x_unit_line, delim, subTitleFields, subTitleCount)
					SubTitle = subTitleFields(2)
					XAxisTitle = subTitleFields(4)
					BreakLineIntoFields(tag_line, delim, titleFields, titleCount)
					MainTitle = titleFields(2)
					YAxisTitle = titleFields(4)
				Else
					oldTitleFormat = -1
				End If
			Else
				oldTitleFormat = -1
			End If
			' In the old format each line is one quoted string, so Mid drops its first and last
			' characters: "Site A" in quotes becomes Site A. A line under 3 characters gives an
			' empty title.
			If oldTitleFormat = -1 Then
				If Len(tag_line) < 3 Then
					MainTitle = ""
				Else
					MainTitle = Mid(tag_line, 2, Len(tag_line) - 2)
				End If
				If Len(x_unit_line) < 3 Then
					SubTitle = ""
				Else
					SubTitle = Mid(x_unit_line, 2, Len(x_unit_line) - 2)
				End If
				' With no axis titles in the file, they are built from the unit and type, e.g.
				' Frequency (MHz) when FrequencyUnit is MHz.
				If dtf_type = 2 Then
					XAxisTitle = "Distance (" & Trim(FrequencyUnit) & ")"
				Else
					XAxisTitle = "Frequency (" & Trim(FrequencyUnit) & ")"
				End If
				If measType = 1 Then
					YAxisTitle = "VSWR"
				Else
					YAxisTitle = "dB"
				End If
			End If
			' A header point count of 0 is replaced by 111.
			If tempNumPts = 0 Then
				tempNumPts = 111
			End If
			
			tmp = LineInput(FileNumber)
			' This line holds the three marker-pair delta flags, then the limit display, threshold
			' display and threshold value.
			ParseLineInto6Fields(tmp, Field1, Field2, Field3, Field4, Field5, Field6)
			marker12DeltaStatus = CShort(Int(Field1))
			marker34DeltaStatus = CShort(Int(Field2))
			marker56DeltaStatus = CShort(Int(Field3))
			limitDisplayStatus = CShort(Int(Field4))
			thresholdDisplayStatus = CShort(Int(Field5))
			thresholdValue = CShort(Int(Field6))
			
			' This line is read and discarded; the next one holds the calibration fields.
			tmp = LineInput(FileNumber)
			
			tmp = LineInput(FileNumber)
			
			BreakLineIntoFields(tmp, delim, ValueString, ReadCount)
			'Check whether data is in W-space.
			If (ReadCount > 5) Then
				If UCase(Left(ValueString(1), 1)) = "W" Then
					calType = 1
				Else
					calType = 0
				End If
				If UCase(Trim(ValueString(3))) = "ON" Then
					calStatusFlag = -1
				ElseIf UCase(Trim(ValueString(3))) = "OFF" Then 
					calStatusFlag = 0
				Else
					' When field 3 is neither ON nor OFF, the cal state is searched for in the
					' subtitle, ignoring case. -999 marks it unknown.
					calOnPos = InStr(1, SubTitle, "Cal ON", CompareMethod.Text)
					calOffPos = InStr(1, SubTitle, "Cal OFF", CompareMethod.Text)
					If calOnPos > 0 Then
						calStatusFlag = -1
					ElseIf calOffPos > 0 Then
						calStatusFlag = 0
					Else
						calStatusFlag = -999
					End If
				End If
				
				If ReadCount = 7 Then
					'Check if Corrected Gain status is Enabled
					If UCase(Trim(ValueString(5))) = "ON" Then
						correctedGainStatus = 1
					Else
						correctedGainStatus = 0
					End If
				Else
					correctedGainStatus = -999
				End If
			Else
				calType = 0
				calStatusFlag = -999
				correctedGainStatus = -999
			End If
			
			tmp = LineInput(FileNumber)
			
			BreakLineIntoFields(tmp, delim, ValueString, ReadCount)
			' Exactly 11 fields are expected. Field 1 gives the type, field 3 a cable or stack
			' name, and fields 5 and 7 two numbers whose meaning depends on the type. Field 9
			' gives the window.
			If ReadCount = 11 Then
				If UCase(Left(ValueString(1), 1)) = "W" Then
					dtfType = 1
					stack = ValueString(3)
					
					' For waveguide, field 5 is the cutoff frequency and field 7 the insertion
					' loss, and the coax values are set to -999.
					waveguideInsertLoss = CSng(Val(ValueString(7)))
					waveguideCutoffFreq = CSng(Val(ValueString(5)))
					Cablename = "N/A"
					insertionLoss = -999
					dielectricConstant = -999
				Else
					dtfType = 0
					' For coax, field 3 names the cable, field 5 is the dielectric constant and
					' field 7 the insertion loss.
					Cablename = ValueString(3)
					insertionLoss = CSng(Val(ValueString(7)))
					dielectricConstant = CSng(Val(ValueString(5)))
					stack = "N/A"
					waveguideInsertLoss = -999
					waveguideCutoffFreq = -999
				End If
				
				status = ValueString(9)
				' Only the first letter of the window name matters: R gives 0, N 1, L 2 and M 3.
				' Anything else becomes 0.
				Select Case Left(status, 1)
					Case "R"
						dtfWindow = 0
					Case "N"
						dtfWindow = 1
					Case "L"
						dtfWindow = 2
					Case "M"
						dtfWindow = 3
					Case Else
						dtfWindow = 0
				End Select
			Else
				' Without the 11-field line every DTF value takes its default: -999 for numbers
				' and N/A for names.
				dtfType = 0
				Cablename = "N/A"
				insertionLoss = -999
				dielectricConstant = -999
				stack = "N/A"
				waveguideInsertLoss = -999
				waveguideCutoffFreq = -999
				dtfWindow = 0
			End If
			
			tmp = LineInput(FileNumber)
			
			BreakLineIntoFields(tmp, delim, ValueString, ReadCount)
			' Time, date and designator sit in fields 1, 3 and 5 of a 7-field line. Otherwise they
			' are left empty.
			If ReadCount = 7 Then
				timestamp = ValueString(1)
				datestamp = ValueString(3)
				designator = ValueString(5)
			Else
				timestamp = ""
				datestamp = ""
				designator = ""
			End If
			
			tmp = LineInput(FileNumber)
			
			BreakLineIntoFields(tmp, delim, ValueString, ReadCount)
			If ReadCount = 7 Then
				' Bias tee keeps three states (-1 on, 0 off, -999 unknown), while output power
				' status is only on or off. These comparisons are case-sensitive, unlike the cal
				' ones.
				If Trim(ValueString(1)) = "ON" Then
					BiasTeeStatus = -1
				ElseIf Trim(ValueString(1)) = "OFF" Then 
					BiasTeeStatus = 0
				Else
					BiasTeeStatus = -999
				End If
				If Trim(ValueString(3)) = "ON" Then
					OutputPowerStatus = -1
				Else
					OutputPowerStatus = 0
				End If
				OutputPower = CSng(Val(ValueString(5)))
			Else
				' When the line lacks 7 fields, the defaults are bias tee unknown and output power
				' off at -30.
				BiasTeeStatus = -999
				OutputPowerStatus = 0
				OutputPower = -30
			End If
			
			' Characters 2 to 5 of the line just read decide whether one more line is skipped
			' before the last header line.
			If (Mid(tmp, 2, 4) = "5.30") Then
				'Version 5.30 format doesn't have the extra line of data.
			Else
				tmp = LineInput(FileNumber)
			End If
			'read in final line before dat set.
			tmp = LineInput(FileNumber)
			'End DAT header backwards compatibility section
			'************************************************************************************************************'
#End Region
		End If
		
		' delimiter check
		If InStr(tmp, ",") > 0 Then
			' The delimiter is chosen from the first data row alone and used for every later row.
			delim = ","
		Else
			delim = " "
		End If
		
		'tmp contains header line for data set.
		
		tmp = Trim(tmp)
		' Sized here too for a file without the GRAPH header, which skips the ReDim above.
		ReDim ValueString(20)
		' Fields 1 to 3 hold x, y and z of the first trace. Fields 4 and 5 hold y and z of a
		' second trace.
		BreakLineIntoFields(tmp, delim, ValueString, ReadCount)
		
		'ReadCount should be 3 for simple data or 5 for simple with complete gain
		FileTraceType = (ReadCount - 1) / 2
		' The division gives 1 for 3 fields and 2 for 5. Other counts are clamped to 1 to 2, so a
		' single-field row still counts as one trace.
		If FileTraceType < 1 Then
			FileTraceType = 1
		End If
		If FileTraceType > 2 Then
			FileTraceType = 2
		End If
		
		' Each array has room for 10 traces of 550 points, indices 0 to 549. A data section with
		' more rows raises an index error, which ends in err_Handler with a result of 0.
		ReDim xTrace(9, 549)
		ReDim yTrace(9, 549)
		ReDim zTrace(9, 549)
		
		If FileTraceType >= 1 Then
			' The line read before the loop becomes point 0.
			xTrace(0, 0) = Val(ValueString(1))
			yTrace(0, 0) = Val(ValueString(2))
			zTrace(0, 0) = Val(ValueString(3))
		End If
		If FileTraceType = 2 Then
			' The second trace shares the first trace's x value.
			xTrace(1, 0) = xTrace(0, 0)
			yTrace(1, 0) = Val(ValueString(4))
			zTrace(1, 0) = Val(ValueString(5))
		End If
		i = 0
		' Every line read advances i, so point i follows the line's position after point 0, even
		' though blank lines are not parsed.
		Do While Not EOF(FileNumber)
			i = i + 1
			LineIn = LineInput(FileNumber)
			If Trim(LineIn) <> "" Then
				BreakLineIntoFields(LineIn, delim, ValueString, ReadCount)
				If FileTraceType >= 1 Then
					xTrace(0, i) = Val(ValueString(1))
					yTrace(0, i) = Val(ValueString(2))
					zTrace(0, i) = Val(ValueString(3))
				End If
				If FileTraceType = 2 Then
					xTrace(1, i) = Val(ValueString(1))
					yTrace(1, i) = Val(ValueString(4))
					zTrace(1, i) = Val(ValueString(5))
				End If
			End If
		Loop 
		
		FileClose(FileNumber)
		' A file without the GRAPH header gives no point count, so it is the number of rows read.
		If tempNumPts = 0 Then tempNumPts = i + 1
		' The points are the traces' frequency (x), magnitude (y) and phase (z).
		Pub_freq_array = xTrace
		Pub_Mag_array = yTrace
		Pub_Phase_array = zTrace
		
		' Only a unit starting with G selects gigahertz (1e9). Every other unit is treated as
		' megahertz (1e6).
		If UCase(Left(FrequencyUnit, 1)) = "G" Then
			Pub_SiteMaster_Header(0).FreqMultiplierToHz = 1000000000
		Else
			Pub_SiteMaster_Header(0).FreqMultiplierToHz = 1000000
		End If
		
		MainTitle = DecodeSpecialChar(MainTitle)
		SubTitle = DecodeSpecialChar(SubTitle)
		
		Pub_SiteMaster_Header(0).dataPoints = tempNumPts
		Pub_SiteMaster_Header(0).domain = domain
		Pub_SiteMaster_Header(0).Measurement_Mode = measMode
		Pub_SiteMaster_Header(0).numTraces = FileTraceType
		
		' The first and last points, at indices 0 and dataPoints - 1, give the sweep range. With
		' 111 points the last is xTrace(0, 110).
		If domain = 1 Then
			'Following DTF start & stop values are distances in suitable units(Feet, Inch, etc.)
			Pub_SiteMaster_Header(0).startDistance = CDbl(xTrace(0, 0))
			Pub_SiteMaster_Header(0).stopDistance = CDbl(xTrace(0, tempNumPts - 1))
			'Initializing following values because there are no start & stop frequencies for DTF
			Pub_SiteMaster_Header(0).StartFrequency = 0
			Pub_SiteMaster_Header(0).StopFrequency = 0
			Pub_SiteMaster_Header(0).cwSweep = False
		Else
			
			Pub_SiteMaster_Header(0).StartFrequency = CDbl(xTrace(0, 0))
			Pub_SiteMaster_Header(0).StopFrequency = CDbl(xTrace(0, tempNumPts - 1))
			If Pub_SiteMaster_Header(0).StartFrequency = Pub_SiteMaster_Header(0).StopFrequency Then
				Pub_SiteMaster_Header(0).cwSweep = True
			End If
		End If
		
		Pub_SiteMaster_Header(0).scaleMin = scaleMin
		Pub_SiteMaster_Header(0).scaleMax = scaleMax
		Pub_SiteMaster_Header(0).limitValue = limitValue
		' Any nonzero limit flag turns on a single limit line.
		If limitStatus = 0 Then
			Pub_SiteMaster_Header(0).limitStatus = LIMIT_OFF
		Else
			Pub_SiteMaster_Header(0).limitStatus = LIMIT_SINGLE_ON
			limitvar = 2
		End If
		
		Pub_SiteMaster_Header(0).IcalStatusFlag = IcalStatusFlag
		Pub_SiteMaster_Header(0).calStatusFlag = calStatusFlag
		Pub_SiteMaster_Header(0).calType = calType
		Pub_SiteMaster_Header(0).timeStamp = timestamp
		Pub_SiteMaster_Header(0).dateStamp = datestamp
		Pub_SiteMaster_Header(0).designator = designator
		' The file's one-based marker numbers become zero-based indices, e.g. point 1 gives index
		' 0.
		Pub_SiteMaster_Header(0).marker1ArrayPoint = marker1ArrayPoint - 1
		Pub_SiteMaster_Header(0).marker2ArrayPoint = marker2ArrayPoint - 1
		Pub_SiteMaster_Header(0).marker3ArrayPoint = marker3ArrayPoint - 1
		Pub_SiteMaster_Header(0).marker4ArrayPoint = marker4ArrayPoint - 1
		Pub_SiteMaster_Header(0).marker5ArrayPoint = marker5ArrayPoint - 1
		Pub_SiteMaster_Header(0).marker6ArrayPoint = marker6ArrayPoint - 1
		Pub_SiteMaster_Header(0).marker1Frequency = marker1Frequency
		Pub_SiteMaster_Header(0).marker2Frequency = marker2Frequency
		Pub_SiteMaster_Header(0).marker3Frequency = marker3Frequency
		Pub_SiteMaster_Header(0).marker4Frequency = marker4Frequency
		Pub_SiteMaster_Header(0).marker5Frequency = marker5Frequency
		Pub_SiteMaster_Header(0).marker6Frequency = marker6Frequency
		' Only a status of exactly 1 switches a marker on.
		If marker1Status = 1 Then
			Pub_SiteMaster_Header(0).marker1Status = True
		Else
			Pub_SiteMaster_Header(0).marker1Status = False
		End If
		
		If marker2Status = 1 Then
			Pub_SiteMaster_Header(0).marker2Status = True
		Else
			Pub_SiteMaster_Header(0).marker2Status = False
		End If
		
		If marker3Status = 1 Then
			Pub_SiteMaster_Header(0).marker3Status = True
		Else
			Pub_SiteMaster_Header(0).marker3Status = False
		End If
		
		If marker4Status = 1 Then
			Pub_SiteMaster_Header(0).marker4Status = True
		Else
			Pub_SiteMaster_Header(0).marker4Status = False
		End If
		
		If marker5Status = 1 Then
			Pub_SiteMaster_Header(0).marker5Status = True
		Else
			Pub_SiteMaster_Header(0).marker5Status = False
		End If
		
		If marker6Status = 1 Then
			Pub_SiteMaster_Header(0).marker6Status = True
		Else
			Pub_SiteMaster_Header(0).marker6Status = False
		End If
		
		Pub_SiteMaster_Header(0).marker1Value = marker1Value
		Pub_SiteMaster_Header(0).marker2Value = marker2Value
		Pub_SiteMaster_Header(0).marker3Value = marker3Value
		Pub_SiteMaster_Header(0).marker4Value = marker4Value
		Pub_SiteMaster_Header(0).marker5Value = marker5Value
		Pub_SiteMaster_Header(0).marker6Value = marker6Value
		' Delta flags are stored per pair, so both markers of a pair get the same value.
		Pub_SiteMaster_Header(0).marker1DeltaStatus = marker12DeltaStatus
		Pub_SiteMaster_Header(0).marker2DeltaStatus = marker12DeltaStatus
		Pub_SiteMaster_Header(0).marker3DeltaStatus = marker34DeltaStatus
		Pub_SiteMaster_Header(0).marker4DeltaStatus = marker34DeltaStatus
		Pub_SiteMaster_Header(0).marker5DeltaStatus = marker56DeltaStatus
		Pub_SiteMaster_Header(0).marker6DeltaStatus = marker56DeltaStatus
		Pub_SiteMaster_Header(0).dtfType = dtfType
		Pub_SiteMaster_Header(0).dielectricConstant = dielectricConstant
		Pub_SiteMaster_Header(0).insertionLoss = insertionLoss
		Pub_SiteMaster_Header(0).WaveguideCutoffFreq = waveguideCutoffFreq
		Pub_SiteMaster_Header(0).WaveguideInsertLoss = waveguideInsertLoss
		Pub_SiteMaster_Header(0).dtfWindow = dtfWindow
		Pub_SiteMaster_Header(0).Cablename = Cablename
		Pub_SiteMaster_Header(0).FrequencyUnit = FrequencyUnit
		Pub_SiteMaster_Header(0).MeasurementUnit = MeasurementUnit
		If Pub_SiteMaster_Header(0).domain = 1 Then
			Pub_SiteMaster_Header(0).XAxisUnit = XAxisUnit
		Else
			Pub_SiteMaster_Header(0).XAxisUnit = FrequencyUnit
		End If
		
		' This decides cwSweep finally, overriding the value set above. It is true only for a
		' frequency-domain file whose first and last x values are equal.
		If (Pub_SiteMaster_Header(0).StartFrequency = Pub_SiteMaster_Header(0).StopFrequency) And Pub_SiteMaster_Header(0).domain = 0 Then
			Pub_SiteMaster_Header(0).cwSweep = True
		Else
			Pub_SiteMaster_Header(0).cwSweep = False
		End If
		' The corrected-gain state (1, 0 or -999) is stored in DitherStatus.
		Pub_SiteMaster_Header(0).DitherStatus = correctedGainStatus
		Pub_SiteMaster_Header(0).OutputPowerStatus = OutputPowerStatus
		Pub_SiteMaster_Header(0).OutputPower = OutputPower
		Pub_SiteMaster_Header(0).BiasTeeStatus = BiasTeeStatus
		If ThickLinesStatus = 1 Then
			Pub_SiteMaster_Header(0).thickLines = True
		Else
			Pub_SiteMaster_Header(0).thickLines = False
		End If
		
		' axis labels for the sitemaster data file
		Dim hID As Integer
		hID = HEADER_POINTER
		' rangeStr shows the span with its unit: a start of 800 and stop of 1000 in MHz gives
		' 800.0 - 1000.0 MHz. Modes not listed leave the labels unchanged.
		If Pub_SiteMaster_Header(hID).domain = 1 Then
			rangeStr = Format(Pub_SiteMaster_Header(hID).startDistance, "0.0#") & " - " & Format(Pub_SiteMaster_Header(hID).stopDistance, "0.0#") & " " & FrequencyUnit
			Select Case Pub_SiteMaster_Header(hID).Measurement_Mode
				Case 0
					Pub_SiteMaster_Header(hID).YAxisLabel = "dB"
					Pub_SiteMaster_Header(hID).XAxisLabel = "Distance (" & rangeStr & ")"
					Pub_SiteMaster_Header(hID).XAxisUnit = FrequencyUnit
					Pub_SiteMaster_Header(hID).MeasurementUnit = "dB"
				Case 1
					Pub_SiteMaster_Header(hID).YAxisLabel = "VSWR"
					Pub_SiteMaster_Header(hID).XAxisLabel = "Distance (" & rangeStr & ")"
					Pub_SiteMaster_Header(hID).XAxisUnit = FrequencyUnit
					Pub_SiteMaster_Header(hID).MeasurementUnit = ""
			End Select
		Else
			rangeStr = Format(Pub_SiteMaster_Header(hID).StartFrequency, "0.0##") & " - " & Format(Pub_SiteMaster_Header(hID).StopFrequency, "0.0##") & " " & FrequencyUnit
			Select Case Pub_SiteMaster_Header(hID).Measurement_Mode
				Case 0
					Pub_SiteMaster_Header(hID).YAxisLabel = "dB"
					Pub_SiteMaster_Header(hID).XAxisLabel = "Frequency (" & rangeStr & ")"
					Pub_SiteMaster_Header(hID).XAxisUnit = FrequencyUnit
					Pub_SiteMaster_Header(hID).MeasurementUnit = "dB"
				Case 1
					Pub_SiteMaster_Header(hID).YAxisLabel = "VSWR"
					Pub_SiteMaster_Header(hID).XAxisLabel = "Frequency (" & rangeStr & ")"
					Pub_SiteMaster_Header(hID).XAxisUnit = FrequencyUnit
					Pub_SiteMaster_Header(hID).MeasurementUnit = ""
				Case 6
					Pub_SiteMaster_Header(hID).YAxisLabel = "dB"
					Pub_SiteMaster_Header(hID).XAxisLabel = "Frequency (" & rangeStr & ")"
					Pub_SiteMaster_Header(hID).XAxisUnit = FrequencyUnit
					Pub_SiteMaster_Header(hID).MeasurementUnit = "dB"
				Case 4
					Pub_SiteMaster_Header(hID).YAxisLabel = "milliRho"
					Pub_SiteMaster_Header(hID).XAxisLabel = "Frequency (" & rangeStr & ")"
					Pub_SiteMaster_Header(hID).XAxisUnit = FrequencyUnit
					Pub_SiteMaster_Header(hID).MeasurementUnit = "mRho"
				Case 3
					Pub_SiteMaster_Header(hID).YAxisLabel = ""
					Pub_SiteMaster_Header(hID).XAxisLabel = "Frequency (" & rangeStr & ")"
					Pub_SiteMaster_Header(hID).XAxisUnit = FrequencyUnit
					Pub_SiteMaster_Header(hID).MeasurementUnit = ""
				Case 10
					Pub_SiteMaster_Header(hID).YAxisLabel = "dB"
					Pub_SiteMaster_Header(hID).XAxisLabel = "Frequency (" & rangeStr & ")"
					Pub_SiteMaster_Header(hID).XAxisUnit = FrequencyUnit
					Pub_SiteMaster_Header(hID).MeasurementUnit = "dB"
				Case 7
					Pub_SiteMaster_Header(hID).YAxisLabel = "dB"
					Pub_SiteMaster_Header(hID).XAxisLabel = "Frequency (" & rangeStr & ")"
					Pub_SiteMaster_Header(hID).XAxisUnit = FrequencyUnit
					Pub_SiteMaster_Header(hID).MeasurementUnit = "dB"
				Case 9
					Pub_SiteMaster_Header(hID).YAxisLabel = "dBm"
					Pub_SiteMaster_Header(hID).XAxisLabel = "Frequency (" & rangeStr & ")"
					Pub_SiteMaster_Header(hID).XAxisUnit = FrequencyUnit
					Pub_SiteMaster_Header(hID).MeasurementUnit = "dBm"
			End Select
		End If
		
		Pub_SiteMaster_Header(0).MainTitle = MainTitle
		Pub_SiteMaster_Header(0).SubTitle = SubTitle
		' The X label from the Select Case survives only when XAxisTitle is exactly MHz. The Y
		' label is replaced by YAxisTitle in every case.
		If XAxisTitle = "MHz" Then
		Else
			Pub_SiteMaster_Header(0).XAxisLabel = XAxisTitle
		End If
		Pub_SiteMaster_Header(0).YAxisLabel = YAxisTitle
		Pub_SiteMaster_Header(0).YAxisStyle = YAxisStyle
		Pub_SiteMaster_Header(0).YAxisTicks = YAxisTicks
		Pub_SiteMaster_Header(0).FontFamily = FontFamily
		
		' copy header 0 to header 1
		If Pub_SiteMaster_Header(0).numTraces = 2 Then
			' Slot 1 is written only for two-trace files; a single-trace read leaves it as it was.
			Pub_SiteMaster_Header(1) = Pub_SiteMaster_Header(0)
		End If
		
		Read_DAT_File = 1
		Exit Function
		
' Any run-time error after the open ends here with a return value of 0, and the file is closed.
err_Handler: 
		FileClose(FileNumber)
		Read_DAT_File = TRACEFMT_INIT
		
	End Function
End Module
