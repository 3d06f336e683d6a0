' Builds one text export in memory from up to ten measured traces, as CRLF-separated KEY=VALUE
' lines. prepare_plotdata_string first has frmConversion copy each trace's header and points from
' the public arrays into this module's traceHeader, traceFreq, traceMag and tracePhase fields. For
' each trace it then appends a header block, a setup block read from Pub_SiteMaster_Header, and
' marker, limit and data sections. The copy calls must come before any read, because the trace
' count itself is read from trace 0's copied header. The result comes back whole, or as the text
' Error if a later step fails.
Option Strict Off
Option Explicit On
Imports System.Text.RegularExpressions
Imports System.Globalization

Partial Module File_IO
    ' The trace headers and points that prepare_plotdata_string reads. frmConversion's
    ' Copy_Trace_Header_From_Public and Copy_Trace_Data_From_Public fill them from the Pub_ arrays.
    Friend traceHeader(9) As Object
    ''' <summary>
    ''' These arrays are indexed by trace and then point: ten traces of 550 points each. A
    ''' dataPoints or marker point above 549, or a trace count above 10, raises an index error.
    ''' </summary>
    Friend traceFreq(9, 549) As Object
    Friend traceMag(9, 549) As Object
    Friend tracePhase(9, 549) As Object

    ''' <summary>
    ''' Returns the export for every trace as one string, with no line break after the last point.
    ''' When the trace count is 0, no section is built and the empty string is returned.
    ''' </summary>
    Public Function prepare_plotdata_string() As String
        Dim idx As Short
        Dim i As Short, j As Short, k As Short
        Dim TempDateStr As String
        Dim strMeasurementUnit As String
        Dim capturedate As Date
        Dim tempstr, strYAxisUnit As String
        Dim PhaseValue As Double

        Dim L_Count As Short

        ' idx is still 0 here, so these calls fill entry 0 alone, which must be loaded before
        ' numTraces can be read from it. The loop below copies entry 0 again along with the rest.
        Call frmConversion.DefInstance.Copy_Trace_Data_From_Public(idx, idx)
        Call frmConversion.DefInstance.Copy_Trace_Header_From_Public(idx, idx)

        ' The count from trace 0 governs every loop below. Above 10 the copy loop runs past the
        ' arrays, and because the error handler is not yet active, that error reaches the caller
        ' instead of returning Error.
        L_Count = traceHeader(0).numTraces
        For idx = 0 To L_Count - 1
            Call frmConversion.DefInstance.Copy_Trace_Data_From_Public(idx, idx)
            Call frmConversion.DefInstance.Copy_Trace_Header_From_Public(idx, idx)
        Next

        ' From here on any runtime error, such as a marker index outside 0 to 549 or an
        ' unparseable date, jumps to ErrHandler and drops the text built so far.
        On Error GoTo ErrHandler
        tempstr = ""

        ' Mode and domain are taken from trace 0 alone, even when later traces hold other values.
        j = traceHeader(0).Measurement_Mode
        i = traceHeader(0).domain

        If (i = 0) Then
            strYAxisUnit = "Frequency(" & traceHeader(0).XAxisUnit & ")"
        Else
            strYAxisUnit = "Distance(" & traceHeader(0).XAxisUnit & ")"
        End If

        'Amplitude
        Select Case j
            Case 0
                strMeasurementUnit = "dB"
            Case 1
                strMeasurementUnit = "VSWR"
            Case 4
                strMeasurementUnit = "milliRho"

            Case 6
                strMeasurementUnit = "dB"
            Case 9
                ' Mode 9 takes its unit from SA_Amplitude_Units: 0 to 3 map to dBm, dBV, dBmV and
                ' dBuV, and any other value falls back to dBm. Modes other than 1, 4 and 9 give
                ' dB.
                Select Case CShort(traceHeader(0).SA_Amplitude_Units)
                    Case 0
                        strMeasurementUnit = "dBm"
                    Case 1
                        strMeasurementUnit = "dBV"
                    Case 2
                        strMeasurementUnit = "dBmV"
                    Case 3
                        strMeasurementUnit = "dBuV"
                    Case Else
                        strMeasurementUnit = "dBm"
                End Select
            Case 7
                strMeasurementUnit = "dB"
            Case 10
                strMeasurementUnit = "dB"

            Case Else
                strMeasurementUnit = "dB"

        End Select

        'Datalines
        For k = 0 To L_Count - 1
            ' Date and time are joined with a single space and upper-cased before parsing.
            TempDateStr = (traceHeader(k).dateStamp.Trim() & " " & traceHeader(k).timeStamp.Trim()).ToUpper
            ' A leading 0 or 1 means a numeric month, so the first pattern is used. Any other
            ' first character is read as a month abbreviation by the MMM pattern. A string
            ' matching neither pattern raises an error, and the method returns Error.
            If System.Text.RegularExpressions.Regex.IsMatch(TempDateStr, "^[0-1]") Then
                ' The invariant culture keeps "/" and the month names the same on every machine,
                ' and HH takes the hours 00 to 23 that the files hold.
                capturedate = DateTime.ParseExact(TempDateStr, "MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
            Else
                capturedate = DateTime.ParseExact(TempDateStr, "MMM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
            End If

            ' Each trace opens with a <RENDALOR> header built from its own traceHeader entry.
            ' Format with hh gives a 12-hour clock without AM or PM, so 14:05:09 becomes 02-05-09.
            ' BASE_VER and APP_VER both carry FirmwareVersion, and CHECKSUM is fixed at ten zeros.
            ' Three CRLFs end the block, leaving two blank lines.
            tempstr = tempstr & "<RENDALOR>" & Chr(13) & Chr(10) & "SN=" & Trim(traceHeader(k).SiteMasterSerialNum) & Chr(13) & Chr(10) & "TYPE=DATA" & Chr(13) & Chr(10) & "DESCR=" & Trim(traceHeader(k).SubTitle) & Chr(13) & Chr(10) & "DATE=" & Format(capturedate, "yyyy-MM-dd") & "-xx-" & Format(capturedate, "hh-mm-ss") & Chr(13) & Chr(10) & "BASE_VER=" & Trim(traceHeader(k).FirmwareVersion) & Chr(13) & Chr(10) & "APP_NAME=SPA" & Chr(13) & Chr(10) & "APP_VER=" & Trim(traceHeader(k).FirmwareVersion) & Chr(13) & Chr(10) & "APP_MODE=" & Chr(13) & Chr(10) & "CHECKSUM=0000000000" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Chr(13) & Chr(10)

            tempstr = tempstr & "# Begin SPA Setup" & Chr(13) & Chr(10) & "<APP_SETUP>" & Chr(13) & Chr(10)
            ' The setup and marker values come from trace k's own header. With start 100 and stop
            ' 200, CENTER_FREQ is 150.000000 and SPAN is 100.000000.
            tempstr = tempstr & "UNITS=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "CENTER_FREQ=" & Format((Pub_SiteMaster_Header(k).StopFrequency + Pub_SiteMaster_Header(k).StartFrequency) / 2, "0.000000") & Chr(13) & Chr(10) & "SPAN=" & Format((Pub_SiteMaster_Header(k).StopFrequency - Pub_SiteMaster_Header(k).StartFrequency), "0.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "RBW=" & Format(Pub_SiteMaster_Header(k).RBW, "0.000000") & Chr(13) & Chr(10) & "VBW=" & Format(Pub_SiteMaster_Header(k).VBW, "0.000000") & Chr(13) & Chr(10) & "START_FREQ=" & Format(Pub_SiteMaster_Header(k).StartFrequency, "0.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "STOP_FREQ=" & Format(Pub_SiteMaster_Header(k).StopFrequency, "0.000000") & Chr(13) & Chr(10) & "REFERENCE_LEVEL=" & Format(Pub_SiteMaster_Header(k).scaleMax, "0.000000") & Chr(13) & Chr(10) & "REF_LEVEL_OFFSET=" & Format(Pub_SiteMaster_Header(k).ReferenceLevelOffset, "0.000000") & Chr(13) & Chr(10)
            ' SCALE is the magnitude of scaleMin divided by 10 and rounded, so a scaleMin of -80
            ' gives 8.000000. Math.Round rounds halves to even, so -25 gives 2.000000.
            tempstr = tempstr & "SCALE=" & Format(Math.Abs(Math.Round(Pub_SiteMaster_Header(k).scaleMin / 10)), "0.000000") & Chr(13) & Chr(10) & "DETECTION=" & Format(Pub_SiteMaster_Header(k).SA_Detection_Algorithm, "0.000000") & Chr(13) & Chr(10) & "TRACE_AVERAGE=" & Format(Pub_SiteMaster_Header(k).AveValue, "0.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "SCALE_TYPE=" & Format(Pub_SiteMaster_Header(k).ScaleType, "0.000000") & Chr(13) & Chr(10)

            ' An empty value is replaced by 0 in the shared Pub_SiteMaster_Header entry itself.
            ' The number format below then gets a number, and later readers of that entry also see
            ' 0.
            If Pub_SiteMaster_Header(k).ChannelPowervalue = "" Then
                Pub_SiteMaster_Header(k).ChannelPowervalue = 0
            End If
            tempstr = tempstr & "LIMIT_TYPE=" & Format(Pub_SiteMaster_Header(k).limitType, "0.000000") & Chr(13) & Chr(10) & "LIMIT_STATE=" & Format(Pub_SiteMaster_Header(k).limitStatus, "0.000000") & Chr(13) & Chr(10) & "ANTENNA=" & Format(0, "0.000000") & Chr(13) & Chr(10)
            ' INPUT_ATTEN is the stored Attenuation times 1000, so an Attenuation of 10 is written
            ' as 10000.000000.
            tempstr = tempstr & "INPUT_ATTEN=" & Format(Pub_SiteMaster_Header(k).Attenuation * 1000, "0.000000") & Chr(13) & Chr(10) & "OCC_BW_METHOD=" & Format(Pub_SiteMaster_Header(k).OCC_BW_Method, "0.000000") & Chr(13) & Chr(10) & "OCC_BW_PERCENT=" & Format(Pub_SiteMaster_Header(k).OCC_BW_Percent, "0.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "OCC_BW_DBC=" & Format(Pub_SiteMaster_Header(k).OCC_BW_dBc, "0.000000") & Chr(13) & Chr(10) & "OCC_BW_VALUE=" & Format(Pub_SiteMaster_Header(k).OCC_Status, "0.000000") & Chr(13) & Chr(10) & "CH_PWR_WIDTH=" & Format(Pub_SiteMaster_Header(k).ChannelPowerDensity, "0.000000") & Chr(13) & Chr(10)
            ' ChannelSpacing feeds both CH_PWR_SPACING here and ACPR_CHANNEL_SPACING below.
            tempstr = tempstr & "CH_PWR_SPACING=" & Format(Pub_SiteMaster_Header(k).ChannelSpacing, "0.000000") & Chr(13) & Chr(10) & "CH_PWR_VALUE=" & Format(Pub_SiteMaster_Header(k).ChannelPowervalue, "0.000000") & Chr(13) & Chr(10)

            tempstr = tempstr & "CH_PWR_DENSITY=" & Format(Pub_SiteMaster_Header(k).CpDvalue, "0.000000") & Chr(13) & Chr(10) & "ACPR_MAIN_CH_BW=" & Format(Pub_SiteMaster_Header(k).MainChannelBW, "0.000000") & Chr(13) & Chr(10) & "ACPR_ADJC_CH_BW=" & Format(Pub_SiteMaster_Header(k).AdjacentChannelBW, "0.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "ACPR_CHANNEL_SPACING=" & Format(Pub_SiteMaster_Header(k).ChannelSpacing, "0.000000") & Chr(13) & Chr(10) & "ACPR_MAIN_CH_PWR=" & Format(Pub_SiteMaster_Header(k).MainChannelPWR, "0.000000") & Chr(13) & Chr(10) & "ACPR_UPPER_CH_PWR=" & Format(Pub_SiteMaster_Header(k).UpperChannelPWR, "0.000000") & Chr(13) & Chr(10)
            ' TRACE_SELECTED here and TRACE_COUNT below both carry numTraces.
            tempstr = tempstr & "ACPR_LOWER_CH_PWR=" & Format(Pub_SiteMaster_Header(k).LowerChannelPWR, "0.000000") & Chr(13) & Chr(10) & "TRACE_SELECTED=" & Format(Pub_SiteMaster_Header(k).numTraces, "0.000000") & Chr(13) & Chr(10) & "TRACE_MODE=" & Format(Pub_SiteMaster_Header(k).Measurement_Mode, "0.000000") & Chr(13) & Chr(10)

            ' This is the same empty-to-0 replacement as for ChannelPowervalue, and it also
            ' persists in the shared header.
            If Pub_SiteMaster_Header(k).CtoICarTraceSignalType = "" Then
                Pub_SiteMaster_Header(k).CtoICarTraceSignalType = 0
            End If
            tempstr = tempstr & "CI_C_TYPE=" & Format(Pub_SiteMaster_Header(k).CtoICarTraceSignalType, "0.000000") & Chr(13) & Chr(10) & "CI_C_VALUE=" & Format(Pub_SiteMaster_Header(k).CtoICvalue, "0.000000") & Chr(13) & Chr(10) & "CI_I_BB_VALUE=" & Format(Pub_SiteMaster_Header(k).CtoIBroadband, "0.000000") & Chr(13) & Chr(10) & "UI_DATA_POINTS=" & Format(Pub_SiteMaster_Header(k).dataPoints, "0.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "CI_I_NB_VALUE=" & Format(Pub_SiteMaster_Header(k).CtoINBFHSS, "0.000000") & Chr(13) & Chr(10) & "LIMIT_VALUE=" & Format(Pub_SiteMaster_Header(k).limitValue, "0.000000") & Chr(13) & Chr(10) & "IMPEDANCE=" & Format(Pub_SiteMaster_Header(k).Impedance, "0.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "TRACE_COUNT=" & Format(Pub_SiteMaster_Header(k).numTraces, "0.000000") & Chr(13) & Chr(10) & "TRIGGER_TYPE=" & Format(Pub_SiteMaster_Header(k).TriggerType, "0.000000") & Chr(13) & Chr(10) & "VIDEO_TRIGGER_LEVEL=" & Format(Pub_SiteMaster_Header(k).VideoTriggerLevel, "0.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "TRIGGER_POSITION=" & Format(Pub_SiteMaster_Header(k).TriggerPosition, "0.000000") & Chr(13) & Chr(10) & "CAL_STATUS=" & Format(Pub_SiteMaster_Header(k).calStatusFlag, "0.000000") & Chr(13) & Chr(10)

            tempstr = tempstr & "GPS_LATITUDE=" & Format(Pub_SiteMaster_Header(k).GPSLatitude, "0.000000") & Chr(13) & Chr(10) & "GPS_LONGITUDE=" & Format(Pub_SiteMaster_Header(k).GPSLongitude, "0.000000") & Chr(13) & Chr(10) & "GPS_ALTITUDE=" & Format(Pub_SiteMaster_Header(k).GPSAltitude, "0.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "GPS_LONGITUDE_MIN=" & Format(Pub_SiteMaster_Header(k).GPSLongitudeMin, "0.000000") & Chr(13) & Chr(10) & "GPS_LATITUDE_MIN=" & Format(Pub_SiteMaster_Header(k).GPSLatitudeMin, "0.000000") & Chr(13) & Chr(10)

            tempstr = tempstr & "MIN_RSSI=" & Format(Pub_SiteMaster_Header(k).MinRSSI, "0.000000") & Chr(13) & Chr(10) & "MAX_RSSI=" & Format(Pub_SiteMaster_Header(k).MaxRSSI, "0.000000") & Chr(13) & Chr(10) & "MEASURE_DURATION=" & Format(Pub_SiteMaster_Header(k).MeasDuration, "0.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "SIGNAL_STD_UP_OR_DOWN=" & Format(Pub_SiteMaster_Header(k).UPorDownLinkSignalStd, "0.000000") & Chr(13) & Chr(10) & "SWEEP_POINT_INTERVAL=" & Format(Pub_SiteMaster_Header(k).SweepPointInterval, "0.000000") & Chr(13) & Chr(10)

            tempstr = tempstr & "START_GPS_LATITUDE=" & Format(Pub_SiteMaster_Header(k).StartGPSLatitude, "0.000000") & Chr(13) & Chr(10) & "START_GPS_LONGITUDE=" & Format(Pub_SiteMaster_Header(k).StartGPSLongitude, "0.000000") & Chr(13) & Chr(10) & "START_GPS_ALTITUDE=" & Format(Pub_SiteMaster_Header(k).StartGPSAltitude, "0.000000") & Chr(13) & Chr(10)
            ' SIGNAL_STD_UP_OR_DOWN is written a second time here, and the extra CRLF leaves a
            ' blank line before the marker section.
            tempstr = tempstr & "SIGNAL_STD_UP_OR_DOWN=" & Format(Pub_SiteMaster_Header(k).UPorDownLinkSignalStd, "0.000000") & Chr(13) & Chr(10) & Chr(13) & Chr(10)

            tempstr = tempstr & "# Begin SPA Marker Data" & Chr(13) & Chr(10) & "<APP_CONFIG>" & Chr(13) & Chr(10)
            ' Each of the six markers uses its trimmed markerNArrayPoint string as the point index
            ' into traceFreq, converted late-bound under Option Strict Off. Marker N becomes
            ' entries numbered N-1. The reference and delta entries get the same point and
            ' frequency, with magnitude, percent and flags fixed at 0. The ###.000000 pattern
            ' prints no zero before the point, so 0.5 is written .500000.
            tempstr = tempstr & "MKR_REF_FREQN0=" & Format(traceFreq(k, Trim(Pub_SiteMaster_Header(k).marker1ArrayPoint)), "###.000000") & Chr(13) & Chr(10) & "MKR_REF_POINT0=" & Trim(Pub_SiteMaster_Header(k).marker1ArrayPoint) & Chr(13) & Chr(10) & "MKR_REF_MAGNT0=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "MKR_REF_PRCNT0=0" & Chr(13) & Chr(10) & "MKR_REF_FLAGS0=0" & Chr(13) & Chr(10) & "MKR_DLT_FREQN0=" & Format(traceFreq(k, Trim(Pub_SiteMaster_Header(k).marker1ArrayPoint)), "###.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "MKR_DLT_POINT0=" & Trim(Pub_SiteMaster_Header(k).marker1ArrayPoint) & Chr(13) & Chr(10) & "MKR_DLT_MAGNT0=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "MKR_DLT_PRCNT0=0" & Chr(13) & Chr(10) & "MKR_DLT_FLAGS0=0" & Chr(13) & Chr(10) & "MKR_REF_FREQN1=" & Format(traceFreq(k, Trim(Pub_SiteMaster_Header(k).marker2ArrayPoint)), "###.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "MKR_REF_POINT1=" & Trim(Pub_SiteMaster_Header(k).marker2ArrayPoint) & Chr(13) & Chr(10) & "MKR_REF_MAGNT1=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "MKR_REF_PRCNT1=0" & Chr(13) & Chr(10) & "MKR_REF_FLAGS1=0" & Chr(13) & Chr(10) & "MKR_DLT_FREQN1=" & Format(traceFreq(k, Trim(Pub_SiteMaster_Header(k).marker2ArrayPoint)), "###.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "MKR_DLT_POINT1=" & Trim(Pub_SiteMaster_Header(k).marker2ArrayPoint) & Chr(13) & Chr(10) & "MKR_DLT_MAGNT1=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "MKR_DLT_PRCNT1=0 " & Chr(13) & Chr(10) & "MKR_DLT_FLAGS1=0" & Chr(13) & Chr(10) & "MKR_REF_FREQN2=" & Format(traceFreq(k, Trim(Pub_SiteMaster_Header(k).marker3ArrayPoint)), "###.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "MKR_REF_POINT2=" & Trim(Pub_SiteMaster_Header(k).marker3ArrayPoint) & Chr(13) & Chr(10) & "MKR_REF_MAGNT2=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "MKR_REF_PRCNT2=0" & Chr(13) & Chr(10) & "MKR_REF_FLAGS2=0" & Chr(13) & Chr(10)
            tempstr = tempstr & "MKR_DLT_FREQN2=" & Format(traceFreq(k, Trim(Pub_SiteMaster_Header(k).marker3ArrayPoint)), "###.000000") & Chr(13) & Chr(10) & "MKR_DLT_POINT2=" & Trim(Pub_SiteMaster_Header(k).marker3ArrayPoint) & Chr(13) & Chr(10) & "MKR_DLT_MAGNT2=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "MKR_DLT_PRCNT2=0" & Chr(13) & Chr(10) & "MKR_DLT_FLAGS2=0" & Chr(13) & Chr(10)
            tempstr = tempstr & "MKR_REF_FREQN3=" & Format(traceFreq(k, Trim(Pub_SiteMaster_Header(k).marker4ArrayPoint)), "###.000000") & Chr(13) & Chr(10) & "MKR_REF_POINT3=" & Trim(Pub_SiteMaster_Header(k).marker4ArrayPoint) & Chr(13) & Chr(10) & "MKR_REF_MAGNT3=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "MKR_REF_PRCNT3=0" & Chr(13) & Chr(10)
            tempstr = tempstr & "MKR_REF_FLAGS3=0" & Chr(13) & Chr(10) & "MKR_DLT_FREQN3=" & Format(traceFreq(k, Trim(Pub_SiteMaster_Header(k).marker4ArrayPoint)), "###.000000") & Chr(13) & Chr(10) & "MKR_DLT_POINT3=" & Trim(Pub_SiteMaster_Header(k).marker4ArrayPoint) & Chr(13) & Chr(10) & "MKR_DLT_MAGNT3=" & Format(0, "0.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "MKR_DLT_PRCNT3=0" & Chr(13) & Chr(10) & "MKR_DLT_FLAGS3=0" & Chr(13) & Chr(10) & "MKR_REF_FREQN4=" & Format(traceFreq(k, Trim(Pub_SiteMaster_Header(k).marker5ArrayPoint)), "###.000000") & Chr(13) & Chr(10) & "MKR_REF_POINT4=" & Trim(Pub_SiteMaster_Header(k).marker5ArrayPoint) & Chr(13) & Chr(10)
            tempstr = tempstr & "MKR_REF_MAGNT4=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "MKR_REF_PRCNT4=0" & Chr(13) & Chr(10) & "MKR_REF_FLAGS4=0" & Chr(13) & Chr(10) & "MKR_DLT_FREQN4=" & Format(traceFreq(k, Trim(Pub_SiteMaster_Header(k).marker5ArrayPoint)), "###.000000") & Chr(13) & Chr(10) & "MKR_DLT_POINT4=" & Trim(Pub_SiteMaster_Header(k).marker5ArrayPoint) & Chr(13) & Chr(10)
            tempstr = tempstr & "MKR_DLT_MAGNT4=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "MKR_DLT_PRCNT4=0" & Chr(13) & Chr(10) & "MKR_DLT_FLAGS4=0" & Chr(13) & Chr(10) & "MKR_REF_FREQN5=" & Format(traceFreq(k, Trim(Pub_SiteMaster_Header(k).marker6ArrayPoint)), "###.000000") & Chr(13) & Chr(10) & "MKR_REF_POINT5=" & Trim(Pub_SiteMaster_Header(k).marker6ArrayPoint) & Chr(13) & Chr(10)
            tempstr = tempstr & "MKR_REF_MAGNT5=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "MKR_REF_PRCNT5=0" & Chr(13) & Chr(10) & "MKR_REF_FLAGS5=0" & Chr(13) & Chr(10) & "MKR_DLT_FREQN5=" & Format(traceFreq(k, Trim(Pub_SiteMaster_Header(k).marker6ArrayPoint)), "###.000000") & Chr(13) & Chr(10)
            tempstr = tempstr & "MKR_DLT_POINT5=" & Trim(Pub_SiteMaster_Header(k).marker6ArrayPoint) & Chr(13) & Chr(10) & "MKR_DLT_MAGNT5=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "MKR_DLT_PRCNT5=0" & Chr(13) & Chr(10) & "MKR_DLT_FLAGS5=0" & Chr(13) & Chr(10) & Chr(13) & Chr(10)

            ' Both limit blocks are written with zero values and zero point counts, whatever the
            ' header's limit fields hold.
            tempstr = tempstr & "# Begin SPA Limit Data" & Chr(13) & Chr(10) & "# Upper Limit" & Chr(13) & Chr(10) & "LIM_LFLAGS_UP-1=0" & Chr(13) & Chr(10) & "LIM_CURFRQ_UP-1=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "LIM_CURMAG_UP-1=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "LIM_NUMPTS_UP-1=0" & Chr(13) & Chr(10) & Chr(13) & Chr(10)
            tempstr = tempstr & "# Lower Limit" & Chr(13) & Chr(10) & "LIM_LFLAGS_LO-1=0" & Chr(13) & Chr(10) & "LIM_CURFRQ_LO-1=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "LIM_CURMAG_LO-1=" & Format(0, "0.000000") & Chr(13) & Chr(10) & "LIM_NUMPTS_LO-1=0" & Chr(13) & Chr(10) & Chr(13) & Chr(10)

            tempstr = tempstr & "# Begin SPA Data" & Chr(13) & Chr(10) & "<APP_DATA>" & Chr(13) & Chr(10)
            ' idx is reused here as the point counter. A dataPoints of 0 leaves the section empty,
            ' and a value above 550 indexes past the arrays and ends in Error.
            For idx = 0 To traceHeader(k).dataPoints - 1
                ' Phase is folded toward -180 to 180 by a single 360 step, so 190 becomes -170. A
                ' value beyond 540 in either direction stays outside that range.
                PhaseValue = tracePhase(k, idx)
                If PhaseValue > 180 Then
                    PhaseValue = PhaseValue - 360
                Else
                    If (PhaseValue < (-180)) Then
                        PhaseValue = PhaseValue + 360
                    End If
                End If

                ' The last point gets no CRLF here. One is added below when another trace follows.
                If (traceHeader(k).dataPoints - 1) = idx Then
                    ' Points are numbered from 1. Str gives a leading space for positive numbers,
                    ' which Trim removes, so idx 0 becomes P_1. A point of -45.25 at 1500.5 is
                    ' written P_1=-45.250000 , 1500.500000 MHz.
                    tempstr = tempstr & "P_" & Trim(Str(idx + 1)) & "=" & Format(traceMag(k, idx), "###.000000") & " , " & Format(traceFreq(k, idx), "###.000000") & " MHz"
                Else
                    tempstr = tempstr & "P_" & Trim(Str(idx + 1)) & "=" & Format(traceMag(k, idx), "###.000000") & " , " & Format(traceFreq(k, idx), "###.000000") & " MHz" & Chr(13) & Chr(10)
                End If
            Next idx

            ' Only one CRLF separates traces, so the next <RENDALOR> starts on the line right
            ' after the last point, with no blank line between. The final trace ends without a
            ' line break.
            If (k <> L_Count - 1) Then
                tempstr = tempstr & Chr(13) & Chr(10)
            End If
        Next k
        Return tempstr
ErrHandler:
        ' Any trapped failure gives the caller the literal text Error, never a partial export.
        Return "Error"
    End Function

End Module
