' Declares the value types that describe one measured trace and the numbers needed to lay it out.
' SiteMasterDataType is the full record: sweep and scale settings, six markers, limits,
' calibration and status flags, chart and footer options, channel power results, GPS and antenna
' data. The three TraceDataLoc structures are tables of positions, bit masks, divisors and units,
' one table per layout. AW_DTF_type groups the inputs for a distance calculation, and
' limit_segment_type and trace_name_type are small element types used by the record and by trace
' lists. The only behaviour is Initialize, which must run before limit_segment is indexed.
Option Strict Off
Option Explicit On

''' <summary>
''' A Module's members are shared across the project, so these structure names can be used anywhere
''' without qualifying them by SiteTypes.
''' </summary>
Module SiteTypes
    ''' <summary>
    ''' A value type: assigning one record to another copies every field, but limit_segment is an
    ''' array reference, so both copies then point at the same segments until Initialize is called
    ''' on one of them.
    ''' </summary>
    Public Structure SiteMasterDataType
        ''' <summary>
        ''' Inside a Structure, Dim declares a Public member, so every field here can be read and
        ''' written from anywhere in the program.
        ''' </summary>
        Dim SiteMasterSerialNum As Integer
        ''' <summary>
        ''' VBFixedString fixes the width used by the VB record file routines, which pad a shorter
        ''' value and cut a longer one to 10 characters, and MarshalAs ByValTStr with SizeConst 10
        ''' gives the same field an inline 10-character buffer when marshaled; both numbers must
        ''' change together.
        ''' </summary>
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=10)> Public SiteMasterModel As String
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=10)> Public FirmwareVersion As String
        ''' <summary>
        ''' The widest fixed string in the record, so it dominates the stored size of the record; a
        ''' path longer than 255 characters is cut when written with the VB file routines.
        ''' </summary>
        <VBFixedString(255), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=255)> Public Filename As String
        Dim sm_model As Short
        ''' <summary>
        ''' Short limits the point count to 32767; assigning a larger value under Option Strict Off
        ''' raises an OverflowException instead of wrapping.
        ''' </summary>
        Dim dataPoints As Short
        Dim domain As Short
        Dim Measurement_Mode As Short
        Dim StartFrequency As Double
        Dim StopFrequency As Double
        Dim minFreqSpacing As Double
        Dim stepFrequency As Double
        Dim scaleMin As Double
        Dim scaleMax As Double
        ''' <summary>
        ''' Booleans default to False, so a freshly declared record reports auto scale off until
        ''' something sets it.
        ''' </summary>
        Dim autoScaleStatus As Boolean
        Dim limitValue As Double
        Dim limitStatus As Short
        Dim limitType As Short
        Dim calStatusFlag As Short
        Dim IcalStatusFlag As Short
        Dim calType As Short
        ''' <summary>
        ''' The time and date strings have separate fixed widths of 8 and 15 characters; a date text
        ''' longer than 15 characters is cut when the record is written with the VB file routines.
        ''' </summary>
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=8)> Public timeStamp As String
        <VBFixedString(15), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=15)> Public dateStamp As String
        ''' <summary>
        ''' Unlike the fields marked VBFixedString, this String has no fixed width, so its stored
        ''' length depends on its contents, and its default is Nothing rather than a padded string.
        ''' </summary>
        Dim designator As String
        ''' <summary>
        ''' The six ArrayPoint fields are Short, so they can address trace points only up to 32767,
        ''' the same limit as dataPoints.
        ''' </summary>
        Dim marker1ArrayPoint As Short
        Dim marker2ArrayPoint As Short
        Dim marker3ArrayPoint As Short
        Dim marker4ArrayPoint As Short
        Dim marker5ArrayPoint As Short
        Dim marker6ArrayPoint As Short
        <VBFixedString(20), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=20)> Public OperatorName As String
        'Marker 1-6 frequency
        Dim marker1Frequency As Double
        Dim marker2Frequency As Double
        Dim marker3Frequency As Double
        Dim marker4Frequency As Double
        Dim marker5Frequency As Double
        Dim marker6Frequency As Double
        'Marker status
        Dim marker1Status As Boolean
        Dim marker2Status As Boolean
        Dim marker3Status As Boolean
        Dim marker4Status As Boolean
        Dim marker5Status As Boolean
        Dim marker6Status As Boolean
        Dim marker1Value As Double
        Dim marker2Value As Double
        Dim marker3Value As Double
        Dim marker4Value As Double
        Dim marker5Value As Double
        Dim marker6Value As Double
        Dim marker1DeltaStatus As Short
        Dim marker2DeltaStatus As Short
        Dim marker3DeltaStatus As Short
        Dim marker4DeltaStatus As Short
        Dim marker5DeltaStatus As Short
        Dim marker6DeltaStatus As Short
        Dim VoltagelevelOpt10B As Short
        Dim CurrentlevelOpt10B As Short
        ''' <summary>
        ''' Integer, unlike most flags here, so it holds values beyond the Short range of plus or
        ''' minus 32767.
        ''' </summary>
        Dim FreqFactor As Integer 'SM7
        Dim MaxHold As Double ' Used to calculate the minimum dynamic range spec.
        Dim MinHold As Double ' Used to calculate the minimum dynamic range spec.
        ''' <summary>
        ''' The eight AVESTATUS fields are Short, which comfortably holds a byte value of 0 to 255;
        ''' storing them in a Byte field elsewhere only succeeds while they stay in that range.
        ''' </summary>
        Dim AVESTATUS1 As Short ' Ave Calibration Byte1
        Dim AVESTATUS2 As Short ' Ave Calibration Byte2
        Dim AVESTATUS3 As Short ' Ave Calibration Byte3
        Dim AVESTATUS4 As Short ' Ave Calibration Byte4
        Dim AVESTATUS5 As Short ' Ave Calibration Byte5
        Dim AVESTATUS6 As Short ' Ave Calibration Byte6
        Dim AVESTATUS7 As Short ' Ave Calibration Byte7
        Dim AVESTATUS8 As Short ' Ave Calibration Byte8

        Dim ScaleType As Short
        Dim LinearUnit As Short
        Dim MarkerType As Integer
        Dim AveValue As Short
        Dim PreAmp As Short
        Dim NormalizationVal As Short
        Dim mWReadOut As Short
        Dim DynamicAtten As Short
        Dim TraceMath As Short
        Dim CL2PCalStatus As Integer
        ''' <summary>
        ''' A String, while the neighbouring calibration status fields are numeric, so comparisons
        ''' against it are text comparisons and it defaults to Nothing.
        ''' </summary>
        Dim S21CalStatus As String
        Dim dtfType As Short '* range = 0 to 3
        Dim startDistance As Double
        Dim stopDistance As Double
        Dim dielectricConstant As Double
        Dim insertionLoss As Double
        Dim AveCableLoss As Double
        Dim WaveguideCutoffFreq As Double
        Dim WaveguideInsertLoss As Double
        Dim distanceUnit As Short
        Dim dtfWindow As Short
        Dim QCalStatus As Short
        Dim QSelCalByte As Short
        Dim VNAsignalStdbyte As Short
        Dim ModeVarS21 As Short
        Dim OCC_BW_Method As Short
        Dim OCC_BW_Percent As Short
        Dim OCC_BW_dBc As Short
        Dim OCC_Status As Short
        ''' <summary>
        ''' Long is 64-bit in VB.NET, so these RSSI, duration and interval fields hold whole numbers
        ''' only; assigning a Double under Option Strict Off rounds to the nearest even integer, so
        ''' 12.5 becomes 12 and 13.5 becomes 14.
        ''' </summary>
        Dim ChannelRSSI As Long
        Dim MinRSSI As Long
        Dim MaxRSSI As Long
        Dim MeasDuration As Long
        Dim SweepPointInterval As Long
        Dim UPorDownLinkSignalStd As Double
        ''' <summary>
        ''' The start GPS fields are Long while the GPS fields further down are Double, so copying a
        ''' fractional coordinate into these loses its fraction by the rounding described above.
        ''' </summary>
        Dim StartGPSLatitude As Long
        Dim StartGPSLongitude As Long
        Dim StartGPSAltitude As Long
        Dim Smoothingfactor As Integer
        Dim RefLevelOffsetCalStatus As Integer
        ''' <summary>
        ''' Degrees and minutes are held in separate Double pairs for latitude and longitude, and
        ''' altitude has a single field.
        ''' </summary>
        Dim GPSLatitude As Double
        Dim GPSLatitudeMin As Double
        Dim GPSLongitude As Double
        Dim GPSLongitudeMin As Double
        Dim GPSAltitude As Double
        Dim LinkTraceId As Double
        Dim CtoIStatus As Double
        Dim CtoICarTraceSignalType As String
        Dim CtoICvalue As Double
        Dim CtoINBFHSS As Double
        Dim CtoIWBFHSS As Double
        Dim CtoIBroadband As Double
        Dim CheckInterStatus As Double
        ''' <summary>
        ''' Cable and waveguide names are fixed at 20 characters for file storage and marshaling, as
        ''' with OperatorName.
        ''' </summary>
        <VBFixedString(20), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=20)> Public Cablename As String
        <VBFixedString(20), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=20)> Public WGname As String
        ''' <summary>
        ''' The three unit strings are fixed at 6 characters, so longer unit text is cut when
        ''' written with the VB file routines.
        ''' </summary>
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=6)> Public FrequencyUnit As String
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=6)> Public MeasurementUnit As String
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=6)> Public XAxisUnit As String
        Dim cwSweep As Boolean
        ''' <summary>
        ''' Single carries about seven significant digits; multiplying a Double frequency by it
        ''' promotes the product to Double, but the multiplier itself keeps only Single precision.
        ''' </summary>
        Dim FreqMultiplierToHz As Single
        Dim DitherStatus As Short
        Dim OutputPowerStatus As Short
        Dim OutputPower As Double
        Dim BiasTeeStatus As Short
        Dim BiasTeeVoltage As Single
        Dim BiasTeeCurrent As Single
        Dim BiasTeeValue As Short

        ''' <summary>
        ''' Center and span are stored alongside StartFrequency and StopFrequency; nothing in this
        ''' module keeps the two pairs consistent with each other.
        ''' </summary>
        Dim CenterFrequency As Double
        Dim SpanFrequency As Double

        ''' <summary>
        ''' These power and status fields are all Double, including the ones that hold on/off
        ''' states, so a flag tested for equality must match exactly, for example 1.0 and not True.
        ''' </summary>
        Dim PowerOffsetStatus As Double
        Dim PowerOffset As Double
        Dim PowerMeterUnit As Double
        Dim PowerRelativeValue As Double
        Dim PowerRelativeStatus As Double
        Dim RMSAvgLevel As Double
        Dim Powerzerostatus As Double
        Dim ExternalRefStatus As Double
        Dim PowerMeterReading As Double
        Dim VBW As Double
        Dim RBW As Double
        Dim Attenuation As Double
        Dim SA_Antenna_factor_correction As Short
        Dim SA_Detection_Algorithm As Short
        Dim SA_Amplitude_Units As Short

        ' Drawing specific variables
        Dim overlayCol As Short
        Dim numTraces As Short
        ''' <summary>
        ''' Single, so a version number with more than about seven significant digits loses
        ''' precision.
        ''' </summary>
        Dim SMSTVer As Single   ' CE Firmware version
        ' Chart Specific Information variables
        Dim thickLines As Short
        Dim XAxisLabel As String
        Dim YAxisLabel As String
        Dim MainTitle As String
        Dim SubTitle As String
        Dim YAxisStyle As Short
        Dim YAxisTicks As Short
        Dim FontFamily As Short
        ' footer properties
        Dim Footer_CalStatus As Short
        Dim Footer_BiasTeeStatus As Short
        Dim Footer_ModelStatus As Short
        Dim Footer_TimeDateStatus As Short
        Dim Footer_ACPRStatus As Short
        Dim Footer_OverlayIndicatorStatus As Short
        Dim Footer_ImpedanceStatus As Short
        Dim Footer_CPStatus As Short
        Dim Footer_PropVelStatus As Short

        ' Limit Segments as specified by Limit Line Edit
        <VBFixedArray(9)> Public limit_segment() As limit_segment_type

        ' antenna and cable specific information variables
        <VBFixedString(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=16)> Public AntennaName As String
        ''' <summary>
        ''' Two separate velocity fields are kept in the record; the layout tables below each carry
        ''' their own propvelocity as well.
        ''' </summary>
        Dim propvelocity As Double
        Dim cablevelocity As Double
        Dim ReferenceLevelOffset As Double
        Dim ExternalRefFreq As Double

        ''' <summary>
        ''' The signal standard is kept both as a Double and as text; nothing here ties the two
        ''' together.
        ''' </summary>
        Dim SignalStandard As Double
        Dim SignalStandardStr As String
        Dim ChannelSelection As Double
        Dim InterferenceAnalCellStand As Double
        Dim InterferenceEstimatedBW As Double
        Dim InterferenceAnalFreq As Double
        Dim TriggerType As Double
        Dim TriggerPosition As Double
        Dim MinSweepTime As Double
        Dim VideoTriggerLevel As Double
        ''' <summary>
        ''' Integer, matching the Impedance field in the SA and SM layout tables, while
        ''' ImpedanceLoss is Double in all three.
        ''' </summary>
        Dim Impedance As Integer
        Dim ImpedanceLoss As Double
        Dim TGfrequencyOffset As Double
        Dim TGOutputpowerlevel As Double
        Dim TGModeStatus As Short
        Dim FreqScaleFactor As Double
        Dim FreqRangeMax As Double
        Dim FreqRangeMin As Double
        ''' <summary>
        ''' These channel readouts are Strings, while the matching layout table fields are Short and
        ''' the numeric results follow from IntegBW down, so the same quantity may be held both as
        ''' text and as a number.
        ''' </summary>
        Dim ChannelPowervalue As String
        Dim Mainchcenterfreqvalue As String
        Dim MainchBWvalue As String
        Dim AdjchBWvalue As String
        Dim ChannelSpacingvalue As String
        Dim ChannelSTATUSvalue As String
        Dim ChannelCFstrvalue As String
        Dim ChannelSPANvalue As String
        Dim IntegrationBWvalue As String
        Dim IntegBW As Double
        Dim ChannelPower As Double
        Dim ChannelPowerDensity As Double
        ''' <summary>
        ''' Boolean here, while ChannelPowerStatus is Byte in SM6_SM_TraceDataLoc and Short in
        ''' SM6_SA_TraceDataLoc; under Option Strict Off, converting True to Short gives -1, and any
        ''' nonzero number converts to True.
        ''' </summary>
        Dim ChannelPowerStatus As Boolean
        Dim SetAdjacentChPower As Double
        Dim acprstatus As Boolean
        Dim MainChannelBW As Double
        Dim AdjacentChannelBW As Double
        Dim ChannelSpacing As Double
        Dim MainChannelPWR As Double
        Dim LowerChannelPWR As Double
        Dim UpperChannelPWR As Double
        ''' <summary>
        ''' Start and stop pairs for the main, lower, upper and integration ranges; each pair
        ''' defaults to 0 and 0.
        ''' </summary>
        Dim MCPStart As Double
        Dim MCPStop As Double
        Dim LACStart As Double
        Dim LACStop As Double
        Dim UACStart As Double
        Dim UACStop As Double
        Dim INTEGStart As Double
        Dim INTEGStop As Double
        ''' <summary>
        ''' These short-named Double results sit beside the longer-named results above; their values
        ''' are set only by code outside this module.
        ''' </summary>
        Dim MCBvalue As Double
        Dim ACVWvalue As Double
        Dim CSPvalue As Double
        Dim MCPvalue As Double
        Dim LCPvalue As Double
        Dim UCPvalue As Double
        Dim Cpvalue As Double
        Dim CpDvalue As Double
        Dim IntegrationBW As Double
        Dim rwReadoutChanPower As String
        Dim rwReadoutChanDensity As String
        Dim CFvalue As Double

        ''' <summary>
        ''' Twelve Booleans, a P and a V flag for each of the six markers, all False by default.
        ''' </summary>
        Dim M1P As Boolean
        Dim M2P As Boolean
        Dim M3P As Boolean
        Dim M4P As Boolean
        Dim M5P As Boolean
        Dim M6P As Boolean
        Dim M1V As Boolean
        Dim M2V As Boolean
        Dim M3V As Boolean
        Dim M4V As Boolean
        Dim M5V As Boolean
        Dim M6V As Boolean

        ''' <summary>
        ''' Arrays in a Structure cannot be given a size at declaration, so limit_segment stays
        ''' Nothing until this runs, and indexing it first raises a NullReferenceException. ReDim
        ''' limit_segment(9) allocates indices 0 to 9, ten segments matching VBFixedArray(9), each
        ''' with status 0 and zero frequencies and values. Without Preserve it discards any existing
        ''' segments, so calling it on a filled record erases its limits; calling it on a copy gives
        ''' that copy its own array.
        ''' </summary>
        Public Sub Initialize()
            ReDim limit_segment(9)
        End Sub
    End Structure
    ''' <summary>
    ''' A layout table of Short positions, Byte bit masks, Double divisors and a unit string,
    ''' holding no measurement values apart from Max_Hold and propvelocity; the same role as
    ''' SM6_SA_TraceDataLoc but with five status bytes instead of nine.
    ''' </summary>
    Public Structure SM6_SM_TraceDataLoc ' What is the location of these Frequency axis dependent variables
        'for each of the supported Rendalor CE models -- And can anyone identify these bytes and bits??
        Dim Bytes_Following_Loc As Short 'size of next data string
        Dim Model_Loc As Short '2 chars (US) 6 chars (Japan)
        Dim Ext_Model_Loc As Short '3 chars (US) + 6 chars (Japan)
        Dim Firmware_Ver_Loc As Short '4 chars
        Dim Measurement_Mode_Loc As Short '2 chars
        Dim Time_Stamp_Loc As Short '8 chars
        Dim Date_Stamp_Loc As Short '11 chars
        Dim Trace_name_Loc As Short ' 2 chars
        Dim Num_Data_Pt_Loc As Short '5 chars
        Dim Start_Freq_Loc As Short ' 7 chars
        Dim Stop_Freq_Loc As Short ' 7 chars
        Dim Min_Freq_Step_Size_Loc As Short ' 7 chars
        Dim Scale_Top_Loc As Short ' 7 chars
        Dim Scale_Bottom_Loc As Short ' 7 chars
        Dim Freq_Marker_1_Loc As Short ' 7 chars
        Dim Freq_Marker_2_Loc As Short ' 7 chars
        Dim Freq_Marker_3_Loc As Short ' 7 chars
        Dim Freq_Marker_4_Loc As Short ' 7 chars
        Dim Freq_Marker_5_Loc As Short ' 7 chars
        Dim Freq_Marker_6_Loc As Short ' 7 chars
        Dim Limit_Value_Loc As Short ' 7 chars
        Dim Single_Value_C_Model As Short 'Single value location for SM6 L models
        ''' <summary>
        ''' The four Multi_Upper_Limit fields describe the first upper limit segment only;
        ''' limit_segment in the record holds ten.
        ''' </summary>
        Dim Multi_Upper_Limit_1_Start_X As Short ' 12 chars if > 2 chars == start of multi upper limit line
        Dim Multi_Upper_Limit_1_Start_Y As Short ' 10 chars
        Dim Multi_Upper_Limit_1_End_X As Short ' 10 chars
        Dim Multi_Upper_Limit_1_End_Y As Short ' 10 chars, if Involved then => # bytes for 1 + 2
        Dim Start_Distance_Loc As Short ' 15 chars
        Dim Stop_Distance_Loc As Short ' 15 chars
        Dim Dist_Marker_1_Loc As Short '15 chars
        Dim Dist_Marker_2_Loc As Short '15 chars
        Dim Dist_Marker_3_Loc As Short '15 chars
        Dim Dist_Marker_4_Loc As Short '15 chars
        Dim Dist_Marker_5_Loc As Short '15 chars
        Dim Dist_Marker_6_Loc As Short '15 chars
        ''' <summary>
        ''' Declared Double unlike the Short positions around it, so using it as an index needs an
        ''' integer conversion, which Option Strict Off performs implicitly with rounding.
        ''' </summary>
        Dim Prop_Velocity_Loc As Double ' 3 chars +1 if >2.0 char
        Dim Cable_Loss_Loc As Short ' 3 chars
        ' three of the four cal bytes are formatted as below, the first and second bytes are not.
        ' This applies to Cal Status, Limit Status, Marker Status, Medium Status, and Channel Power Status
        ' bytes. Bytes four and five are different for each.
        Dim Average_CableLoss_Loc As Short
        ''' <summary>
        ''' Five status byte positions here; masks further down pick individual bits out of them.
        ''' </summary>
        Dim Status_Byte_1_Loc As Short '8 bits
        Dim Status_Byte_2_Loc As Short '8 bits
        Dim Status_Byte_3_Loc As Short '8 bits
        Dim Status_Byte_4_Loc As Short '8 bits
        Dim Status_Byte_5_Loc As Short '8 bits
        ''' <summary>
        ''' A Double value rather than a position, sharing the table with the position fields.
        ''' </summary>
        Dim Max_Hold As Double 'SM6_SMX models only ' Used to calculate the minimum dynamic range spec.
        Dim First_Data_Loc As Short ' Location of first trace value'
        ''' <summary>
        ''' Marker masks are Short here, while the limit, calibration and other masks below are
        ''' Byte.
        ''' </summary>
        Dim Marker_1_Status_Mask As Short
        Dim Marker_2_Status_Mask As Short
        Dim Marker_3_Status_Mask As Short
        Dim Marker_4_Status_Mask As Short
        Dim Marker_5_Status_Mask As Short
        Dim Marker_6_Status_Mask As Short
        Dim Marker_1_Delta_Mask As Short
        Dim Marker_2_Delta_Mask As Short
        Dim Marker_3_Delta_Mask As Short
        Dim Marker_4_Delta_Mask As Short
        Dim Marker_5_Delta_Mask As Short
        Dim Marker_6_Delta_Mask As Short
        ''' <summary>
        ''' A Byte mask covers exactly one 8-bit status byte; tested with And, mask 4 against status
        ''' 6 gives 4, nonzero, and against status 3 gives 0.
        ''' </summary>
        Dim Limit_Status_Mask As Byte
        Dim Limit_Type_Mask As Byte
        Dim Cal_Status_Mask As Byte
        Dim Media_Status_Mask As Byte
        Dim ICal_Status_Mask As Byte
        Dim ChannelPowerStatus As Byte
        Dim Distance_Unit_Mask As Byte
        Dim DTF_Window_Mask As Byte
        Dim Waveguide_Cutoff_Freq_Loc As Short
        Dim Waveguide_InsertLoss_loc As Short
        Dim Cal_Type_Mask As Byte
        Dim Dither_Status_Mask As Byte
        Dim TraceMath_Status_Mask As Byte
        Dim Output_Power_Status_Mask As Byte
        Dim BiasTee_Status_Mask As Byte
        Dim BiasTee_Voltage_Loc As Short
        Dim BiasTee_Current_Loc As Short
        ''' <summary>
        ''' Divisor and multiplier are both Double; a divisor left at its default of 0 makes a
        ''' floating-point division return Infinity, or NaN for 0 divided by 0, rather than raise an
        ''' error.
        ''' </summary>
        Dim Freq_Divisor As Double
        Dim Freq_Multiplier_To_Hz As Double
        Dim Freq_Unit As String
        Dim Scale_dB_Divisor As Double
        Dim Scale_swr_Divisor As Double
        ''' <summary>
        ''' A value rather than a position, like Max_Hold; AW_DTF_type and SMTraceDataLoc carry
        ''' fields of the same name.
        ''' </summary>
        Dim propvelocity As Double
    End Structure
    ''' <summary>
    ''' The largest layout table: besides positions and masks it has nine status byte positions plus
    ''' eight AVE status byte positions, and many later fields are Integer or Double rather than
    ''' Short.
    ''' </summary>
    Public Structure SM6_SA_TraceDataLoc ' What is the location of these Frequency axis dependent variables
        'for each of the supported Rendalor CE models -- And can anyone identify these bytes and bits??
        Dim Bytes_Following_Loc As Short 'size of next data string
        Dim Model_Loc As Short '2 chars (US) 6 chars (Japan)
        Dim Ext_Model_Loc As Short '3 chars (US) + 6 chars (Japan)
        Dim Firmware_Ver_Loc As Short '4 chars
        Dim Measurement_Mode_Loc As Short '2 chars
        Dim Time_Stamp_Loc As Short '8 chars
        Dim Date_Stamp_Loc As Short '11 chars
        Dim Trace_name_Loc As Short ' 2 chars
        Dim Num_Data_Pt_Loc As Short '5 chars
        Dim Start_Freq_Loc As Short ' 7 chars
        Dim Stop_Freq_Loc As Short ' 7 chars
        ''' <summary>
        ''' Unlike the SM table, this one has center and span positions, and reference level and
        ''' scale per division positions in place of scale top and bottom.
        ''' </summary>
        Dim Center_Freq_Loc As Short ' 7 chars
        Dim Freq_Span_Loc As Short ' 7 chars
        Dim Min_Freq_Step_Size_Loc As Short ' 7 chars
        Dim Ref_Level_Loc As Short ' 7 chars
        Dim Scale_Per_Div_Loc As Short ' 7 chars
        Dim Freq_Marker_1_Loc As Short ' 7 chars
        Dim Freq_Marker_2_Loc As Short ' 7 chars
        Dim Freq_Marker_3_Loc As Short ' 7 chars
        Dim Freq_Marker_4_Loc As Short ' 7 chars
        Dim Freq_Marker_5_Loc As Short ' 7 chars
        Dim Freq_Marker_6_Loc As Short ' 7 chars
        Dim Limit_Value_Loc As Short ' 7 chars
        Dim RBW_Setting_Loc As Short
        Dim VBW_Setting_Loc As Short
        Dim OCC_BW_Method_Loc As Short
        Dim OCC_BW_Percent_Loc As Short
        Dim OCC_BW_dBc_Loc As Short
        Dim OCC_Status_Loc As Short
        ''' <summary>
        ''' Named without the Loc suffix, but declared Short like the position fields around it.
        ''' </summary>
        Dim Attenuation As Short
        Dim AntennaNameLoc As Short
        ''' <summary>
        ''' Nine status byte positions, against five in SM6_SM_TraceDataLoc.
        ''' </summary>
        Dim Status_Byte_1_Loc As Short '8 bits
        Dim Status_Byte_2_Loc As Short '8 bits
        Dim Status_Byte_3_Loc As Short '8 bits
        Dim Status_Byte_4_Loc As Short '8 bits
        Dim Status_Byte_5_Loc As Short '8 bits
        Dim Status_Byte_6_Loc As Short '8 bits
        Dim Status_Byte_7_Loc As Short '8 bits
        Dim Status_Byte_8_Loc As Short '8 bits
        Dim Status_Byte_9_Loc As Short '8 bits
        Dim First_Data_Loc As Short ' Location of first trace value'
        Dim Marker_1_Status_Mask As Short
        Dim Marker_2_Status_Mask As Short
        Dim Marker_3_Status_Mask As Short
        Dim Marker_4_Status_Mask As Short
        Dim Marker_5_Status_Mask As Short
        Dim Marker_6_Status_Mask As Short
        Dim Marker_1_Delta_Mask As Short
        Dim Marker_2_Delta_Mask As Short
        Dim Marker_3_Delta_Mask As Short
        Dim Marker_4_Delta_Mask As Short
        Dim Marker_5_Delta_Mask As Short
        Dim Marker_6_Delta_Mask As Short
        Dim Multi_Upper_Limit_1_Start_X As Short ' 12 chars if > 2 chars == start of multi upper limit line
        Dim Multi_Upper_Limit_1_Start_Y As Short ' 10 chars
        Dim Multi_Upper_Limit_1_End_X As Short ' 10 chars
        Dim Multi_Upper_Limit_1_End_Y As Short ' 10 chars, if Involved then => # bytes for 1 + 2
        ''' <summary>
        ''' Masks are Short in this table; copying one into a Byte mask field under Option Strict
        ''' Off works for 0 to 255 and raises an OverflowException for anything larger.
        ''' </summary>
        Dim Limit_Status_Mask As Short
        Dim Limit_Type_Mask As Short
        Dim S21Cal_Status As Short
        Dim BiasTee_Status As Short
        ''' <summary>
        ''' Short here, while MaxHold and MinHold are Double in the record, so only whole numbers
        ''' fit.
        ''' </summary>
        Dim MaxHold As Short
        Dim MinHold As Short
        Dim TraceMath_Mask As Short
        Dim Cal_Status_Mask As Short
        Dim Freq_Divisor As Double
        Dim Freq_Multiplier_To_Hz As Double
        Dim Freq_Unit As String
        ''' <summary>
        ''' A dBm divisor, where SM6_SM_TraceDataLoc has separate dB and SWR divisors.
        ''' </summary>
        Dim Scale_dBm_Divisor As Double
        Dim Detection_alg_mask as Short
        Dim Amplitude_units_mask as Short
        Dim Antenna_factor_mask as Short
        Dim propvelocity As Double
        ''' <summary>
        ''' From here most fields are Integer rather than Short, so they are not bound by the Short
        ''' limit of 32767.
        ''' </summary>
        Dim ReferenceLevelOffset As Integer 
        Dim ExternalRefFreqLoc as Integer
        Dim SignalStandardLoc as Integer
        Dim PowerMeterMode As Integer
        Dim PowerMeterUnit As Integer
        Dim PowerOffsetStatus As Integer
        Dim PowerOffset As Integer
        Dim PowerRelativeStatus As Integer
        Dim PowerRelativeValue As Integer
        Dim RMSAvgLevel As Integer
        Dim Powerzerostatus As Integer
        Dim ExternalRefStatusPW As Integer
        Dim PowerMeterReading As Integer
        Dim ChannelSelectionLoc As Integer
        Dim InterferenceAnalCellStandLoc As Integer
        Dim InterferenceEstimatedBWLoc As Integer
        Dim InterferenceAnalysisFREQ As Integer
        Dim TriggerType As Integer
        Dim TriggerPosition As Integer
        Dim MinSweepTime As Integer
        Dim VideoTriggerLevel As Integer
        Dim Impedance As Integer
        ''' <summary>
        ''' Double here, as in the record and in SMTraceDataLoc.
        ''' </summary>
        Dim ImpedanceLoss As Double
        Dim TGfrequencyOffset As Integer
        Dim TGOutputpowerlevel As Integer
        ''' <summary>
        ''' These location fields are Double, so they need an integer conversion before use as an
        ''' index, as with Prop_Velocity_Loc.
        ''' </summary>
        Dim FreqScalefactor_loc As Double
        Dim FreqRangeMin_loc As Double
        Dim FreqRangeMax_loc As Double
        Dim LinktraceID_Loc As Double
        Dim CtoIMeasStatusID_Loc As Double
        Dim CtoICarTraceSignalType_Loc As Double
        Dim CtoINBFHSS_Loc As Double
        Dim CtoIWBFHSS_Loc As Double
        Dim CtoIBroadband_Loc As Double
        ''' <summary>
        ''' Short here, while the record holds the same-named channel fields as Strings.
        ''' </summary>
        Dim ChannelPowervalue As Short
        Dim Mainchcenterfreqvalue As Short
        Dim MainchBWvalue As Short
        Dim AdjchBWvalue As Short
        Dim ChannelSpacingvalue As Short
        Dim ScaleType As Short
        Dim LinearUnits As Short
        Dim PreAmpMode As Short
        Dim PreAmpStatus As Short
        Dim NormalizationStatus As Short
        Dim mWReadOut As Short
        Dim AveValue As Short
        Dim DynamicAtten As Short
        Dim TraceMath As Short
        Dim ChannelPWRstrvalue As Short
        Dim ChannelPWRDENvalue As Short
        ''' <summary>
        ''' Double values inside a layout table, shadowing the channel power results of the record.
        ''' </summary>
        Dim IntegBW As Double
        Dim ChannelPower As Double
        Dim ChannelPowerStatus As Short
        Dim ChannelPowerDensity As Double
        Dim SetAdjacentChPower As Double
        Dim MainChannelBW As Double
        Dim AdjacentChannelBW As Double
        Dim ChannelSpacing As Double
        Dim MainChannelPWR As Double
        Dim LowerChannelPWR As Double
        Dim UpperChannelPWR As Double
        ''' <summary>
        ''' Short here and Boolean in the record; converting True to Short gives -1, and any nonzero
        ''' Short converts back to True.
        ''' </summary>
        Dim acprstatus As Short
        ''' <summary>
        ''' A single AVE status field followed by eight positions, one for each AVESTATUS field in
        ''' the record.
        ''' </summary>
        Dim AVE_Status_byte As Short
        Dim AVE_Status_Byte_1_Loc As Short
        Dim AVE_Status_Byte_2_Loc As Short
        Dim AVE_Status_Byte_3_Loc As Short
        Dim AVE_Status_Byte_4_loc As Short
        Dim AVE_Status_Byte_5_loc As Short
        Dim AVE_Status_Byte_6_loc As Short
        Dim AVE_Status_Byte_7_loc As Short
        Dim AVE_Status_Byte_8_loc As Short
    End Structure
    ''' <summary>
    ''' A layout table that mixes descriptive values (model, extended model, software version, point
    ''' count, spacing, trace count) with positions, masks and Single divisors, unlike the two SM6
    ''' tables, which hold mostly positions.
    ''' </summary>
    Public Structure SMTraceDataLoc ' What is the location of these Frequency axis dependent variables
        'for each of the supported Rendalor CE models -- And can anyone identify these bytes and bits??
        Dim model As Short
        Dim extmodel As String
        Dim softwareVersion As String

        ''' <summary>
        ''' Integer, so a byte count larger than the Short positions can reach still fits.
        ''' </summary>
        Dim numBytes As Integer
        Dim dataPoints As Short
        Dim minFreqSpacing As Single

        ''' <summary>
        ''' Short, defaulting to 0 until set.
        ''' </summary>
        Dim maxTraces As Short
        Dim bytesFollowingLoc As Short
        Dim ModelLoc As Short
        Dim extModelLoc As Short
        Dim softwareVerLoc As Short
        Dim domainLoc As Short
        Dim startFreqLoc As Short
        Dim stopFreqLoc As Short
        Dim stepSizeLoc As Short
        Dim scaleMinLoc As Short
        Dim scaleMaxLoc As Short

        ''' <summary>
        ''' VB is not case sensitive, so lowercase short is the same type as Short; marker1Loc and
        ''' marker2Loc appear here while marker3Loc to marker6Loc are declared further down.
        ''' </summary>
        Dim marker1Loc As short
        Dim marker2Loc As short
        Dim markerQuantity As Short

        Dim limitValueLoc As Short

        ' SWR/RL variables
        Dim startDistanceLoc As Short
        Dim stopDistanceLoc As Short
        Dim distanceMarker1Loc As Short
        Dim distanceMarker2Loc As Short
        Dim dielectricLoc As Short
        Dim insertionLossLoc As Short

        ''' <summary>
        ''' Three status byte positions here, against five and nine in the SM6 tables.
        ''' </summary>
        Dim statusByte1Loc As Short
        Dim statusByte2Loc As Short
        Dim statusByte3Loc As Short 'SM7
        Dim FirstDataLoc As Short

        ''' <summary>
        ''' Marker masks, delta masks and the other masks in this table are all Short.
        ''' </summary>
        Dim limitStatusMask As Short
        Dim marker1StatusMask As Short
        Dim marker2StatusMask As Short
        Dim marker3StatusMask As Short
        Dim marker4StatusMask As Short
        Dim marker5StatusMask As Short
        Dim marker6StatusMask As Short
        'SM7 Variables
        Dim marker1DeltaMask As Short
        Dim marker2DeltaMask As Short
        Dim marker3DeltaMask As Short
        Dim marker4DeltaMask As Short
        Dim marker5DeltaMask As Short
        Dim marker6DeltaMask As Short
        Dim IcalStatusMask As Short 'SM7
        Dim calStatusMask As Short
        Dim swrRlMask As Short
        Dim distanceUnitMask As Short
        ''' <summary>
        ''' The remaining four marker positions and four distance marker positions complete the
        ''' six-marker sets begun above.
        ''' </summary>
        Dim marker3Loc As Short
        Dim marker4Loc As Short
        Dim marker5Loc As Short
        Dim marker6Loc As Short
        Dim distanceMarker3Loc As Short
        Dim distanceMarker4Loc As Short
        Dim distanceMarker5Loc As Short
        Dim distanceMarker6Loc As Short
        Dim WaveguideCutoffFreqLoc As Short
        Dim WaveguideInsertLossloc As Short
        Dim timeStampLoc As Short
        Dim dateStampLoc As Short
        Dim designatorLoc As Short
        'SM7 Variables
        Dim CalTypeMask As Short
        Dim DitherStatusMask As Short
        Dim OutputPowerStatusMask As Short
        Dim BiasTeeStatusMask As Short
        Dim BiasTeeVoltageLoc As Short
        Dim BiasTeeCurrentLoc As Short

        ''' <summary>
        ''' All five divisors are Single and default to 0; dividing a raw 1234 by 100 gives 12.34,
        ''' while dividing by an unset divisor gives Infinity, or NaN for 0 divided by 0, rather
        ''' than an error.
        ''' </summary>
        Dim generalDivisor As Single
        Dim freqDivisor As Single
        Dim insertionLossDivisor As Single
        Dim dielectricConstantDivisor As Single
        Dim distanceDivisor As Single

        ''' <summary>
        ''' The unit string has no fixed width and defaults to Nothing, unlike the fixed 6-character
        ''' FrequencyUnit in the record.
        ''' </summary>
        Dim FrequencyUnit As String
        Dim FreqMultiplierToHz As Single
        Dim propvelocity As Double
        ''' <summary>
        ''' Integer fields, matching the SA table, while ImpedanceLoss stays Double.
        ''' </summary>
        Dim ReferenceLevelOffset As Integer 
        Dim Impedance As Integer
        Dim ImpedanceLoss As Double
        Dim TGfrequencyOffset As Integer
        Dim TGOutputpowerlevel As Integer
    End Structure
    ''' <summary>
    ''' Groups the numeric inputs for a distance calculation: distance range, dielectric constant,
    ''' start and step frequency, insertion loss, point count, a minimum return floor, a cutoff
    ''' frequency, a unit code and a velocity.
    ''' </summary>
    Public Structure AW_DTF_type
        Dim startDist As Double
        Dim stopDist As Double
        Dim dielConstant As Double
        Dim startFreq As Double
        Dim deltaFreq As Double
        Dim insertionLoss As Double
        ''' <summary>
        ''' Double, so a count stored here needs an integer conversion before it can size an array
        ''' or bound a loop index.
        ''' </summary>
        Dim inputPoints As Double
        Dim minimumDbReturn As Double
        Dim wgcutoffFreq As Double
        ''' <summary>
        ''' The only Short field; under Option Strict Off assigning a value outside plus or minus
        ''' 32767 raises an OverflowException.
        ''' </summary>
        Dim measurement_units As Short
        Dim propvelocity As Double
    End Structure
    ''' <summary>
    ''' One limit line segment: a status and two frequency and value endpoints; limit_segment in the
    ''' record holds ten of them, all zero after Initialize.
    ''' </summary>
    Public Structure limit_segment_type
        Dim limit_seg_status As Short
        Dim limit_seg_start_freq As Double
        Dim limit_seg_start_value As Double
        Dim limit_seg_stop_freq As Double
        Dim limit_seg_stop_value As Double
    End Structure
    ''' <summary>
    ''' One entry in a list of traces, holding the trace's date and time both as text and as a Date,
    ''' plus a sort key, a name, a selection flag and an index.
    ''' </summary>
    Public Structure trace_name_type
        Dim Trace_Measurement_mode As Short
        Dim Trace_Date_String As String
        ''' <summary>
        ''' A String key orders by characters, so "10" sorts before "9", whereas Trace_Date_Time
        ''' compares chronologically.
        ''' </summary>
        Dim Trace_Sorting_Key As String
        Dim Trace_Time_String As String
        ''' <summary>
        ''' A Date field defaults to midnight of 1 January of year 1, so an unset entry sorts before
        ''' any real timestamp.
        ''' </summary>
        Dim Trace_Date_Time As Date
        Dim Trace_Name As String
        Dim Trace_selected As Boolean
        ''' <summary>
        ''' Short, so it can refer only to indices up to 32767.
        ''' </summary>
        Dim Trace_SM_Index As Short
    End Structure

End Module
