' Holds the program-wide state shared through public module fields: trace data arrays, ten
' instrument trace headers, user settings, form flags and fixed constants.
' Init_Public_Trace_Header gives every header and its ten limit segments a known starting value.
' read_application_registry fills the settings fields from values stored under the executing
' assembly's name, in the "Settings" section. When a stored value is missing, the default passed
' to GetSetting is used, and a few settings are forced back into range. FileExists and
' FolderExists tell a file path from a folder path by combining Dir with the path's attributes.
Option Strict Off
Option Explicit On
Imports PlotControl
Imports VB = Microsoft.VisualBasic

Module App_main
	
	Public Pub_SiteMaster_Header() As SiteTypes.SiteMasterDataType
    ''' <summary>
    ''' Each data array starts with one element per dimension, bounds (0, 0), so it is never Nothing
    ''' before real data replaces it.
    ''' </summary>
    Public Pub_freq_array(,) As Double = New Double(0, 0) {}
    Public Pub_Mag_array(,) As Double = New Double(0, 0) {}
    Public Pub_Phase_array(,) As Double = New Double(0, 0) {}
    ''' <summary>
    ''' The latitude and longitude arrays start with one row of 401 columns, indices 0 to 400.
    ''' </summary>
    Public Pub_GPS_Latitude(,) As Double = New Double(0, 400) {}
    Public Pub_GPS_Longitude(,) As Double = New Double(0, 400) {}


    ''' <summary>
    ''' Keeps one Deleted/Dirty pair for each form tracked here.
    ''' </summary>
    Public FState_PEGraph() As FormState
	Public MSCommCtl As System.Windows.Forms.Control
	''' <summary>
	''' All three names on this line are declared as Short.
	''' </summary>
	Public gSerial_Port, gProcessCancel, gblTransferStatus As Short
	Public gblDEFAULT_PROMPT As String
	Public gblbaudRate As Integer
	Public gblbaudrate_transfer As Integer
	
	Public Const Global_Alpha_Version As Boolean = False
	Public Const Global_Beta_Version As Boolean = True
	
	'Constants for Recent Files Registry
	Public Const ThisApp As String = "SMST32"
	Public Const ThisKey As String = "Recent Files"
	Public gCommID As Integer
	
    Public gLimit_image_num As Short
	Public gMarker_image_num() As Short
    Public gMouse_func_image_num As Short
    Public gSave_image_num As Short
    Public gCopy_image_num As Short
    Public gDTF_image_num As Short
    Public gSmith_image_num As Short
    Public gPlot_prop_image_num As Short
    Public gPlot_info_image_num As Short
    Public gPrint_image_num As Short
    Public gGoDatabase_image_num As Short
    Public gblUnsavedPrompt As Short
''' <summary>
''' Fixed reply lengths, in bytes, for two instrument exchanges.
''' </summary>
Public Const SITEMSTR_REM_RESP_BYTES As Short = 13
Public Const CABLE_QUERY_RETURN_BYTES As Short = 24
Public Out_str_gsm As String

    Public gblDistanceUnit As Short
	Public gblDtfWindowing As Short
	Public gblComPort As Short
    Public gblDtfCableUnit As Short
	Public gblSplashScreen As Short
    Public gblLineWidth As Short

	Public gblClipboardFormat As Short
	Public gblPlotScaling As Short
	Public gblRightMouseButtonFunction As Short
	Public gbldateformat As Short
	Public gbldatfile As Short
    Public gblFooter_ACPRStatus As Short
    Public gblFooter_PropVelStatus As Short
    Public gblFooter_OverlayIndicatorStatus As Short
    Public gblfooter_ImpedanceStatus As Short
    Public gblFooter_CalStatus As Short
	Public gblFooter_BiasTeeStatus As Short
	Public gblFooter_ModelStatus As Short
	Public gblFooter_TimeDateStatus As Short
	Public gblfooter_Referenceleveloffset As Short
	Public gblDtfError As Boolean
    Public gblprobval_status As Short
    Public gbldate_status As Short
    Public gblApplicationCloseDown As Boolean
    Public FState_PowerMeter() As FormState
    Public Doc_PowerMeter As Boolean
    Public Doc_PowerMeter_Empty As Boolean

'Define constants for the spread sheet setup

	Public Const flexAlignLeftTop As Short = 0
	Public Const flexAlignLeftCenter As Short = 1
	Public Const flexAlignLeftBottom As Short = 2
	Public Const flexAlignCenterTop As Short = 3
	Public Const flexAlignCenterCenter As Short = 4
	Public Const flexAlignCenterBottom As Short = 5
	Public Const flexAlignRightTop As Short = 6
	Public Const flexAlignRightCenter As Short = 7
	Public Const flexAlignRightBottom As Short = 8
	Public Const flexAlignGeneral As Short = 9
	
	Public Const MENU_ON As Short = 1
	Public Const MENU_OFF As Short = 0
	
	Public Const FIND_INDEX_OPEN As Short = 0
	Public Const FIND_INDEX_NEW As Short = 1
	
    Public Const CABLE_NAME_MAX_LEN As Short = 15

    ''' <summary>
    ''' Error codes begin at 100, so success is ERR_NONE (100), not 0.
    ''' </summary>
    Public Const ERR_NONE As Short = 100
	Public Const ERR_SITEMSTR_TIMED_OUT As Short = 101

    ''' <summary>
    ''' The size limit of 550 is a Short constant shared with other code.
    ''' </summary>
    Public Const MAX_DATA_ARRAY_SIZE As Short = 550

    Public ms2711a_Loc As SiteTypes.SM6_SA_TraceDataLoc
    Public ms332c_Loc As SiteTypes.SM6_SA_TraceDataLoc

    Public gFirstTime As Short
    Public gToolsHidden As Boolean

	Public g_Databases As Object
	
	Public SmithVal_pos_left As Integer
	Public SmithVal_pos_top As Integer
	Public MeasCalc_pos_left As Integer
	Public MeasCalc_pos_top As Integer
	
	Public PlotInfo_pos_left As Integer
	Public PlotInfo_pos_top As Integer

    ''' <summary>
    ''' Both flags are Short rather than Boolean, so callers store numeric values in them.
    ''' </summary>
    Public Structure FormState
        Public Deleted As Short
        Public Dirty As Short
    End Structure

#Region "Trace_File_Header"

    ''' <summary>
    ''' Resets all ten entries of Pub_SiteMaster_Header to empty strings, zero numbers, cleared
    ''' markers and cleared limit segments. A few fields get non-zero defaults, covered below.
    ''' Callers may reuse the existing array instead of reallocating it.
    ''' </summary>
    Public Sub Init_Public_Trace_Header()

        ' When Reset_Renamed is 1, the jump skips the ReDim, and the reset loop runs on the array
        ' already in place.
        If Reset_Renamed = 1 Then GoTo Exit_Sub

        ' Allocates ten headers, indices 0 to 9. When Reset_Renamed is 1 this is skipped and the
        ' existing array is kept. Each of the ten headers is reset below, so that every trace of a
        ' file has its limit segments and empty strings.
        ReDim Pub_SiteMaster_Header(9)
        Pub_SiteMaster_Header.Initialize()

Exit_Sub:

        ' Runs for both paths into this point, so each header is cleared whether it was just
        ' allocated or reused.
        Dim h As Short
        For h = 0 To 9
        With Pub_SiteMaster_Header(h)
            .Initialize()
            .SiteMasterSerialNum = 0
            .SiteMasterModel = ""
            .FirmwareVersion = ""
            .Filename = ""
    .dataPoints = 0
 .domain = 0
 .Measurement_Mode = 0
    .StartFrequency = 0
    .StopFrequency = 0
    .minFreqSpacing = 0
    .stepFrequency = 0
      .scaleMin = 0
    .scaleMax = 0
    .autoScaleStatus = False
    .limitValue = 0
 .limitStatus = 0
    .IcalStatusFlag = 0
    .calStatusFlag = 0
    .calType = 0
    .timeStamp = ""
    .dateStamp = ""
    .designator = ""
       .marker1ArrayPoint = 0
    .marker2ArrayPoint = 0
    .marker3ArrayPoint = 0
    .marker4ArrayPoint = 0
    .marker5ArrayPoint = 0
    .marker6ArrayPoint = 0
    .marker1Frequency = 0
    .marker2Frequency = 0
    .marker3Frequency = 0
    .marker4Frequency = 0
    .marker5Frequency = 0
    .marker6Frequency = 0
    .marker1Status = False
    .marker2Status = False
    .marker3Status = False
    .marker4Status = False
    .marker5Status = False
    .marker6Status = False
        .marker1Value = 0
    .marker2Value = 0
    .marker3Value = 0
    .marker4Value = 0
    .marker5Value = 0
    .marker6Value = 0
    .marker1DeltaStatus = 0
    .marker2DeltaStatus = 0
    .marker3DeltaStatus = 0
    .marker4DeltaStatus = 0
    .marker5DeltaStatus = 0
    .marker6DeltaStatus = 0
  .dtfType = 0
    .startDistance = 0
    .stopDistance = 0
    .dielectricConstant = 0
    .insertionLoss = 0
    .WaveguideCutoffFreq = 0
    .WaveguideInsertLoss = 0
    .distanceUnit = 0
    .dtfWindow = 0
            .Cablename = ""
            .WGname = ""
            .FrequencyUnit = 0
            ' MeasurementUnit is the one string given a non-empty default, "MeterR"; every other
            ' string here is set to "".
            .MeasurementUnit = "MeterR"
            .XAxisUnit = 0
            .cwSweep = False
    .FreqMultiplierToHz = 0
    .DitherStatus = 0
    .OutputPowerStatus = 0
    ' OutputPower, BiasTeeVoltage and BiasTeeCurrent start at -999 rather than 0, unlike the other
    ' numeric fields.
    .OutputPower = -999
    .BiasTeeStatus = 0
    .BiasTeeVoltage = -999
    .BiasTeeCurrent = -999
    .CenterFrequency = 0
    .SpanFrequency = 0
    .VBW = 0
    .RBW = 0
    .Attenuation = 0
    .overlayCol = 0
    .numTraces = 0
    .thickLines = 0
    .XAxisLabel = ""
    .YAxisLabel = ""
    .MainTitle = ""
    .SubTitle = ""
    .YAxisStyle = 0
    .YAxisTicks = 0
    .FontFamily = 0
    .Footer_BiasTeeStatus = 0
    .Footer_CalStatus = 0
    .Footer_ModelStatus = 0
    .Footer_TimeDateStatus = 0
    .Footer_PropVelStatus = 0
    .Footer_ACPRStatus = 0
    .Footer_CPStatus = 0
    .Footer_ImpedanceStatus = 0
    .Footer_OverlayIndicatorStatus = 0
    .Footer_PropVelStatus = 0
    .SA_Amplitude_Units = 0
    .SA_Antenna_factor_correction = 0
    .SA_Detection_Algorithm = 0
    .AntennaName = ""
    .acprstatus = False
    .MCPStart = 0
    .MCPStop = 0
    .LACStart = 0
    .LACStop = 0
    .UACStart = 0
    .UACStop = 0
    .ChannelPowerStatus = False
    .MCBvalue = 0
    .ACVWvalue = 0
    .CSPvalue = 0
    .MCPvalue = 0
    .LCPvalue = 0
    .UCPvalue = 0
    .Cpvalue = 0
    .CpDvalue = 0
    .mWReadOut = 0
    .ChannelPowerDensity = 0
    .rwReadoutChanDensity = 0
    .rwReadoutChanPower = 0
	
' Clears limit segments 0 to 9 of the current header, so each header's limit_segment must hold at
' least ten entries.
Dim i As Short
For i = 0 To 9
        .limit_segment(i).limit_seg_status = 0
        .limit_segment(i).limit_seg_start_freq = 0
        .limit_segment(i).limit_seg_stop_freq = 0
        .limit_segment(i).limit_seg_start_value = 0
        .limit_segment(i).limit_seg_stop_value = 0
Next i

  End With
        Next h

    End Sub


    ''' <summary>
    ''' Loads user preferences into the global fields. Each read passes a default, so a first run
    ''' with nothing stored still gets values. CShort raises an exception if a stored value is not
    ''' numeric.
    ''' </summary>
    Public Sub read_application_registry()

        ' The settings key is named after the executing assembly. The splash screen setting
        ' defaults to 1.
        gblSplashScreen = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "SplashScreen%", CStr(1)))
        gblComPort = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "CommPort%", CStr(1)))
        ' Only ports 1 to 6 are accepted; for example, a stored 9 or 0 becomes 1.
        If gblComPort < 1 Or gblComPort > 6 Then
            gblComPort = 1
        End If

		' The section is written "settings" here but "Settings" elsewhere. Registry key names
		' ignore case, so both reach the same section.
		gbldateformat = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "settings", "Dateformat%", CStr(1)))
		
' Line width defaults to 0 and, like most settings here, is used as stored without a range check.
gblLineWidth = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "LineWidth%", CStr(0)))
		
        gblPlotScaling = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "DefaultScaling", CStr(1)))
        gblClipboardFormat = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "ClipboardFormat%", CStr(0)))
        gblUnsavedPrompt = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "UnsavedPrompt", CStr(1)))
        gblDtfWindowing = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "DTF_Win_Method%", CStr(0)))

        ' Windowing is kept within 0 to 3; for example, a stored 5 falls back to 0.
        If gblDtfWindowing < 0 Or gblDtfWindowing > 3 Then
            gblDtfWindowing = 0
        End If

        ' The distance unit defaults to 1 and has no range check, even though its key name ends in
        ' "$".
        gblDistanceUnit = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "DTF_Distance_Unit$", CStr(1)))

        ' The stored value is a choice index, not a rate. For example, 3 gives 56000 baud; 0, the
        ' default, and any value outside 1 to 4 give 9600.
        Select Case CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Comm_transfer_baud%", CStr(0)))
            Case 1
                gblbaudrate_transfer = 19200
            Case 2
                gblbaudrate_transfer = 38400
            Case 3
                gblbaudrate_transfer = 56000
            Case 4
                gblbaudrate_transfer = 115200
            Case Else
                gblbaudrate_transfer = 9600
        End Select

        ' The cable unit is always set to 1 and is not read from stored settings.
        gblDtfCableUnit = 1

		gblRightMouseButtonFunction = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "RightMouseFunc%", CStr(1)))

        ' Every footer flag below defaults to 1 when nothing is stored.
        gblFooter_CalStatus = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Footer_CalStatus%", CStr(1)))
		gblFooter_BiasTeeStatus = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Footer_BiasTeeStatus%", CStr(1)))
		gblFooter_ModelStatus = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Footer_ModelStatus%", CStr(1)))
		gblFooter_TimeDateStatus = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Footer_TimeDateStatus%", CStr(1)))
		gblFooter_PropVelStatus = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Footer_PropVelStatus%", CStr(1)))
		gblFooter_ACPRStatus = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Footer_ACPRStatus", CStr(1)))
		gblFooter_OverlayIndicatorStatus = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Footer_OverlayIndicatorStatus", CStr(1)))
		gblfooter_ImpedanceStatus = CShort(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Footer_ImpedanceStatus", CStr(1)))
	End Sub
	
	''' <summary>
	''' Dir returns the name of a match or "", so a non-empty result together with a non-empty
	''' Filename means something exists at the path. GetAttr then rejects directories, so only files
	''' return True. Because VB's And does not short-circuit, Dir runs even when Filename is empty.
	''' </summary>
	Public Function FileExists(ByVal Filename As String) As Boolean
		If (Dir(Filename) > "") And (Filename > "") Then
			FileExists = (GetAttr(Filename) And VB.FileAttribute.Directory) <> VB.FileAttribute.Directory
		Else
			FileExists = False
		End If
	End Function
	
	''' <summary>
	''' Passing the Directory attribute lets Dir match folders. The GetAttr test then returns True
	''' only when the path itself is a directory, so an existing plain file returns False.
	''' </summary>
	Public Function FolderExists(ByVal Filename As String) As Boolean
		If (Dir(Filename, VB.FileAttribute.Directory) > "") And (Filename > "") Then
			FolderExists = (GetAttr(Filename) And VB.FileAttribute.Directory) = VB.FileAttribute.Directory
		Else
			FolderExists = False
		End If
	End Function
#End Region
End Module
