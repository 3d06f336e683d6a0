' Parses the text of a saved GRAPH data file into the shared per-trace header records and the
' frequency, magnitude and phase arrays, and returns a status code. The first field must be GRAPH
' followed by a version number. That version decides which fields the file holds, and the model
' number, firmware text and measurement mode decide further optional blocks, so every SInput call
' must stay in exactly the order the file was written. After each header and its data points are
' read, axis labels and units are derived from the header. One bandwidth case restarts the whole
' parse from the top with a flag set, and any error raised while the handler is active returns the
' error status.
Option Strict Off
Option Explicit On

Partial Module File_IO


    ' whole file for DAT parse after trace data read

    Public Function Parse_DAT_String(ByRef Input_string As String) As Short


        Dim TxMetrics_return As Double
        ' Working copy of the input text that the SInput calls read from. Only this local is
        ' passed to SInput, and strings are immutable, so Input_string still holds the full text
        ' when the parse restarts.
        Dim DAT_string As String

        ' Trace index for the outer loop. indx is always set equal to ptr, so header fields, which
        ' use indx, and the point arrays, which use ptr, refer to the same trace.
        Dim ptr As Short
        Dim indx As Short
        ' Short index shared by the limit-segment loops, the discarded-field loops and the
        ' data-point loop.
        Dim tmp_indx As Short
        Dim tempString1 As String
        Dim freqtempstring As String
        Dim freqstring As String
        Dim distunitstring As String
        ' Number of traces after clamping to the range 1 to 10, which is the first dimension of
        ' the point arrays.
        Dim temp_int As Short
        ' Extra calibration flag that is read only from version 2.9 and used only for some models
        ' at that version or later.
        Dim temp_int2 As Short
        ' Flags for markers 3 to 6. Markers 1 and 2 reuse tempshort3 and tempshort5, which also
        ' serve as scratch for several other flags, so each flag must be consumed before the next
        ' read overwrites it.
        Dim marker6Flag As Short
        Dim marker5Flag As Short
        Dim tempshort3 As Short
        Dim marker4Flag As Short
        Dim tempshort5 As Short
        Dim marker3Flag As Short

        ' Numeric file version taken from the GRAPH field. Almost every optional block is gated on
        ' it, and it is copied to SiteConstants only on success.
        Dim temp_version As Double
        ' 0 on the first pass and 1 after the bandwidth check has forced a restart. It is set
        ' before the restart label, so it survives the jump and lets the restart happen only once.
        Dim temp_bandwidth_changed As Double
        Dim Filever As String
        Dim url As String

        ' The arrays are reallocated for 10 traces of 550 points (indices 0 to 9 and 0 to 549),
        ' which discards earlier contents. This happens before the restart label, so a restart
        ' overwrites the arrays point by point instead of clearing them again.
        ReDim Pub_freq_array(9, 549)
        ReDim Pub_Mag_array(9, 549)
        ReDim Pub_Phase_array(9, 549)
        ReDim gMarker_image_num(6)

        ' From here any runtime error, such as a failed conversion inside SInput or an array index
        ' past 549, jumps to ErrorHandler and returns HDR_DAT_READ_ERR.
        On Error GoTo ErrorHandler

        temp_bandwidth_changed = 0
123:
        ' The bandwidth restart jumps back to just above this line. DAT_string is then re-copied
        ' from Input_string so reading starts again at the first field.
        TxMetrics_return = 0
        DAT_string = Input_string

        tempString1 = ""

        ' Reads the first field, which must be GRAPH followed by the version number.
        SInput(DAT_string, tempString1, Nothing, Nothing, Nothing, Nothing, Nothing, True)

        tempString1 = Trim(tempString1)
        ' A first field shorter than five characters, or one not starting with GRAPH in any letter
        ' case, takes the error path.
        If Len(tempString1) >= 5 Then
            If UCase(Left(tempString1, 5)) = "GRAPH" Then

                ' The text after the five letters is trimmed and converted with Val. For example,
                ' "GRAPH 3.21" gives " 3.21" and then 3.21. Text with no leading number gives 0,
                ' which is later cancelled as below 2.0.
                freqstring = Right(tempString1, Len(tempString1) - 5)
                temp_version = Val(Trim(freqstring))
                ' Versions above 4.1 are refused, except 9, which has its own layout below. For
                ' example, 4.2 shows the prompt, while 9 and 4.1 continue.
                If temp_version > 4.1 And temp_version <> 9 Then
                    Filever = "You are currently running an older version of the Software Tools.  Please download the latest version to open this file by clicking Yes."
                    ' Both answers run End, which terminates the application, so no status is ever
                    ' returned for these files.
                    If MsgBox(Filever, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.MsgBoxSetForeground) = MsgBoxResult.Yes Then
                        url = "http://www.vendor.example/software/site_software.asp"
                        End
                    Else
                        End
                    End If

                End If
                ' Files older than 2.0 return the cancelled status without reading any header. The
                ' arrays have already been reallocated by this point.
                If temp_version < 2.0 Then  'For version less than 2.0 storing into Graph

                    Parse_DAT_String = HDR_DAT_READ_CANCELLED
                    Exit Function

                End If

            Else
                GoTo ErrorHandler
            End If
        Else
            GoTo ErrorHandler
        End If

        ' The trace count is read next. A value of 0, a negative value or 12 becomes 1, while 3
        ' stays 3.
        SInput(DAT_string, tempshort3)
        temp_int = tempshort3
        If temp_int > 10 Or temp_int < 1 Then temp_int = 1
        For ptr = 0 To temp_int - 1
            indx = ptr

            ' Version 9 files use a shorter header layout. That layout has no subtitle, distance,
            ' scale, marker or calibration fields, and no data points are read for it. The string
            ' "9" is converted to a number for this comparison.
            If (temp_version = "9") Then

                SInput(DAT_string, tempString1)
                Pub_SiteMaster_Header(indx).MainTitle = tempString1
                SInput(DAT_string, tempString1)
                Pub_SiteMaster_Header(indx).designator = tempString1
                ' Reads the footer time/date status and then the time and date text. Only the time
                ' and date are passed through DecodeSpecialChar in this layout.
                SInput(DAT_string, Pub_SiteMaster_Header(indx).Footer_TimeDateStatus, tempString1, freqstring)

                Pub_SiteMaster_Header(indx).timeStamp = DecodeSpecialChar(tempString1)
                Pub_SiteMaster_Header(indx).dateStamp = DecodeSpecialChar(freqstring)

                ' Add Operator Name to Reports
                If temp_version > 2.5 Then

                    ' Files after version 2.5 add the model number and operator name to this line,
                    ' while older files stop at the serial number.
                    Pub_SiteMaster_Header(indx).OperatorName = ""
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).SiteMasterModel, Pub_SiteMaster_Header(indx).FirmwareVersion, Pub_SiteMaster_Header(indx).SiteMasterSerialNum, Pub_SiteMaster_Header(indx).sm_model, Pub_SiteMaster_Header(indx).OperatorName)
                    the_operator_name = ""
                Else    ' no operator
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).SiteMasterModel, Pub_SiteMaster_Header(indx).FirmwareVersion, Pub_SiteMaster_Header(indx).SiteMasterSerialNum)
                    Pub_SiteMaster_Header(indx).OperatorName = ""
                    the_operator_name = ""

                End If
                SInput(DAT_string, Pub_SiteMaster_Header(indx).domain, Pub_SiteMaster_Header(indx).Measurement_Mode)
                ' The first field on this line is read into a temporary and not kept. dataPoints
                ' follows it.
                SInput(DAT_string, CShort(1), Pub_SiteMaster_Header(indx).dataPoints)
                SInput(DAT_string, Pub_SiteMaster_Header(indx).StartFrequency, Pub_SiteMaster_Header(indx).StopFrequency)
                SInput(DAT_string, Pub_SiteMaster_Header(indx).CenterFrequency, Pub_SiteMaster_Header(indx).SpanFrequency)

                ' Added pwr offset and reference read in
                SInput(DAT_string, Pub_SiteMaster_Header(indx).PowerMeterUnit, Pub_SiteMaster_Header(indx).PowerOffsetStatus, Pub_SiteMaster_Header(indx).PowerOffset)
                SInput(DAT_string, Pub_SiteMaster_Header(indx).PowerRelativeStatus, Pub_SiteMaster_Header(indx).PowerRelativeValue, Pub_SiteMaster_Header(indx).RMSAvgLevel)
                SInput(DAT_string, Pub_SiteMaster_Header(indx).ExternalRefFreq, Pub_SiteMaster_Header(indx).SignalStandardStr, Pub_SiteMaster_Header(indx).ChannelSelection)
                ' Add in Power Meter reading to measurement mode 13
                SInput(DAT_string, Pub_SiteMaster_Header(indx).PowerMeterReading, Pub_SiteMaster_Header(indx).YAxisLabel, Pub_SiteMaster_Header(indx).designator)

                ' end header read

            Else

                ' sm_model is cleared before any reads. Files up to 2.5 never read it here, so
                ' they keep 0 and skip every block tested on sm_model alone, unless the ACPR block
                ' below reads a value into it.
                Pub_SiteMaster_Header(indx).sm_model = 0

                ' Every header records the clamped trace count. The two fields that follow are
                ' read into scratch variables and overwritten before use.
                Pub_SiteMaster_Header(ptr).numTraces = temp_int
                SInput(DAT_string, tempshort3, tempshort5)
                SInput(DAT_string, tempString1)
                ' In this layout the titles, designator, time, date, cable name and waveguide name
                ' are all passed through DecodeSpecialChar before they are stored.
                Pub_SiteMaster_Header(indx).MainTitle = DecodeSpecialChar(tempString1)
                SInput(DAT_string, tempString1)
                Pub_SiteMaster_Header(indx).SubTitle = DecodeSpecialChar(tempString1)
                SInput(DAT_string, tempString1)
                Pub_SiteMaster_Header(indx).designator = DecodeSpecialChar(tempString1)

                SInput(DAT_string, Pub_SiteMaster_Header(indx).Footer_TimeDateStatus, tempString1, freqstring)

                Pub_SiteMaster_Header(indx).timeStamp = DecodeSpecialChar(tempString1)
                Pub_SiteMaster_Header(indx).dateStamp = DecodeSpecialChar(freqstring)

                ' Add Operator Name to Reports
                If temp_version > 2.5 Then

                    Pub_SiteMaster_Header(indx).OperatorName = ""
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).SiteMasterModel, Pub_SiteMaster_Header(indx).FirmwareVersion, Pub_SiteMaster_Header(indx).SiteMasterSerialNum, Pub_SiteMaster_Header(indx).sm_model, Pub_SiteMaster_Header(indx).OperatorName)
                    the_operator_name = ""

                Else    ' no operator
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).SiteMasterModel, Pub_SiteMaster_Header(indx).FirmwareVersion, Pub_SiteMaster_Header(indx).SiteMasterSerialNum)
                    Pub_SiteMaster_Header(indx).OperatorName = ""
                    the_operator_name = ""
                End If

                SInput(DAT_string, Pub_SiteMaster_Header(indx).domain, Pub_SiteMaster_Header(indx).Measurement_Mode)  ' added scale to mode word for two scale model support
                ' The first field is read into scratch and discarded. dataPoints then sets how
                ' many point triples are read for this trace, and it must not exceed 550.
                SInput(DAT_string, tempshort3, Pub_SiteMaster_Header(indx).dataPoints)
                SInput(DAT_string, Pub_SiteMaster_Header(indx).StartFrequency, Pub_SiteMaster_Header(indx).StopFrequency)
                ' A trace is marked as a CW sweep only when the start and stop frequency are equal
                ' and domain is 0. For example, 900 to 900 in domain 0 gives True, while the same
                ' values in domain 1 give False.
                If (Pub_SiteMaster_Header(indx).StartFrequency = Pub_SiteMaster_Header(indx).StopFrequency) And (Pub_SiteMaster_Header(indx).domain = 0) Then
                    Pub_SiteMaster_Header(indx).cwSweep = True
                Else
                    Pub_SiteMaster_Header(indx).cwSweep = False
                End If
                SInput(DAT_string, Pub_SiteMaster_Header(indx).CenterFrequency, Pub_SiteMaster_Header(indx).SpanFrequency)
                ' Add in the start and stop distance
                SInput(DAT_string, Pub_SiteMaster_Header(indx).startDistance, Pub_SiteMaster_Header(indx).stopDistance)
                ' Add in the min frequency spacing
                SInput(DAT_string, Pub_SiteMaster_Header(indx).minFreqSpacing)
                ' Add in the distance unit variable
                SInput(DAT_string, tempString1, Pub_SiteMaster_Header(indx).distanceUnit)

                ' Only the first letter of the unit text matters. For example, "ghz" gives GHz and
                ' a multiplier of 1e9, while "MHz", "kHz" or any other text gives MHz and 1e6.
                If UCase(Left(tempString1, 1)) = "G" Then

                    Pub_SiteMaster_Header(indx).FrequencyUnit = "GHz"
                    freqtempstring = "GHz"
                    Pub_SiteMaster_Header(indx).FreqMultiplierToHz = 1000000000.0#
                Else

                    Pub_SiteMaster_Header(indx).FrequencyUnit = "MHz"
                    freqtempstring = "MHz"
                    Pub_SiteMaster_Header(indx).FreqMultiplierToHz = 1000000.0#

                End If
                ' Set the distance units
                If Pub_SiteMaster_Header(indx).distanceUnit = 0 Then
                    ' distanceUnit 0 gives Feet, 2 gives ns, and 1 or any other value gives Meter.
                    ' This text is used only for the distance axis label built after the points.
                    distunitstring = "Feet"
                ElseIf Pub_SiteMaster_Header(indx).distanceUnit = 2 Then
                    distunitstring = "ns"
                Else
                    distunitstring = "Meter"
                End If
                SInput(DAT_string, tempshort3, Pub_SiteMaster_Header(indx).scaleMin, Pub_SiteMaster_Header(indx).scaleMax)

                ' Only a stored flag of exactly 1 turns auto scale on. Any other value turns it
                ' off.
                If tempshort3 = 1 Then

                    Pub_SiteMaster_Header(indx).autoScaleStatus = True

                Else

                    Pub_SiteMaster_Header(indx).autoScaleStatus = False

                End If

                SInput(DAT_string, tempshort3, Pub_SiteMaster_Header(indx).limitValue)

                ' Files before 2.1 store a single on/off limit flag, which is mapped to the two
                ' constants. Later files store the limit status value directly, so it is copied
                ' unchanged.
                If temp_version < 2.1 Then  ' backward compatibility

                    If tempshort3 = 1 Then

                        Pub_SiteMaster_Header(indx).limitStatus = LIMIT_SINGLE_ON

                    Else

                        Pub_SiteMaster_Header(indx).limitStatus = LIMIT_OFF

                    End If

                Else

                    Pub_SiteMaster_Header(indx).limitStatus = tempshort3

                End If   '  five limit definitions

                If temp_version >= 2.5 Then

                    ' Files from 2.5 hold six marker flags, earlier files four. Markers 1 and 2 are
                    ' read into tempshort3 and tempshort5.
                    SInput(DAT_string, tempshort3, tempshort5, marker3Flag, marker4Flag, marker5Flag, marker6Flag)

                Else

                    SInput(DAT_string, tempshort3, tempshort5, marker3Flag, marker4Flag)

                End If


                ' restore marker values
                If temp_version >= 2.5 Then

                    ' For each marker, a flag of exactly 1 becomes True and anything else False.
                    If tempshort3 = 1 Then

                        Pub_SiteMaster_Header(indx).marker1Status = True

                    Else

                        Pub_SiteMaster_Header(indx).marker1Status = False

                    End If

                    If tempshort5 = 1 Then

                        Pub_SiteMaster_Header(indx).marker2Status = True

                    Else

                        Pub_SiteMaster_Header(indx).marker2Status = False

                    End If

                    If marker3Flag = 1 Then

                        Pub_SiteMaster_Header(indx).marker3Status = True

                    Else

                        Pub_SiteMaster_Header(indx).marker3Status = False

                    End If

                    If marker4Flag = 1 Then

                        Pub_SiteMaster_Header(indx).marker4Status = True

                    Else

                        Pub_SiteMaster_Header(indx).marker4Status = False

                    End If

                    If marker5Flag = 1 Then

                        Pub_SiteMaster_Header(indx).marker5Status = True

                    Else

                        Pub_SiteMaster_Header(indx).marker5Status = False

                    End If

                    If marker6Flag = 1 Then

                        Pub_SiteMaster_Header(indx).marker6Status = True

                    Else

                        Pub_SiteMaster_Header(indx).marker6Status = False

                    End If

                Else
                    ' Files before 2.5 hold only four markers, so marker 5 and 6 statuses are not
                    ' assigned here and keep whatever the shared header array already held.
                    If tempshort3 = 1 Then

                        Pub_SiteMaster_Header(indx).marker1Status = True
                    Else

                        Pub_SiteMaster_Header(indx).marker1Status = False

                    End If

                    If tempshort5 = 1 Then

                        Pub_SiteMaster_Header(indx).marker2Status = True
                    Else

                        Pub_SiteMaster_Header(indx).marker2Status = False

                    End If

                    If marker3Flag = 1 Then

                        Pub_SiteMaster_Header(indx).marker3Status = True
                    Else

                        Pub_SiteMaster_Header(indx).marker3Status = False

                    End If

                    If marker4Flag = 1 Then

                        Pub_SiteMaster_Header(indx).marker4Status = True
                    Else

                        Pub_SiteMaster_Header(indx).marker4Status = False

                    End If

                End If

                ' Marker array points and delta statuses follow the same split: six values from
                ' version 2.5, and four before.
                If temp_version >= 2.5 Then

                    SInput(DAT_string, Pub_SiteMaster_Header(indx).marker1ArrayPoint, Pub_SiteMaster_Header(indx).marker2ArrayPoint, Pub_SiteMaster_Header(indx).marker3ArrayPoint, Pub_SiteMaster_Header(indx).marker4ArrayPoint, Pub_SiteMaster_Header(indx).marker5ArrayPoint, Pub_SiteMaster_Header(indx).marker6ArrayPoint)

                Else
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).marker1ArrayPoint, Pub_SiteMaster_Header(indx).marker2ArrayPoint, Pub_SiteMaster_Header(indx).marker3ArrayPoint, Pub_SiteMaster_Header(indx).marker4ArrayPoint)


                End If

                If temp_version >= 2.5 Then

                    SInput(DAT_string, Pub_SiteMaster_Header(indx).marker1DeltaStatus, Pub_SiteMaster_Header(indx).marker2DeltaStatus, Pub_SiteMaster_Header(indx).marker3DeltaStatus, Pub_SiteMaster_Header(indx).marker4DeltaStatus, Pub_SiteMaster_Header(indx).marker5DeltaStatus, Pub_SiteMaster_Header(indx).marker6DeltaStatus)

                Else
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).marker1DeltaStatus, Pub_SiteMaster_Header(indx).marker2DeltaStatus, Pub_SiteMaster_Header(indx).marker3DeltaStatus, Pub_SiteMaster_Header(indx).marker4DeltaStatus)

                End If

                ' A model or firmware field of ten spaces is replaced before the model tests
                ' below. With the firmware "000", Substring(1) gives "00", so Val returns 0.
                If Pub_SiteMaster_Header(indx).SiteMasterModel = "          " Then Pub_SiteMaster_Header(indx).SiteMasterModel = "MS"
                If Pub_SiteMaster_Header(indx).FirmwareVersion = "          " Then Pub_SiteMaster_Header(indx).FirmwareVersion = "000"

                ' And binds tighter than Or. The block is read either when the model text, the
                ' firmware number and a first-pass bandwidth state all match, or when sm_model is
                ' 11, 12, 19 or 23 (17 or 22 from 3.19) and the mode is 9, 10 or 11. Example:
                ' firmware "V1.45" becomes "1.45", which is at least 1.41, so that model reads the
                ' block on the first pass in any mode.
                If (RTrim(Pub_SiteMaster_Header(indx).SiteMasterModel) = "MS2711A" And Val(Pub_SiteMaster_Header(indx).FirmwareVersion.Trim.Substring(1)) >= 1.41 And temp_bandwidth_changed <> 1 Or (Pub_SiteMaster_Header(indx).sm_model = 11 Or Pub_SiteMaster_Header(indx).sm_model = 12 Or Pub_SiteMaster_Header(indx).sm_model = 19 Or Pub_SiteMaster_Header(indx).sm_model = 23 Or (temp_version >= 3.19 And (Pub_SiteMaster_Header(indx).sm_model = 17 Or Pub_SiteMaster_Header(indx).sm_model = 22))) And (Pub_SiteMaster_Header(indx).Measurement_Mode = 9 Or Pub_SiteMaster_Header(indx).Measurement_Mode = 10 Or Pub_SiteMaster_Header(indx).Measurement_Mode = 11)) Then
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).acprstatus, Pub_SiteMaster_Header(indx).MCPStart, Pub_SiteMaster_Header(indx).MCPStop, Pub_SiteMaster_Header(indx).LACStart, Pub_SiteMaster_Header(indx).LACStop)
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).UACStart, Pub_SiteMaster_Header(indx).UACStop, Pub_SiteMaster_Header(indx).AveValue)
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).MCBvalue, Pub_SiteMaster_Header(indx).ACVWvalue, Pub_SiteMaster_Header(indx).CSPvalue, Pub_SiteMaster_Header(indx).MCPvalue, Pub_SiteMaster_Header(indx).LCPvalue)
                    ' sm_model is read again inside this block. Every later model test uses the
                    ' value read here when this block runs.
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).UCPvalue, Pub_SiteMaster_Header(indx).Cpvalue, Pub_SiteMaster_Header(indx).CpDvalue, Pub_SiteMaster_Header(indx).sm_model, Pub_SiteMaster_Header(indx).ChannelPowerStatus, Pub_SiteMaster_Header(indx).IntegBW)

                    ' restore ACPR parameters in header
                    If temp_version >= 2.7 Then
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).PreAmp, Pub_SiteMaster_Header(indx).NormalizationVal)
                    End If
                End If

                ' Only model 11 from version 3.0 has this block. The fields inside are added in
                ' order as the version rises: 3.02 adds mWReadOut, and 3.04 adds the readout pair.
                If (temp_version >= 3.0) And (Pub_SiteMaster_Header(indx).sm_model = 11) Then
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).TGfrequencyOffset, Pub_SiteMaster_Header(indx).TGModeStatus, Pub_SiteMaster_Header(indx).TGOutputpowerlevel, Pub_SiteMaster_Header(indx).Impedance, Pub_SiteMaster_Header(indx).ImpedanceLoss, Pub_SiteMaster_Header(indx).Footer_ACPRStatus)

                    If temp_version >= 3.0 Then SInput(DAT_string, Pub_SiteMaster_Header(indx).ReferenceLevelOffset)

                    If temp_version >= 3.02 Then
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).mWReadOut)
                    End If

                    ' restore Tx-metrics readout parameters in header
                    If temp_version >= 3.04 Then
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).rwReadoutChanPower, Pub_SiteMaster_Header(indx).rwReadoutChanDensity)
                    End If

                End If

                ' restore Gain Compression Sweep parameters in header
                If (temp_version >= 3.05) And (Pub_SiteMaster_Header(indx).sm_model = 19 And (Trim(Pub_SiteMaster_Header(indx).FirmwareVersion) <= "1.58")) Then
                    ' The firmware test above compares text, not numbers, character by character.
                    ' For example, "1.6" ranks above "1.58" because "6" comes after "5". For model
                    ' 19 this test and the one on the next block split files by the same "1.58"
                    ' boundary.
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).QSelCalByte, Pub_SiteMaster_Header(indx).ExternalRefFreq, Pub_SiteMaster_Header(indx).SignalStandard, Pub_SiteMaster_Header(indx).ChannelSelection, Pub_SiteMaster_Header(indx).InterferenceAnalCellStand, Pub_SiteMaster_Header(indx).InterferenceEstimatedBW)
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).AveCableLoss, Pub_SiteMaster_Header(indx).InterferenceAnalFreq, Pub_SiteMaster_Header(indx).TriggerType, Pub_SiteMaster_Header(indx).TriggerPosition, Pub_SiteMaster_Header(indx).MinSweepTime, Pub_SiteMaster_Header(indx).VideoTriggerLevel)
                    ' convert legacy smos to 2712E
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).SignalStandardStr)

                    If temp_version >= 3.08 Then

                        ' Version 3.08 and later append dynamic attenuation and trace math to this
                        ' model-19 block.
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).DynamicAtten, Pub_SiteMaster_Header(indx).TraceMath)

                    End If

                End If

                ' From 3.09, models 23, 22, 17, 16, and 19 with firmware text above "1.58", carry
                ' this block. Its fields grow at 3.11, 3.12 and 3.16, and some overwrite fields
                ' read earlier, so the last read wins.
                If (Pub_SiteMaster_Header(indx).sm_model = 23 Or Pub_SiteMaster_Header(indx).sm_model = 22 Or Pub_SiteMaster_Header(indx).sm_model = 17 Or Pub_SiteMaster_Header(indx).sm_model = 16 Or (Pub_SiteMaster_Header(indx).sm_model = 19 And (Trim(Pub_SiteMaster_Header(indx).FirmwareVersion) > "1.58"))) And (temp_version >= 3.09) Then
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).MaxHold, Pub_SiteMaster_Header(indx).MinHold, Pub_SiteMaster_Header(indx).TraceMath, Pub_SiteMaster_Header(indx).FreqScaleFactor, Pub_SiteMaster_Header(indx).Impedance)
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).ImpedanceLoss, Pub_SiteMaster_Header(indx).LinearUnit, Pub_SiteMaster_Header(indx).S21CalStatus)

                    If temp_version >= 3.11 Then
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).SignalStandardStr, Pub_SiteMaster_Header(indx).ChannelSelection)
                    End If

                    'restore the retro-tx tracking  gain to the 2712E
                    If temp_version >= 3.12 Then
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).SignalStandard)
                    End If

                    ' restore block 2 from older files
                    If temp_version >= 3.16 Then
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).DynamicAtten, Pub_SiteMaster_Header(indx).AveCableLoss, Pub_SiteMaster_Header(indx).MinSweepTime, Pub_SiteMaster_Header(indx).VideoTriggerLevel, Pub_SiteMaster_Header(indx).TriggerType, Pub_SiteMaster_Header(indx).TriggerPosition)
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).QSelCalByte, Pub_SiteMaster_Header(indx).ExternalRefFreq, Pub_SiteMaster_Header(indx).TraceMath, Pub_SiteMaster_Header(indx).AveValue)
                    End If
                End If

                ' Unit and scale fields exist for models 23, 22, 16, 17 and 19 at any version, and
                ' for model 11 from 3.13. The blocks inside are added as the version rises, from
                ' 3.14 through 3.21.
                If (Pub_SiteMaster_Header(indx).sm_model = 23 Or Pub_SiteMaster_Header(indx).sm_model = 22 Or Pub_SiteMaster_Header(indx).sm_model = 16 Or Pub_SiteMaster_Header(indx).sm_model = 17 Or Pub_SiteMaster_Header(indx).sm_model = 19 Or (Pub_SiteMaster_Header(indx).sm_model = 11 And temp_version >= 3.13)) Then
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).MeasurementUnit, Pub_SiteMaster_Header(indx).LinearUnit, Pub_SiteMaster_Header(indx).ScaleType)

                    If (temp_version >= 3.14) Then

                        SInput(DAT_string, Pub_SiteMaster_Header(indx).CtoIBroadband, Pub_SiteMaster_Header(indx).CtoICarTraceSignalType, Pub_SiteMaster_Header(indx).CtoINBFHSS, Pub_SiteMaster_Header(indx).CtoIStatus, Pub_SiteMaster_Header(indx).CtoIWBFHSS, Pub_SiteMaster_Header(indx).LinkTraceId)
                    End If

                    If (temp_version >= 3.15) Then
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).CtoICvalue, Pub_SiteMaster_Header(indx).InterferenceAnalCellStand, Pub_SiteMaster_Header(indx).InterferenceAnalFreq, Pub_SiteMaster_Header(indx).InterferenceEstimatedBW)
                    End If

                    If (temp_version >= 3.17) Then
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).BiasTeeValue)
                    End If

                    If (temp_version >= 3.18) Then
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).OCC_BW_Method, Pub_SiteMaster_Header(indx).OCC_BW_Percent, Pub_SiteMaster_Header(indx).OCC_BW_dBc, Pub_SiteMaster_Header(indx).FreqRangeMin, Pub_SiteMaster_Header(indx).FreqRangeMax)
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).marker1Frequency, Pub_SiteMaster_Header(indx).marker2Frequency, Pub_SiteMaster_Header(indx).OCC_Status)
                    End If

                    If (temp_version >= 3.21) Then
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).GPSLatitude, Pub_SiteMaster_Header(indx).GPSLongitude, Pub_SiteMaster_Header(indx).GPSAltitude)
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).GPSLatitudeMin, Pub_SiteMaster_Header(indx).GPSLongitudeMin)
                    End If

                    ' Each of these headers takes the footer ACPR status from the shared
                    ' gblFooter_ACPRStatus rather than from the file.
                    Pub_SiteMaster_Header(indx).Footer_ACPRStatus = gblFooter_ACPRStatus

                End If

                ' From 3.3, mode 59 files carry this extra block for models 23, 22 and 17 only.
                If (temp_version >= 3.3 And Pub_SiteMaster_Header(indx).Measurement_Mode = 59 And Pub_SiteMaster_Header(indx).sm_model = 23) Or (temp_version >= 3.3 And Pub_SiteMaster_Header(indx).Measurement_Mode = 59 And (Pub_SiteMaster_Header(indx).sm_model = 22 Or Pub_SiteMaster_Header(indx).sm_model = 17)) Then
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).MinRSSI, Pub_SiteMaster_Header(indx).MaxRSSI, Pub_SiteMaster_Header(indx).MeasDuration, Pub_SiteMaster_Header(indx).UPorDownLinkSignalStd)
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).SweepPointInterval, Pub_SiteMaster_Header(indx).StartGPSLatitude, Pub_SiteMaster_Header(indx).StartGPSLongitude, Pub_SiteMaster_Header(indx).StartGPSAltitude)
                End If

                ' The model sets in these two tests do not overlap: 22 in the first, and 23, 19
                ' and 12 in the second. So at most one of them reads the reference level offset
                ' here.
                If temp_version >= 3.4 And Pub_SiteMaster_Header(indx).sm_model = 22 Then
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).ReferenceLevelOffset)
                End If

                If temp_version >= 3.03 And (Pub_SiteMaster_Header(indx).sm_model = 23 Or Pub_SiteMaster_Header(indx).sm_model = 19 Or Pub_SiteMaster_Header(indx).sm_model = 12) Then
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).ReferenceLevelOffset)
                End If

                If temp_version >= 2.9 Then
                    ' From 2.9 a fourth flag follows the calibration type. Older files store three
                    ' fields, so temp_int2 is only consulted below when the version is 2.9 or
                    ' later.
                    SInput(DAT_string, tempshort3, Pub_SiteMaster_Header(indx).calType, tempshort5, temp_int2)
                Else  ' needed for versions 4.2 and 5.x where each trace had a cal flag
                    SInput(DAT_string, tempshort3, Pub_SiteMaster_Header(indx).calType, tempshort5)
                End If


                ' The extra flag is kept only for models 23, 19 and 12. A value of 1 is stored as
                ' -1, in the True convention used by these status fields, and anything else as 0.
                If (temp_version >= 2.9 And (Pub_SiteMaster_Header(indx).sm_model = 23 Or Pub_SiteMaster_Header(indx).sm_model = 19 Or Pub_SiteMaster_Header(indx).sm_model = 12)) Then

                    If temp_int2 = 1 Then
                        Pub_SiteMaster_Header(indx).IcalStatusFlag = -1
                    Else
                        Pub_SiteMaster_Header(indx).IcalStatusFlag = 0

                    End If

                End If

                ' Calibration status maps 1 to -1, 0 to 0 and -999 to -999. Any other stored value
                ' leaves calStatusFlag as the shared header already held it.
                If tempshort3 = 1 Then
                    Pub_SiteMaster_Header(indx).calStatusFlag = -1
                ElseIf tempshort3 = 0 Then
                    Pub_SiteMaster_Header(indx).calStatusFlag = 0
                ElseIf tempshort3 = -999 Then
                    Pub_SiteMaster_Header(indx).calStatusFlag = -999
                End If

                ' The dither flag maps 1 to -1 and any other value to 0.
                If tempshort5 = 1 Then
                    Pub_SiteMaster_Header(indx).DitherStatus = -1
                Else
                    Pub_SiteMaster_Header(indx).DitherStatus = 0
                End If

                SInput(DAT_string, Pub_SiteMaster_Header(indx).dtfType, Pub_SiteMaster_Header(indx).dielectricConstant, Pub_SiteMaster_Header(indx).insertionLoss, Pub_SiteMaster_Header(indx).dtfWindow)

                SInput(DAT_string, Pub_SiteMaster_Header(indx).WaveguideCutoffFreq, Pub_SiteMaster_Header(indx).WaveguideInsertLoss, Pub_SiteMaster_Header(indx).Cablename, Pub_SiteMaster_Header(indx).WGname)
                ' The cable and waveguide names are decoded after reading, like the titles.
                Pub_SiteMaster_Header(indx).Cablename = DecodeSpecialChar(Pub_SiteMaster_Header(indx).Cablename)
                Pub_SiteMaster_Header(indx).WGname = DecodeSpecialChar(Pub_SiteMaster_Header(indx).WGname)

                ' restore bias tee parameters in header
                SInput(DAT_string, tempshort3, Pub_SiteMaster_Header(indx).BiasTeeVoltage, Pub_SiteMaster_Header(indx).BiasTeeCurrent)

                ' Bias tee status maps 1 to -1, 0 to 0, and every other value, for example 5, to
                ' -999.
                If tempshort3 = 1 Then

                    Pub_SiteMaster_Header(indx).BiasTeeStatus = -1

                ElseIf tempshort3 = 0 Then

                    Pub_SiteMaster_Header(indx).BiasTeeStatus = 0

                Else

                    Pub_SiteMaster_Header(indx).BiasTeeStatus = -999

                End If


                ' restore output power parameters in header
                SInput(DAT_string, tempshort3, Pub_SiteMaster_Header(indx).OutputPower)

                ' Output power status maps 1 to -1 and any other value to 0.
                If tempshort3 = 1 Then

                    Pub_SiteMaster_Header(indx).OutputPowerStatus = -1

                Else

                    Pub_SiteMaster_Header(indx).OutputPowerStatus = 0

                End If

                ' restore bandwidth parameters in header
                SInput(DAT_string, Pub_SiteMaster_Header(indx).RBW, Pub_SiteMaster_Header(indx).VBW)

                ' check for new bandwidth menu in Gain-phase data
                If (Pub_SiteMaster_Header(indx).VBW > 2 Or Pub_SiteMaster_Header(indx).RBW > 2) And temp_bandwidth_changed = 0 And Pub_SiteMaster_Header(indx).sm_model <> 19 And Pub_SiteMaster_Header(indx).sm_model <> 23 Then

                    ' On the first pass only, a VBW or RBW above 2 for a model other than 19 or 23
                    ' sets the flag and restarts the parse from the first field. For example, RBW
                    ' 3 on model 11 restarts it. On the second pass the flag is 1, so this test
                    ' and the model-text clauses of the ACPR tests are false.
                    temp_bandwidth_changed = 1

                    TxMetrics_return = 1
                    GoTo 123
                End If

                ' Attenuation is the last field read with the error handler active, before the
                ' footer region.
                SInput(DAT_string, Pub_SiteMaster_Header(indx).Attenuation)

                ' restore validity of bandwidt/atten data depending on version
                On Error Resume Next

                ' Inside this region errors are ignored and reading continues, so a bad footer
                ' value does not fail the file. From 2.4 a propagation velocity follows the four
                ' footer flags.
                If temp_version >= 2.4 Then

                    SInput(DAT_string, Pub_SiteMaster_Header(indx).Footer_CalStatus, Pub_SiteMaster_Header(indx).Footer_BiasTeeStatus, Pub_SiteMaster_Header(indx).Footer_ModelStatus, Pub_SiteMaster_Header(indx).Footer_PropVelStatus, Pub_SiteMaster_Header(indx).propvelocity)

                Else

                    SInput(DAT_string, Pub_SiteMaster_Header(indx).Footer_CalStatus, Pub_SiteMaster_Header(indx).Footer_BiasTeeStatus, Pub_SiteMaster_Header(indx).Footer_ModelStatus, Pub_SiteMaster_Header(indx).Footer_PropVelStatus)

                End If

                ' The MS2711A model and firmware are tested as for the ACPR block above, so for that
                ' model the footer field is read when the block was.
                If (RTrim(Pub_SiteMaster_Header(indx).SiteMasterModel) = "MS2711A" And Val(Pub_SiteMaster_Header(indx).FirmwareVersion.Trim.Substring(1)) >= 1.41 And temp_bandwidth_changed <> 1 Or (Pub_SiteMaster_Header(indx).sm_model = 11 Or Pub_SiteMaster_Header(indx).sm_model = 12 Or Pub_SiteMaster_Header(indx).sm_model = 19 Or Pub_SiteMaster_Header(indx).sm_model = 23) And (Pub_SiteMaster_Header(indx).Measurement_Mode = 9 Or Pub_SiteMaster_Header(indx).Measurement_Mode = 10 Or Pub_SiteMaster_Header(indx).Measurement_Mode = 11)) Then
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).Footer_ACPRStatus)
                End If

                ' The error handler is active again, so failures in the limits, filler fields or
                ' points return HDR_DAT_READ_ERR.
                On Error GoTo ErrorHandler

                ' Limit segments exist from 2.1. There are ten of them from 2.3 and five before
                ' that, and each holds a status plus start and stop frequency and value.
                If temp_version >= 2.1 Then

                    If temp_version >= 2.3 Then  ' changes from 5 to 10 limits in version 2.3

                        For tmp_indx = 0 To 9
                            SInput(DAT_string, Pub_SiteMaster_Header(indx).limit_segment(tmp_indx).limit_seg_status, Pub_SiteMaster_Header(indx).limit_segment(tmp_indx).limit_seg_start_freq, Pub_SiteMaster_Header(indx).limit_segment(tmp_indx).limit_seg_start_value, Pub_SiteMaster_Header(indx).limit_segment(tmp_indx).limit_seg_stop_freq, Pub_SiteMaster_Header(indx).limit_segment(tmp_indx).limit_seg_stop_value)
                        Next tmp_indx

                    Else

                        For tmp_indx = 0 To 4
                            SInput(DAT_string, Pub_SiteMaster_Header(indx).limit_segment(tmp_indx).limit_seg_status, Pub_SiteMaster_Header(indx).limit_segment(tmp_indx).limit_seg_start_freq, Pub_SiteMaster_Header(indx).limit_segment(tmp_indx).limit_seg_start_value, Pub_SiteMaster_Header(indx).limit_segment(tmp_indx).limit_seg_stop_freq, Pub_SiteMaster_Header(indx).limit_segment(tmp_indx).limit_seg_stop_value)
                        Next tmp_indx

                    End If

                    If temp_version >= 2.4 Then

                        ' restore thick line params
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).thickLines)
                        ' From 2.7 an antenna-factor flag comes next. When it is 1, the antenna
                        ' name follows the detection and amplitude fields. For files before 2.7,
                        ' the flag is read after the name.
                        If temp_version >= 2.7 Then
                            SInput(DAT_string, Pub_SiteMaster_Header(indx).SA_Antenna_factor_correction)
                        End If

                        If Pub_SiteMaster_Header(indx).SA_Antenna_factor_correction = 1 And temp_version >= 2.7 Then
                            SInput(DAT_string, tempshort3, Pub_SiteMaster_Header(indx).SA_Detection_Algorithm, Pub_SiteMaster_Header(indx).SA_Amplitude_Units, Pub_SiteMaster_Header(indx).AntennaName)
                        ElseIf Pub_SiteMaster_Header(indx).SA_Antenna_factor_correction = 1 And temp_version < 2.7 Then
                            SInput(DAT_string, tempshort3, Pub_SiteMaster_Header(indx).SA_Detection_Algorithm, Pub_SiteMaster_Header(indx).SA_Amplitude_Units, Pub_SiteMaster_Header(indx).AntennaName, Pub_SiteMaster_Header(indx).SA_Antenna_factor_correction)
                        Else
                            SInput(DAT_string, tempshort3, Pub_SiteMaster_Header(indx).SA_Detection_Algorithm, Pub_SiteMaster_Header(indx).SA_Amplitude_Units)
                        End If

                        'portion of version 3.5
                        If ((temp_version >= 3.5) And (Pub_SiteMaster_Header(indx).sm_model = 16 Or Pub_SiteMaster_Header(indx).sm_model = 17 Or Pub_SiteMaster_Header(indx).sm_model = 22 Or Pub_SiteMaster_Header(indx).sm_model = 23) And (Trim(Pub_SiteMaster_Header(indx).FirmwareVersion) >= "3.15")) Then
                            ' The firmware tests in this region compare trimmed text against
                            ' "3.15", "1.15" and "4.2". Because the comparison is not numeric,
                            ' each block's presence depends on the stored firmware string matching
                            ' the same text form.
                            SInput(DAT_string, Pub_SiteMaster_Header(indx).RefLevelOffsetCalStatus, Pub_SiteMaster_Header(indx).StartGPSLatitude, Pub_SiteMaster_Header(indx).StartGPSLongitude, Pub_SiteMaster_Header(indx).StartGPSAltitude)
                        End If

                        'portion of version 3.5 & 3.8
                        If (temp_version >= 3.5 And (Pub_SiteMaster_Header(indx).sm_model = 30 Or Pub_SiteMaster_Header(indx).sm_model = 31) And Trim(Pub_SiteMaster_Header(indx).FirmwareVersion) >= "1.15") Then
                            SInput(DAT_string, Pub_SiteMaster_Header(indx).Smoothingfactor)
                        End If

                        If (temp_version >= 3.8 And (Pub_SiteMaster_Header(indx).sm_model = 30 Or Pub_SiteMaster_Header(indx).sm_model = 31) And Trim(Pub_SiteMaster_Header(indx).FirmwareVersion) >= "1.15") Then
                            ' Models 30 and 31 add smoothing from 3.5, then cable loss,
                            ' calibration byte and calibration status from 3.8, but only when the
                            ' firmware text is at least "1.15".
                            SInput(DAT_string, Pub_SiteMaster_Header(indx).AveCableLoss, Pub_SiteMaster_Header(indx).QSelCalByte, Pub_SiteMaster_Header(indx).CL2PCalStatus)
                        End If

                        'Portion of version 3.9
                        If (temp_version >= 3.9 And (Pub_SiteMaster_Header(indx).sm_model = 16 Or Pub_SiteMaster_Header(indx).sm_model = 17 Or Pub_SiteMaster_Header(indx).sm_model = 23 Or Pub_SiteMaster_Header(indx).sm_model = 24 Or Pub_SiteMaster_Header(indx).sm_model = 25 Or Pub_SiteMaster_Header(indx).sm_model = 26) And Pub_SiteMaster_Header(indx).FirmwareVersion >= "4.2") Then
                            SInput(DAT_string, Pub_SiteMaster_Header(indx).FreqFactor)
                        End If

                        If ((Pub_SiteMaster_Header(indx).sm_model = 16 Or Pub_SiteMaster_Header(indx).sm_model = 17 Or Pub_SiteMaster_Header(indx).sm_model = 23 Or Pub_SiteMaster_Header(indx).sm_model = 24 Or Pub_SiteMaster_Header(indx).sm_model = 25 Or Pub_SiteMaster_Header(indx).sm_model = 26) And (Pub_SiteMaster_Header(indx).FirmwareVersion >= "4.2")) And (temp_version >= "4.1") Then
                            ' The version is compared with the string "4.1", which is converted to
                            ' a number. Since versions above 4.1 were refused earlier, this
                            ' applies only to 4.1 files of these models.
                            SInput(DAT_string, Pub_SiteMaster_Header(indx).MarkerType)
                        End If

                        ' Nine fields are read and discarded so that the next read lands on the
                        ' version field. The number discarded depends on the version: nine from
                        ' 2.3, three at 2.2, four at 2.1, and nine before 2.1.
                        For tmp_indx = 1 To 9
                            SInput(DAT_string, tempString1)
                        Next tmp_indx


                    ElseIf temp_version >= 2.3 Then  ' pre-5 and 10 limit versions

                        SInput(DAT_string, Pub_SiteMaster_Header(indx).thickLines)
                        SInput(DAT_string, tempshort3, Pub_SiteMaster_Header(indx).SA_Detection_Algorithm, Pub_SiteMaster_Header(indx).SA_Amplitude_Units)

                        For tmp_indx = 1 To 9
                            SInput(DAT_string, tempString1)
                        Next tmp_indx

                    ElseIf temp_version >= 2.2 Then
                        SInput(DAT_string, Pub_SiteMaster_Header(indx).thickLines)

                        For tmp_indx = 1 To 3
                            SInput(DAT_string, tempString1)
                        Next tmp_indx
                    Else
                        For tmp_indx = 1 To 4
                            SInput(DAT_string, tempString1)
                        Next tmp_indx

                    End If

                Else

                    For tmp_indx = 1 To 9
                        SInput(DAT_string, tempString1)
                    Next tmp_indx

                End If

                ' restore SMST ver
                SInput(DAT_string, Pub_SiteMaster_Header(indx).SMSTVer)

                ' A version field of 0 means the value is in the following field, so one more
                ' field is read.
                If Pub_SiteMaster_Header(indx).SMSTVer = 0 Then
                    SInput(DAT_string, Pub_SiteMaster_Header(indx).SMSTVer)
                End If
                ' Reads exactly dataPoints point entries into row ptr. A count above 550 runs past
                ' the arrays and takes the error path, while a count of 0 reads no points.
                For tmp_indx = 0 To Pub_SiteMaster_Header(indx).dataPoints - 1

                    If tmp_indx = Pub_SiteMaster_Header(indx).dataPoints - 1 Then

                        ' Lets the UI process pending messages once per trace, on its last point.
                        Application.DoEvents()

                    End If

                    ' From 3.3, mode 59 stores magnitude plus GPS latitude and longitude for each
                    ' point instead of frequency and phase. The frequency and phase arrays are not
                    ' written for such a trace.
                    If Pub_SiteMaster_Header(indx).Measurement_Mode = 59 And temp_version >= 3.3 Then
                        SInput(DAT_string, Pub_Mag_array(ptr, tmp_indx), Pub_GPS_Latitude(ptr, tmp_indx), Pub_GPS_Longitude(ptr, tmp_indx))
                    Else
                        SInput(DAT_string, Pub_freq_array(ptr, tmp_indx), Pub_Mag_array(ptr, tmp_indx), Pub_Phase_array(ptr, tmp_indx))
                    End If

                Next tmp_indx

                ' Set the measurement unit for the report if the units are not specified in measurement unit
                Dim Freqindexstring As String
                If Pub_SiteMaster_Header(indx).domain = 1 Then ' Time domain
                    ' In time domain (domain 1) the distance range is shown. For example, 0 and
                    ' 25.5 in Feet give "Distance (0.0 - 25.5 Feet)". Only modes 0, 1 and 4 set
                    ' labels here, and other modes keep the values already in the header.
                    Freqindexstring = Format(Pub_SiteMaster_Header(indx).startDistance, "0.0#") & " - " & Format(Pub_SiteMaster_Header(indx).stopDistance, "0.0#") & " " & distunitstring
                    Select Case Pub_SiteMaster_Header(indx).Measurement_Mode
                        Case 0 ' S11 Dist Mag
                            Pub_SiteMaster_Header(indx).YAxisLabel = "dB"
                            Pub_SiteMaster_Header(indx).XAxisLabel = "Distance (" & Freqindexstring & ")"
                            Pub_SiteMaster_Header(indx).XAxisUnit = distunitstring
                            Pub_SiteMaster_Header(indx).MeasurementUnit = "dB"
                        Case 1 ' VSWR Dist
                            Pub_SiteMaster_Header(indx).YAxisLabel = "VSWR"
                            Pub_SiteMaster_Header(indx).XAxisLabel = "Distance (" & Freqindexstring & ")"
                            Pub_SiteMaster_Header(indx).XAxisUnit = distunitstring
                            Pub_SiteMaster_Header(indx).MeasurementUnit = ""
                        Case 4 ' Reflection Coefficient Dist
                            Pub_SiteMaster_Header(indx).YAxisLabel = "milliRho"
                            Pub_SiteMaster_Header(indx).XAxisLabel = "Distance (" & Freqindexstring & ")"
                            Pub_SiteMaster_Header(indx).XAxisUnit = distunitstring
                            Pub_SiteMaster_Header(indx).MeasurementUnit = "mRho"
                    End Select
                Else
                    ' Any domain other than 1 is treated as frequency. For example, 800.5 to 1000
                    ' MHz gives "Frequency (800.5 - 1000.0 MHz)". Modes not listed below keep
                    ' their stored labels.
                    Freqindexstring = Format(Pub_SiteMaster_Header(indx).StartFrequency, "0.0##") & " - " & Format(Pub_SiteMaster_Header(indx).StopFrequency, "0.0##") & " " & freqtempstring

                    Select Case Pub_SiteMaster_Header(indx).Measurement_Mode
                        Case 0 ' S11 Mag
                            Pub_SiteMaster_Header(indx).YAxisLabel = "dB"
                            Pub_SiteMaster_Header(indx).XAxisLabel = "Frequency (" & Freqindexstring & ")"
                            Pub_SiteMaster_Header(indx).XAxisUnit = freqtempstring
                            Pub_SiteMaster_Header(indx).MeasurementUnit = "dB"
                        Case 1 ' VSWR
                            Pub_SiteMaster_Header(indx).YAxisLabel = "VSWR"
                            Pub_SiteMaster_Header(indx).XAxisLabel = "Frequency (" & Freqindexstring & ")"
                            Pub_SiteMaster_Header(indx).XAxisUnit = freqtempstring
                            Pub_SiteMaster_Header(indx).MeasurementUnit = ""

                        Case 6
                            Pub_SiteMaster_Header(indx).YAxisLabel = "dB"
                            Pub_SiteMaster_Header(indx).XAxisLabel = "Frequency (" & Freqindexstring & ")"
                            Pub_SiteMaster_Header(indx).XAxisUnit = freqtempstring
                            Pub_SiteMaster_Header(indx).MeasurementUnit = "dB"

                        Case 4 ' Reflection Coefficient
                            Pub_SiteMaster_Header(indx).YAxisLabel = "milliRho"
                            Pub_SiteMaster_Header(indx).XAxisLabel = "Frequency (" & Freqindexstring & ")"
                            Pub_SiteMaster_Header(indx).XAxisUnit = freqtempstring
                            Pub_SiteMaster_Header(indx).MeasurementUnit = "mRho"

                        Case 3 ' Smith-Chart
                            Pub_SiteMaster_Header(indx).YAxisLabel = ""
                            Pub_SiteMaster_Header(indx).XAxisLabel = "Frequency (" & Freqindexstring & ")"
                            Pub_SiteMaster_Header(indx).XAxisUnit = freqtempstring
                            Pub_SiteMaster_Header(indx).MeasurementUnit = ""

                        Case 10
                            ' dBm unless the amplitude units name another unit.
                            Pub_SiteMaster_Header(indx).MeasurementUnit = "dBm"
                            ' For amplitude units 0 to 3, both the label and the unit are set. Any
                            ' other value keeps the default unit dBm and leaves YAxisLabel as
                            ' already stored.
                            Select Case Pub_SiteMaster_Header(indx).SA_Amplitude_Units

                                Case 0
                                    Pub_SiteMaster_Header(indx).YAxisLabel = "dBm"
                                    Pub_SiteMaster_Header(indx).MeasurementUnit = "dBm"

                                Case 1
                                    Pub_SiteMaster_Header(indx).YAxisLabel = "dBV"
                                    Pub_SiteMaster_Header(indx).MeasurementUnit = "dBV"

                                Case 2
                                    Pub_SiteMaster_Header(indx).YAxisLabel = "dBmV"
                                    Pub_SiteMaster_Header(indx).MeasurementUnit = "dBmV"

                                Case 3
                                    Pub_SiteMaster_Header(indx).YAxisLabel = "dBuV"
                                    Pub_SiteMaster_Header(indx).MeasurementUnit = "dBuV"
                            End Select
                            Pub_SiteMaster_Header(indx).XAxisLabel = "Frequency (" & Freqindexstring & ")"
                            Pub_SiteMaster_Header(indx).XAxisUnit = freqtempstring

                        Case 11
                            ' dBm unless the amplitude units name another unit.
                            Pub_SiteMaster_Header(indx).MeasurementUnit = "dBm"
                            Select Case Pub_SiteMaster_Header(indx).SA_Amplitude_Units

                                Case 0
                                    Pub_SiteMaster_Header(indx).YAxisLabel = "dBm"
                                    Pub_SiteMaster_Header(indx).MeasurementUnit = "dBm"

                                Case 1
                                    Pub_SiteMaster_Header(indx).YAxisLabel = "dBV"
                                    Pub_SiteMaster_Header(indx).MeasurementUnit = "dBV"

                                Case 2
                                    Pub_SiteMaster_Header(indx).YAxisLabel = "dBmV"
                                    Pub_SiteMaster_Header(indx).MeasurementUnit = "dBmV"

                                Case 3
                                    Pub_SiteMaster_Header(indx).YAxisLabel = "dBuV"
                                    Pub_SiteMaster_Header(indx).MeasurementUnit = "dBuV"
                            End Select
                            Pub_SiteMaster_Header(indx).XAxisLabel = "Frequency (" & Freqindexstring & ")"
                            Pub_SiteMaster_Header(indx).XAxisUnit = freqtempstring

                        Case 7
                            Pub_SiteMaster_Header(indx).YAxisLabel = "dB"
                            Pub_SiteMaster_Header(indx).XAxisLabel = "Frequency (" & Freqindexstring & ")"
                            Pub_SiteMaster_Header(indx).XAxisUnit = freqtempstring
                            Pub_SiteMaster_Header(indx).MeasurementUnit = "dB"

                        Case 9 ' Spectrum Mode

                            Select Case Pub_SiteMaster_Header(indx).SA_Amplitude_Units

                                Case 0
                                    ' In spectrum mode, a unit already stored as V or W (after
                                    ' RTrim) is kept for amplitude units 0. Otherwise dBm is used.
                                    ' Amplitude values outside 0 to 3 leave both fields unchanged.
                                    If RTrim(Pub_SiteMaster_Header(indx).MeasurementUnit) = "V" Or RTrim(Pub_SiteMaster_Header(indx).MeasurementUnit) = "W" Then
                                    Else
                                        Pub_SiteMaster_Header(indx).YAxisLabel = "dBm"
                                        Pub_SiteMaster_Header(indx).MeasurementUnit = "dBm"
                                    End If
                                Case 1
                                    Pub_SiteMaster_Header(indx).YAxisLabel = "dBV"
                                    Pub_SiteMaster_Header(indx).MeasurementUnit = "dBV"

                                Case 2
                                    Pub_SiteMaster_Header(indx).YAxisLabel = "dBmV"
                                    Pub_SiteMaster_Header(indx).MeasurementUnit = "dBmV"

                                Case 3
                                    Pub_SiteMaster_Header(indx).YAxisLabel = "dBuV"
                                    Pub_SiteMaster_Header(indx).MeasurementUnit = "dBuV"

                            End Select
                            Pub_SiteMaster_Header(indx).XAxisLabel = "Frequency (" & Freqindexstring & ")"
                            Pub_SiteMaster_Header(indx).XAxisUnit = freqtempstring

                    End Select
                End If      ' frequency

            End If   ' end old version read  (before version 5.2)

            ' One more field follows each trace and is read and discarded before the next trace
            ' starts.
            SInput(DAT_string, tempString1)  ' ask choice vn - may need to force becase 4 and earlier have 1 or 2 ask choices
        Next ptr

        Parse_DAT_String = HDR_DAT_READ_SUCCESS

        ' The file version is published for other code only when the whole parse succeeds.
        ' Cancelled and failed reads leave the previous value.
        SiteConstants.Graphfileversion = temp_version
        Exit Function


ErrorHandler:
        ' Reached by the explicit jumps for a bad first field and by any error raised while the
        ' handler is active. Headers and arrays may already be partly overwritten when this status
        ' is returned.
        Parse_DAT_String = HDR_DAT_READ_ERR
        Exit Function

    End Function
End Module
