Option Strict Off
Option Explicit On

''' <summary>
''' Members of a Module are shared, so each field below is one value for the whole application.
''' Whatever one screen stores stays visible to every other screen until it is overwritten.
''' Unassigned numerics start at 0, strings at Nothing and booleans at False.
''' </summary>
Module SiteConstants


		'-----------------------------------------------------------------------------
		'  File:  SITE.BAS                                           Edit Date: 5/28/97
		'
		'-----------------------------------------------------------------------------

		'-- "M,W" options.
		Public Const SM_NO As Short = 0
		Public Const SM_YES As Short = 1
		''' <summary>
		''' SM_ON equals SM_YES and SM_OFF equals SM_NO, so a stored 0 or 1 reads the same under
		''' either pair.
		''' </summary>
		Public Const SM_ON As Short = 1
		Public Const SM_OFF As Short = 0

		'-- used for display in Site's graphing controls in ConfigErrorDisplay.
		Public Const GRAPH_CONTROL_PEGRAPH As Short = 1
		Public Const GRAPH_CONTROL_PESMITH As Short = 2

		'-- used to assign a model number for the MS2711 analyzers.  This was done
		'-- to avoid conflicts with previously programmed constants.
		'-- one for each Cable/Waveguide Measurement Module (S-113B)
		'-- 1 for each 3-Port Module (S-331A/B), (S-251A/B)
		Public Const MODEL_CODE_S113B As Short = 6
		Public Const MODEL_CODE_S331A As Short = 2
		''' <summary>
		''' S331B uses 6, the same code as S113B, so this number alone does not tell the two modules
		''' apart.
		''' </summary>
		Public Const MODEL_CODE_S331B As Short = 6
		Public Const MODEL_CODE_S251A As Short = 4
		Public Const MODEL_CODE_S251B As Short = 7
		'-- for the 2711 analyzers, module code of 6 for secondary A port connection
		'-- code of 10 for secondary B port connection.
		Public Const MODEL_CODE_MS2711 As Short = 6
		''' <summary>
		''' MS2711 is also 6, shared with S113B and S331B. A code of 6 needs other context to
		''' identify the model.
		''' </summary>
		Public Const MODEL_CODE_MS2711A As Short = 10

		'-- for MagicCapture & comm queries.
		Public Const RETRY_COUNT_MAX As Short = 10
		' C/WG bias offset in DC volts: (now a static site variables)
		' resistance of connecting cables, in ohms: (now a static site variables)
		' DC voltage constant to subtract from normal Trans Gain AC+DC
		' TG measurement ("acpr = acpr - GV_REF")
		Public ohmloss As Double
		Public GVRef As Double
		Public GVRefOffset As Double
		Public TGOFF As Double
		Public TGPULSE As String
		Public ohm As String
		Public TGGLOBALVAR As String
Public X As Short
Public Y As Short
		Public TG As Object
	''' <summary>
	''' Typed Object, so with Option Strict Off every member access on it is bound at run time. A
	''' misspelled member fails only when that line runs.
	''' </summary>
	Public PGV As Object
		Public FreqInMarker6 As Double
		Public FreqInMarker5 As Double
		Public MarkerPeakV5 As Double
		Public MarkerPeakV6 As Double
		Public the_operator_name As String

Public FilenameVar As String
''' <summary>
''' These five flags all start False. Nothing in this module keeps them mutually exclusive, so
''' whoever sets one must clear the others.
''' </summary>
Public bKeepExisting As Boolean
Public bOverwrite As Boolean
Public bPrompt As Boolean
Public bSkip As Boolean
Public bViewOnly As Boolean

Public m As Short
Public overlay1 As Short
Public TokyoBaud As Double
Public tempvary As Double
Public tempvarx As Double
Public Dateok As Double
Public MultiTraceON As Double
Public storemin As Single
Public Grphprop As Double
Public ValleyValue As Double
Public FreqInMarker1 As Double
Public MarkerPeakV1 As Double
Public PeakValue As Double
Public DTFVAR As Double
Public g As Short
Public InsLossVar As String
Public ValleyVj As Double
Public LV As Double
Public chkpeakmarker2 As Double
Public chkpeakmarker1 As Double
Public chkpeakmarker3 As Double
Public PeakVj As Double
Public getout As Double
Public ivalue As Short
Public DeltaSTA As Double
Public chkvalleymarker1 As Double
Public chkpeakmarker4 As Double
Public chkvalleymarker2 As Double
Public OffsetVar As Double
Public IUnit As String
Public chksmithpeak6 As Double
Public chkpeakmarker6 As Double
Public chkpeakmarker5 As Double
Public chksmithpeak5 As Double
Public chksmithvalley5 As Double
Public chkvalleymarker5 As Double
Public chksmithvalley6 As Double
Public chkvalleymarker6 As Double
Public CurrentCapVar As Short
Public Ifvoltagevar As Short
Public ymd As Double
Public mdy As Double
Public chkvalleymarker4 As Double
Public chkvalleymarker3 As Double
Public chksmithpeak1 As Double
Public dmy As Double
Public Modevar1 As Double
Public jvalue As Short
Public chksmithvalley1 As Double
Public chksmithpeak3 As Double
Public chksmithpeak2 As Double
Public chksmithpeak4 As Double
Public dateformatvar As Double
Public chksmithvalley4 As Double
Public chksmithvalley2 As Double
Public chksmithvalley3 As Double
Public limitV As Double
Public ChannRW As String
Public ChannDRW As String
Public smithpeak As Double
Public Mkr_Freqvalue As Double
Public Mkr_Valuemarker As Double
Public smithpeakval As Double
Public Color2 As String
Public Color1 As String
Public Color3 As String
Public smithvalleyj As Double
Public smithvalleyval As Double
Public smithvalley As Double
Public PropVe As Double
Public kvalue As Short
Public lvalue As Short
Public Graphfileversion As Single
Public Dtfvar11 As Double
Public smithpeakj As Double
Public Dtffeet As Double
Public OK As Short
Public graphtype As Short

Public acprstatus As String
Public cstatus As String
Public tempcp As String
Public dbVAR As Double
Public CSPvalue As Double
Public MCBWvalue As Double
Public Cpvalue As Double
Public CpDvalue As Double
Public ACVWvalue As Double
Public MCPvalue As Double
Public LinearVar As Double
Public LCPvalue As Double
Public UCPvalue As Double
Public tempacpad As String
Public tempacp As String
Public tempCellStd As String
Public current_capture_index86 As Short
Public UACStop As Double
Public LACStart As Double
Public MCPStop As Double
Public cfacp As Double
Public MCPStart As Double
Public LACStop As Double
Public UACStart As Double
Public ImpLossVar As Double
Public over1 As Double
Public acpassign As Short
Public acpr2 As Short
Public current_capture_index87 As Short
Public Q As Short
Public current_capture_index99 As Short
Public tempacp1 As String
Public Maxyvalue As Double
Public DTF1PEAK As Double
Public undodmvcov As Double
Public undovar As Double
Public over2 As Double
Public AveValue As Double
Public DTF1VALLEY As Double
Public checkistrue As Double
Public pvvalue As Double
Public newunit As Double
Public limitvar As Double
Public oldunit As Double
Public limitval As Double
Public MarkOFFVar As Double
Public yaxislimitvar As String
Public C As String
Public OptionB As String
Public Biasoptionvar As String
Public LinearUnitLimit As String
Public impedval As Double
Public dateStringVar As Date
Public saveall As Double
Public seclimitvar As Double
Public TriggerUnit As String
Public TriggerVar As String
Public MinSweep As String
''' <summary>
''' The unit multipliers are not initialized here. Anything multiplied by one of them before it is
''' assigned comes out as 0.
''' </summary>
Public fW_unit As Double
Public uW_unit As Double
Public nW_unit As Double
Public pW_unit As Double
Public mW_unit As Double
Public M5Unit As String
Public M3Unit As String
Public M1Unit As String
Public M2Unit As String
Public M4Unit As String
Public M6Unit As String
Public SaveDatVar As Double
Public oldSpaMeas As Double
Public newSpaMeas As Double
Public SaveDATfileMenu As Double
Public VideoTrigVal As Double
Public ModelQvar As String
Public ModelStr As String
Public SayNotoallvar As Double
Public CtoIGlobalVar As Double
Public CtoIString4 As String
Public CtoIString2 As String
Public CtoIString As String
Public TitlevarStr As String
Public CtoIString1 As String
Public CtoIString3 As String
Public CtoIString5 As String
Public SecondTraceID As String
Public VerNumVar As String
Public CtoIString6 As String
Public FirstTraceID As String
Public InterferenceVar As String
''' <summary>
''' There are ten slots, 0 to 9, matching REG_NAME0 to REG_NAME9 and the "OperatorNameX" INI
''' entries.
''' </summary>
Public gblOperatorName7 As String
Public gblOperatorName5 As String
Public gblOperatorName3 As String
Public gblOperatorName1 As String
Public gblOperatorName0 As String
Public gblOperatorName2 As String
Public gblOperatorName4 As String
Public gblOperatorName6 As String
Public gblOperatorName8 As String
Public gblOperatorName9 As String
Public filesConver As Double
Public datvar As Double
Public span_xVar As Double
Public gblSpanVar As Double
Public CoverIDBvar As Double
Public Reset_Renamed As Double
Public filesskipped As Double
Public PathVar As String
Public strpath As String
Public multipath1 As String
Public PathOut As String
Public mousevar As Double
Public fileSelect As Double
Public datormdb As Double
''' <summary>
''' Short holds at most 32,767. Counting past that throws an OverflowException instead of wrapping.
''' </summary>
Public totalcount As Short
Public count As Short
Public dbcountvar As Double
Public dbcount As Short
''' <summary>
''' Same Short limit as totalcount. A file total above 32,767 cannot be stored here.
''' </summary>
Public Totalfilecount As Short
Public dbcount1 As Short
Public strVarpath As String
Public newfilename As String
Public S1 As String
''' <summary>
''' FixedLengthString always holds exactly 15 characters. Shorter assignments are padded with spaces
''' and longer ones are cut, so comparisons must allow for trailing blanks. Each of the four stamps
''' is its own instance, created when the module is first used.
''' </summary>
Public DateStampVar As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(15)
Public DateStampVar1 As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(15)
Public DateStampVar2 As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(15)
Public DateStampVar3 As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(15)

		' Used to generate net name with date stamp.
		' Constants for SITE Status Strings
		Public Const SITEMSTR_MAX_POINTS As Short = 130
		'   previously 195, 132, 131
		Public Const SITEMSTR_MAX_TRACES As Short = 70
		' value used in in SiteDataFile and SiteIntrface
		' Constants related to DLL's sitemstr constants
		'-- for I&II.
		Public Const SITEMSTR_MODEL_LOC As Short = 3
		Public Const SITEMSTR_EXT_MODEL_LOC As Short = 5
		' the following constants were changed for either of the two instruments.
		' Instead of counting all the bytes in the header, they denote the start of
		' the first data point.
		' The first 73 bytes are sent back from the DLL for the header block
		' (73 for I:70 for II.  (123 bytes for RF-Source header, all models.)
		' Machine status codes.
		Public Const SITEMSTR_I_REM_RESP_BYTES As Short = 6
		Public Const SITEMSTR_II_REM_RESP_BYTES As Short = 13
		'-- how many data points per trace there should be.
		Public Const SITEMSTR_INACTIVE As Short = 0
		''' <summary>
		''' WAITING and SUCCESS share the value 1, so a status of 1 means either one, depending on
		''' which call returned it.
		''' </summary>
		Public Const SITEMSTR_WAITING As Short = 1
		Public Const SITEMSTR_SUCCESS As Short = 1
		Public Const SITEMSTR_IN_PROGRESS As Short = 2
		Public Const SITEMSTR_PLOT_IN_PROGRESS As Short = 3
		Public Const SITEMSTR_ABORTED As Short = 4
		'-- error codes ("inactive" for Site's values of machine status codes)
		Public Const SITEMSTR_ERR_EXTRA_BYTE As Short = 5
		Public Const SITEMSTR_ERR_UNDETERMINED As Short = 6
		Public Const SITEMSTR_ERR_BAD_BYTES As Short = 7
		' for MagicCapture's use only!  (0 - 7 reserved).
		Public Const SITEMSTR_ACQUIRING As Short = 10
		''' <summary>
		''' These sit above the reserved 0-7 range; 8 and 9 are not assigned here. New codes must
		''' not reuse 0-7.
		''' </summary>
		Public Const SITEMSTR_RELEASING As Short = 11
		'-- added 2/3/95 for S-331
		Public Const SITEMSTR_INVALID_DATA As Short = 12
		'-- added 9/15/95
		Public Const SITEMSTR_TIMED_OUT As Short = 13
		Public Const SITEMSTR_COMM_PORT_ERR As Short = 14
		'-- added 11/30/95 for MS2711 (ALC ON/OFF situations).
		Public Const SITEMSTR_TRACE_EMPTY As Short = 15
		' serves as data type EXCLUSIVELY as of 6/18/93.
		' Min acceptable data limits (for graphing only), as opposed to limits that
		' will cause an instrumentation or machine error.
		Public Const SITEMSTR_MIN_RL As Double = -60.0#
		Public Const SITEMSTR_MIN_CL As Double = -60.0#
		Public Const SITEMSTR_MIN_DTF_RL As Double = -80.0#
		' use for any DTF mode.
		Public Const SITEMSTR_MAX_TRANS As Double = 100.0#
		Public Const SITEMSTR_MIN_TRANS As Double = -120.0#
		' for both regular and autocalibrate traces.
		Public Const SITEMSTR_MAX_FREQ_MON As Double = 100.0#
		Public Const SITEMSTR_MIN_FREQ_MON As Double = -100.0#
		' definitely "legal" for the 2040.  changed 12/8/95.  (9/8/95) - for Site II.
		Public Const SITEMSTR_MAX_SWR As Double = 65.0#
		''' <summary>
		''' This name has no directory, so wherever it is opened as a path it resolves against the
		''' process's current directory.
		''' </summary>
		Public Const SITEMSTR_TEMP_FILE As String = "SITEMSTR.TMP"
		' Current units for any applicable SITE trace (Cable, WG & Trans).
		Public Const SITEMSTR_DIST_FEET As Short = 0
		Public Const SITEMSTR_DIST_METERS As Short = 1
		' domain of each trace (both cable and wvguide).
		Public Const SITEMSTR_DOMAIN_FREQUENCY As Short = 0
		Public Const SITEMSTR_DOMAIN_TIME As Short = 1
		' for SMITH_CHART data mode.
		Public Const SITEMSTR_RL As Short = 0
		Public Const SITEMSTR_SWR As Short = 1
		''' <summary>
		''' These SITEMSTR unit strings are identical to the DATAMODE_*_UNIT strings below. If one
		''' text is changed without the other, the two will disagree.
		''' </summary>
		Public Const SITEMSTR_RL_UNIT As String = "Return Loss (dB)"
		Public Const SITEMSTR_SWR_UNIT As String = "VSWR"
		Public Const SITEMSTR_MILLIRHO_UNIT As String = "mRho"
		''' <summary>
		''' The SITEMSTR mode numbers 0, 1, 6, 7 and 8 are the same as DATAMODE_RL, _SWR, _CL,
		''' _TRANS and _FREQ_MON.
		''' </summary>
		Public Const SITEMSTR_CL As Short = 6
		Public Const SITEMSTR_CL_UNIT As String = "Cable/WG Loss (dB)"
		Public Const SITEMSTR_TRANS As Short = 7
		Public Const SITEMSTR_TRANS_UNIT As String = "Trans. Gain (dB)"
		Public Const SITEMSTR_FREQ_MON As Short = 8
		Public Const SITEMSTR_FREQ_MON_UNIT As String = "Freq Mon (dB)"
		' Defines the line width (thickness) for any multiple plot (original or
		' archived), or multiplot DB with manipulated traces.
		Public Const THIN_LINE As Short = 0
		Public Const THICK_LINE As Short = 1
		' Constant used with COpyTo menu selection to clipboard in SiteDisplay.
		Public Const CLIPBOARD_GRAPH As Short = 0
		Public Const CLIPBOARD_TABULAR As Short = 1
		' type of y-axis scaling for both normal and smith chart.
		Public Const SCALE_AUTO As Short = 0
		Public Const SCALE_PER_SM As Short = 1
		' SM"X".READ_COMPLETE() side lobe characteristic (see DLLs sitemstr
		' header ("site_dll.h") prototype)
		Public Const RECTANGULAR As Short = 0
		Public Const NOMINAL_SIDE_LOBE As Short = 1
		Public Const LOW_SIDE_LOBE As Short = 2
		Public Const MINIMUM_SIDE_LOBE As Short = 3
		'  DTFMENU.FRM related constants
		Public Const DTF_COAX As Short = 0
		Public Const DTF_WAVEGUIDE As Short = 1
		''' <summary>
		''' Same 0/1 as SITEMSTR_DIST_FEET and SITEMSTR_DIST_METERS; likewise COAX and WAVEGUIDE
		''' repeat DTF_COAX and DTF_WAVEGUIDE.
		''' </summary>
		Public Const DTF_FEET As Short = 0
		Public Const DTF_METER As Short = 1
		Public Const COAX As Short = 0
		Public Const WAVEGUIDE As Short = 1
		''' <summary>
		''' Either input describes the same cable. Relative propagation velocity is 1 /
		''' sqrt(dielectric constant), so a dielectric constant of 2.25 gives 0.667.
		''' </summary>
		Public Const USE_DIEL_CONST As Short = 0
		Public Const USE_PROP_VEL As Short = 1
		'  used in SiteCable lists & primary (first) list file on INI.
		Public Const CUSTOM_CABLE As String = "Custom"
		' Desired state of machine calibration.
		Public Const CAL_OFF As Short = 0
		Public Const CAL_ON As Short = 1
		' Desired state of dithering (The "'" in display, such as Site xy-like att').
		Public Const DITHER_OFF As Short = 0
		Public Const DITHER_ON As Short = 1
		''' <summary>
		''' -999 is also PARAM_NOT_AVAIL. It lies outside DITHER_OFF and DITHER_ON, so it cannot be
		''' mistaken for a real state.
		''' </summary>
		Public Const DITHER_UNKNOWN As Short = (-999)
		'*! Make sure to check all limits graphing code if adding new limits constants!
		'-- if LimitsDisplay() Sub changes [not limits bitmaps, Marker Limits menu
		'   selections, or options], add new top limit display constant(s), & change
		'   MULTI_LIMIT_TOP_DISPLAY constant in \Managers\SiteDisplayThread to
		'   reflect the CORRECT one.
		' pattern file name change.
		Public Const LIMIT_OFF As Short = 0
		Public Const LIMIT_SINGLE_OFF As Short = 1
		Public Const LIMIT_MULTI_OFF As Short = 2
		Public Const LIMIT_SINGLE_ON As Short = 3
		Public Const LIMIT_MULTI_ON As Short = 4
		'-- for all values 9 - 0 in subscripts.
		Public Const MAX_LIMIT_SEGMENTS As Short = 10
		' Value when you cannot get a numeric return value from a Variant.
		Public Const PARAM_NOT_AVAIL As Short = (-999)
		Public Const PI As Double = 3.14159265359
		' Speed of light.
		Public Const LIGHT_SPEED As Double = 299800000.0#
		' feet to meteres conversion factor.
		Public Const FEET_PER_METER As Single = 3.28084!
		'  Site graphing constants related to Site DLLs and machine status:
		' *  Current modulation data modes.
		Public Const DATAMODE_RL As Short = 0
		Public Const DATAMODE_RL_TITLE As String = "Return Loss"
		Public Const DATAMODE_RL_UNIT As String = "Return Loss (dB)"
		Public Const DATAMODE_RL_MARKER_LABEL As String = "dB"
		Public Const DATAMODE_SWR As Short = 1
		Public Const DATAMODE_SWR_TITLE As String = "VSWR"
		Public Const DATAMODE_SWR_UNIT As String = "VSWR"
		Public Const DATAMODE_SWR_MARKER_LABEL As String = ""
		Public Const DATAMODE_DTF As Short = 2
		Public Const DATAMODE_DTF_TITLE As String = "Distance To Fault"
		Public Const DATAMODE_SMITH As Short = 3
		Public Const DATAMODE_MILLIRHO As Short = 4
		Public Const DATAMODE_MILLIRHO_TITLE As String = "milliRho"
		Public Const DATAMODE_MILLIRHO_MARKER_LABEL As String = "mRho"
		Public Const DATAMODE_RHO As Short = 5
		Public Const DATAMODE_RHO_TITLE As String = "Rho"
		''' <summary>
		''' 20 is kept well clear of the 0-9 mode range, so it is never confused with an actual data
		''' mode.
		''' </summary>
		Public Const DATAMODE_SOURCE_DETERMINED As Short = 20
		Public Const DATAMODE_CL As Short = 6
		Public Const DATAMODE_CL_TITLE As String = "Cable/Waveguide Loss"
		Public Const DATAMODE_CL_UNIT As String = "Cable/WG Loss (dB)"
		Public Const DATAMODE_CL_MARKER_LABEL As String = "dB"
		Public Const DATAMODE_TRANS As Short = 7
		Public Const DATAMODE_TRANS_TITLE As String = "Gain/Insertion Loss"
		Public Const DATAMODE_TRANS_UNIT As String = "Trans. Gain (dB)"
		Public Const DATAMODE_TRANS_MARKER_LABEL As String = "dB"
		Public Const DATAMODE_FREQ_MON As Short = 8
		Public Const DATAMODE_FREQ_MON_TITLE As String = "Frequency Monitor"
		' Need this for clipboard in sitedisplay.frm
		Public Const DATAMODE_FREQ_MON_UNIT As String = "Freq Mon (dB)"
		Public Const DATAMODE_SPEC_AN As Short = 9
		Public Const DATAMODE_SPEC_AN_TITLE As String = "Spectrum Analyzer"
		Public Const DATAMODE_SPEC_AN_UNIT As String = "Spectrum Analyzer (dBm)"
		Public Const DATAMODE_SPEC_AN_MARKER_LABEL As String = "dBm"
		' Current domain selected.
		Public Const DOMAIN_FREQ As Short = 0
		Public Const DOMAIN_DIST As Short = 1
		Public Const DOMAIN_SMITH As Short = 2
		' Standard menu items.
		Public Const STANDARD_RL As Short = 0
		Public Const STANDARD_SWR As Short = 1
		''' <summary>
		''' The STANDARD menu numbers reuse the DATAMODE numbers for the same modes. There is no
		''' STANDARD value 2, 5 or 8, and 10 and 11 have no DATAMODE counterpart.
		''' </summary>
		Public Const STANDARD_SMITH_CHART As Short = 3
		Public Const STANDARD_MILLIRHO As Short = 4
		Public Const STANDARD_CL As Short = 6
		Public Const STANDARD_TRANS As Short = 7
		Public Const STANDARD_SPEC_AN As Short = 9
		Public Const STANDARD_TRACKING_GEN As Short = 10
		Public Const STANDARD_TRACKING_GEN_FT As Short = 11
		Public Const STANDARD_RL_TITLE As String = "Return Loss"
		Public Const STANDARD_SWR_TITLE As String = "VSWR"
		Public Const STANDARD_DTF_TITLE As String = "Distance-to-fault"
		Public Const STANDARD_MILLIRHO_TITLE As String = "milliRho"
		Public Const STANDARD_CL_TITLE As String = "Cable/Waveguide Loss"
		Public Const STANDARD_SMITH_CHART_TITLE As String = "Smith Chart"
		Public Const STANDARD_TRANS_TITLE As String = "Gain/Insertion Loss"
		Public Const STANDARD_SPEC_AN_TITLE As String = "Spectrum Analyzer"
		Public Const STANDARD_TRACKING_GEN_TITLE As String = "Tracking Generator"
		Public Const STANDARD_TRACKING_GEN_FAST_TUNE_TITLE As String = "Tracking Generator Fast Tune"
		' Standard labels for marker and scale menus.
		Public Const STANDARD_VSWR_LABEL As String = "VSWR"
		Public Const STANDARD_RL_LABEL As String = "dB"
		Public Const STANDARD_MILLIRHO_LABEL As String = "milliRho"
		Public Const STANDARD_CL_LABEL As String = "dB"
		Public Const STANDARD_TRANS_LABEL As String = "dB"
		Public Const STANDARD_SPEC_AN_LABEL As String = "dBm"
		Public Const STANDARD_SPEC_AN_LABEL_dBM As String = "dBm"
		Public Const STANDARD_SPEC_AN_LABEL_dBV As String = "dBV"
		Public Const STANDARD_SPEC_AN_LABEL_dBmV As String = "dBmV"
		Public Const STANDARD_SPEC_AN_LABEL_dBuV As String = "dBuV"
		Public Const STANDARD_TRACKING_GEN_LABEL As String = "dB"
		Public Const STANDARD_MW_READOUT As String = "mW"
		Public Const STANDARD_SPEC_AN_LABEL_V As String = "V"
		Public Const STANDARD_SPEC_AN_LABEL_W As String = "W"
		Public Const STANDARD_VSWR_UNIT As String = ""
		Public Const STANDARD_RL_UNIT As String = "dB"
		Public Const STANDARD_MILLIRHO_UNIT As String = "mRho"
		Public Const STANDARD_CL_UNIT As String = "dB"
		Public Const STANDARD_TRANS_UNIT As String = "dB"
		Public Const STANDARD_SPEC_AN_UNIT As String = "dBm"
		Public Const STANDARD_TRACKING_GEN_UNIT As String = "dB"
		Public Const STANDARD_SMITH_CHART_UNIT As String = "Ohms"
		Public Const STANDARD_RL_MARKER_LABEL As String = "dB"
		Public Const STANDARD_SWR_MARKER_LABEL As String = ""
		Public Const STANDARD_MILLIRHO_MARKER_LABEL As String = "mRho"
		Public Const STANDARD_CL_MARKER_LABEL As String = "dB"
		Public Const STANDARD_TRANS_MARKER_LABEL As String = "dB"
		Public Const STANDARD_SPEC_AN_MARKER_LABEL_dBM As String = "dBm"
		Public Const STANDARD_SPEC_AN_MARKER_LABEL_dBV As String = "dBV"
		Public Const STANDARD_SPEC_AN_MARKER_LABEL_dBmV As String = "dBmV"
		Public Const STANDARD_SPEC_AN_MARKER_LABEL_dBuV As String = "dBuV"
		Public Const STANDARD_TRACKING_GEN_MARKER_LABEL As String = "dB"
		Public Const STANDARD_SMITH_CHART_LABEL As String = "dBm"
		Public Const STANDARD_MW_READOUT_MARKER As String = "mW"
		Public Const STANDARD_SPEC_AN_MARKER_LABEL_V As String = "V"
		Public Const STANDARD_SPEC_AN_MARKER_LABEL_W As String = "W"
		'  Capture and upload types (for "Source" menu in SolutionManager, and
		' DB transfers.  An ID is given to Digitizer Type.
		Public Const CAPTURE_MULTIPLE_PLOT As Short = 0
		Public Const CAPTURE_MULTIPLE_ARCHIVE As Short = 1
		Public Const CAPTURE_MULTIPLE_DB As Short = 2
		' Automatic MagicCapture IDs.
		Public Const MANUAL_TRANSFER As Short = 0
		Public Const MULTIPLE_TRANSFER As Short = 1
		'  Spectrum Analyzer Constants:
		'-- Amplitude units:
		Public Const SA_UNIT_dBM As Short = 0
		Public Const SA_UNIT_dBV As Short = 1
		Public Const SA_UNIT_dBmV As Short = 2
		Public Const SA_UNIT_dBuV As Short = 3
		''' <summary>
		''' The _Case values 0 and 1 overlap SA_UNIT_dBM and SA_UNIT_dBV. Never test them in the
		''' same comparison as the 0-5 unit codes.
		''' </summary>
		Public Const SA_UNIT_W_Case As Short = 0
		Public Const SA_UNIT_V_Case As Short = 1
		Public Const SA_UNIT_V As Short = 4
		Public Const SA_UNIT_W As Short = 5
		'-- detector types.  (sampling is mapped to RMS average in DLL).
		Public Const SA_DETECT_POS_PEAK As Short = 0
		Public Const SA_DETECT_AVERAGE As Short = 1
		Public Const SA_DETECT_NEG_PEAK As Short = 2
		Public Const SA_RMS_AVERAGE As Short = 3
		Public Const SA_SAMPLING As Short = 3
		' attenuation isn't hooked up.
		'  limit segment code operate - in conjunction with block carrige return:
		'  (#determined by user's #limit setting (10 for multiple limits))
		Public Const MULT_LIM_UP_SEG_1_STAT As Short = 16
		''' <summary>
		''' The status values cycle 16, 64, 1, 4, and several segments share a value. The constant
		''' alone does not identify a segment, only where it is read from does.
		''' </summary>
		Public Const MULT_LIM_UP_SEG_2_STAT As Short = 64
		Public Const MULT_LIM_UP_SEG_3_STAT As Short = 1
		Public Const MULT_LIM_UP_SEG_4_STAT As Short = 4
		Public Const MULT_LIM_UP_SEG_5_STAT As Short = 16
		Public Const MULT_LIM_LO_SEG_1_STAT As Short = 64
		Public Const MULT_LIM_LO_SEG_2_STAT As Short = 1
		Public Const MULT_LIM_LO_SEG_3_STAT As Short = 4
		Public Const MULT_LIM_LO_SEG_4_STAT As Short = 16
		Public Const MULT_LIM_LO_SEG_5_STAT As Short = 64
		' !*! If changing original sitemstr data points from 111, must be consitent
		' with DLL constant in siteIntrface
		Public Const ORIGINAL_SITEMSTR_DATA_POINTS As Short = 111
		''' <summary>
		''' This equals SITEMSTR_MAX_POINTS (130). ORIGINAL_SITEMSTR_DATA_POINTS (111) also fits
		''' within that maximum.
		''' </summary>
		Public Const SITEMSTR_2_DATA_POINTS As Short = 130
		Public Const MAX_OVERLAY_TRACES As Short = 10
		' database tables to show on INI file as most recently used - "twin".
		Public Const glb_CABLE_LIST_FILE As String = "cables1000Mhz.lst"
		Public Const glb_CABLE_LIST_FILE2 As String = "cables2000Mhz.lst"
	''' <summary>
	''' The 2, 25 and 60 suffixes pair each list file with REG_DTF_MEDIA_LIST2, REG_DTF_MEDIA_LIST25
	''' and REG_DTF_MEDIA_LIST60. The unsuffixed file pairs with REG_DTF_MEDIA_LIST.
	''' </summary>
	Public Const glb_CABLE_LIST_FILE25 As String = "cables2500Mhz.lst"
	Public Const glb_CABLE_LIST_FILE60 As String = "cables6000Mhz.lst"
    Public Const glb_WG_LIST_FILE As String = "wvguides.lst"

    ' size of array of cable and waveguide structures.
    Public gbl_wg_coax_type_str As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(20)
    ' INI Info:
    ' [s106_Parameters]
    '-- used in Parameters menu/form.
    Public Const INI_DIELECTRIC_CONSTANT As String = "DielectricConstant"
    Public Const INI_PROPAGATION_VELOCITY As String = "PropagationVelocity"
    Public Const INI_INSERTION_LOSS As String = "InsertionLoss"
    Public Const INI_DTF_WG_CUTOFF_FREQ As String = "DtfWgCutoffFreq"
    ' For section Starting with "[SITE Operator Name Strings]" & ending with
    ' "OperatorNameX", where X = number from 0 - 9.  (each string cannot be
    ' longer than 20 characters) - used in OperatorName menu form & code.
    Public Const INI_DTF_WG_INSERT_LOSS As String = "dtfWgInsertionLoss"

    ' REGISTRY Info:

    '-- used in dtfmenu.frm:
    Public Const REG_DB_LAST_OPEN_DIR As String = "Last_open-DB_Dir$"
    ''' <summary>
    ''' The trailing $, ! and % are part of each stored value name. Renaming a key, or dropping its
    ''' suffix, leaves settings saved under the old name unread.
    ''' </summary>
    Public Const REG_FILE_LAST_OPEN_DIR As String = "Last_Open_File_Dir$"
    Public Const REG_DTF_DISTANCE_UNIT As String = "DTF_Distance_Unit$"
    Public Const REG_DTF_MEDIA_TYPE As String = "Media_Type$"
    Public Const REG_DTF_MEDIA_LIST As String = "Media_Option"
    Public Const REG_DTF_MEDIA_LIST2 As String = "Media_Option2"
    Public Const REG_DTF_MEDIA_LIST25 As String = "Media_Option25"
    Public Const REG_DTF_MEDIA_LIST60 As String = "Media_Option60"
    Public Const REG_DTF_START_DISTANCE As String = "Start_Distance!"
    Public Const REG_DTF_STOP_DISTANCE As String = "Stop_Distance!"
    Public Const REG_DTF_DATA_TYPE As String = "DTF_Data_Type%"
    Public Const REG_DTF_WIN_METHOD As String = "DTF_Win_Method%"

    Public Const REG_DTF_CABLE As String = "DTF_Cable$"
    Public Const REG_DTF_WAVEGUIDE As String = "DTF_Waveguide$"

    '-- used in parameterDlg.frm:
    Public Const REG_DTF_INSERTION_LOSS As String = "InsertionLoss!"
    Public Const REG_DTF_PROPAGATION_VELOCITY As String = "PropagationVelocity!"
    Public Const REG_DTF_WG_CUTOFF_FREQ As String = "DtfWgCutoffFreq!"
    Public Const REG_DTF_WG_INSERT_LOSS As String = "DtfWgInsertionLoss!"

    '-- used in OperatorName menu/form & code.
    Public Const REG_NAME0 As String = "OperatorName0"
    ''' <summary>
    ''' Ten names, 0 to 9, one for each gblOperatorName0 to gblOperatorName9.
    ''' </summary>
    Public Const REG_NAME1 As String = "OperatorName1"
    Public Const REG_NAME2 As String = "OperatorName2"
    Public Const REG_NAME3 As String = "OperatorName3"
    Public Const REG_NAME4 As String = "OperatorName4"
    Public Const REG_NAME5 As String = "OperatorName5"
    Public Const REG_NAME6 As String = "OperatorName6"
    Public Const REG_NAME7 As String = "OperatorName7"
    Public Const REG_NAME8 As String = "OperatorName8"
    Public Const REG_NAME9 As String = "OperatorName9"

    '-- used in system.frm:
    Public Const REG_COMM_PORT As String = "CommPort%"
    Public Const REG_COMM_BUAD_TRANSFER As String = "Comm_transfer_baud%"
    Public Const REG_SPLASH_SCREEN As String = "SplashScreen%"
    Public Const REG_LINE_WIDTH As String = "LineWidth%"
    Public Const REG_DEFAULT_SCALE As String = "DefaultScaling"
    Public Const REG_CLIPBOARD_FORMAT As String = "ClipboardFormat%"
    Public Const REG_UNSAVED_PROMPT As String = "UnsavedPrompt"
    Public Const REG_RIGHT_MOUSE_BUTTON_FUNC As String = "RightMouseFunc%"
    Public Const REG_DATE As String = "Dateformat%"

    'print orientation  reader
    Public Const REG_PRINT_ORIENTATION As String = "PrintOrientation%"
    Public Const REG_PRINT_STYLE As String = "PrintStyle%"
    Public Const REG_PRINT_CUSTOM_X_SCALE As String = "Print_custom_x_scale%"
    Public Const REG_PRINT_CUSTOM_Y_SCALE As String = "Print_custom_y_scale%"
    Public Const REG_PRINT_MULTI_PER_PAGE As String = "PrintMultiPerPage%"
    Public Const REG_PRINT_ALL_PLOTS As String = "PrintAllPlots%"

    '-- used in ExportTextFmt.frm, ExptCapt.frm, CaptProgress.frm, site II Menu
    ' footer display config box (ConfigScreen.frm).
    Public Const REG_FOOTER_CAL_STATUS As String = "Footer_CalStatus%"
    Public Const REG_FOOTER_BIASTEE_STATUS As String = "Footer_BiasTeeStatus%"
    Public Const REG_FOOTER_MODEL_STATUS As String = "Footer_ModelStatus%"
    Public Const REG_FOOTER_TIMEDATE_STATUS As String = "Footer_TimeDateStatus%"
    Public Const Reg_FOOTER_PROPVEL_STATUS As String = "Footer_PropVelStatus%"
    Public Const REG_FOOTER_ACPRCP_STATUS As String = "Footer_ACPRStatus"
    Public Const REG_FOOTER_OVERLAYINDICATOR_STATUS As String = "Footer_OverlayIndicatorStatus"
    Public Const REG_FOOTER_IMPEDANCE_STATUS As String = "Footer_ImpedanceStatus"

    'Node type control must equal graph type control (ie GRAPH_CONTROL_PEGRAPH or
    'PEGRAPH_CONTROL_PESMITH.

    Public Const POINTS_PER_GRAPH As Short = 500                          'number used in Pe Graph
    Public Const MAX_TITLE_LENGTH As Short = 80

    ''' <summary>
    ''' NODE, PARENT_EXPAND and PARENT_COLLAPSE together run from 1 to 10 without gaps, so a new
    ''' state would start at 11.
    ''' </summary>
    Public Const NODE_NORM As Short = 1
    Public Const NODE_SEL As Short = 2
    Public Const NODE_PARTLY_SEL As Short = 3
    Public Const NODE_DRAG As Short = 4                             'Not Used
    '-- Expand - include parent.
    Public Const PARENT_EXPAND_NORM As Short = 5
    Public Const PARENT_EXPAND_SEL As Short = 6
    Public Const PARENT_EXPAND_PARTLY_SEL As Short = 7              'Not Used
    '-- Collapse - include parent and exclude parent.
    Public Const PARENT_COLLAPSE_NORM As Short = 8
    Public Const PARENT_COLLAPSE_SEL As Short = 9
    Public Const PARENT_COLLAPSE_PARTLY_SEL As Short = 10
    '-- special return marker limit constats to pass to sitemstr.getmarker_x_x()
    '-- routines.
    Public Const SM6_FREQ_RL As Short = 0                           'Return Loss
    Public Const SM6_FREQ_SWR As Short = 1
    Public Const SM6_FREQ_CL As Short = 2
    Public Const SM6_FREQ_RHO As Short = 15
    ''' <summary>
    ''' The SM6 codes are grouped by multiples of 16: 0-15 frequency, 16-31 distance, 32-47
    ''' transmission, then 48, 64, 80 and 96 for the other modes.
    ''' </summary>
    Public Const SM6_DIST_RL As Short = 16                          'DTF Return Loss
    Public Const SM6_DIST_SWR As Short = 17
    Public Const SM6_FREQ_TRANS As Short = 32                       'Transmission Magnitude LogMag
    Public Const SM6_FREQ_INSERT_LOSS As Short = 33
    Public Const SM6_FREQ_INSERT_GAIN As Short = 34
    Public Const SM6_SPEC_ANALYZER As Short = 48
    Public Const SM6_TRACKING_GEN As Short = 96
    Public Const SM6_TG_FAST_TUNE As Short = 97                     'used to set sm6.fast_tune_mode property
    ''' <summary>
    ''' This is the same 80 as SM6_RF_SOURCE, so both names select one code.
    ''' </summary>
    Public Const SM6_RF_SOURCE_MODE As Short = 80                   'not to throw DLLs into some unknown state.
    Public Const SM6_POWER_MONITOR As Short = 64                    'Network Analyzer

    '-- DTF Test Port Input
    Public Const SM6_RF_SOURCE As Short = 80                        'RF Source Module

    '-- DTF Open/Short Input
    Public Const Q_T1 As Short = 113
    Public Const Q_E1 As Short = 112
    Public Const Q_S21 As Short = 49

    ' initialized only once in the life of the application.
    ' These constants correspond to the ID property of the icons in the CursorList
    ' property of each graphing control (ie. CrossHair & C_DragType).
    ' (in plain english order opposite of what you'd think.)
	Public Const PEGRAPH_DRAG_ICON As Short = 1
	Public Const PEGRAPH_NO_DROP_ICON As Short = 2
	''' <summary>
	''' Icon IDs belong to each control, which is why PEGRAPH and PESMITH both use 1 and 2.
	''' </summary>
	Public Const PESMITH_DRAG_ICON As Short = 1
	Public Const PESMITH_NO_DROP_ICON As Short = 2
	Public Const AW_DLL_SUCCESS As Short = 1
	''' <summary>
	''' Success is the positive 1 and every failure is negative from -400 down, so a result below
	''' zero always means failure.
	''' </summary>
	Public Const AW_DTF_NOMEMORY As Short = (-400)
	Public Const AW_DLL_INVALIDINPUTPOINTS As Short = (-401)
	Public Const AW_DLL_INVALIDDIELECTRIC As Short = (-402)
	Public Const AW_DLL_INVALIDCODE As Short = (-403)
	Public Const AW_DLL_INVALIDPOINTS As Short = (-404)
	' constants used with GraphRedraw routine:
	Public Const DISP_REDRAW_ALL As Short = 0
	Public Const DISP_KEEP_ZOOM_RATIO As Short = 1
	'  custom mouse (right-click) constants.
	Public Const RIGHT_MOUSE_FOR_MARKER_LIMIT As Short = 1
	Public Const RIGHT_MOUSE_FOR_OVERLAY As Short = 2
	'  RecallFile enumerated constant.
	' 2 data for millirho, rho, smith or transGain traces exist.  No way to figure
	' out which mode it came from unless user checks db; therefore, it could not
	' be filtered out during file selection in the Open dialog box.
	' in case .dat file doesn't exist in current directory
	Public Const SITEMSTR_READFILE_SUCCESS As Short = 1
	'#! Make sure to enlarge element of receiving variable ("status") in
	'   sitedisplay's recall() event when adding constant if > 2.
	Public Const SITEMSTR_READFILE_OLD_DAT As Short = 2
	Public Const SITEMSTR_READFILE_NON_DAT As Short = 4
	''' <summary>
	''' NON_DAT and UNDETERMINED share 4, so a returned 4 does not say which case occurred.
	''' </summary>
	Public Const SITEMSTR_READFILE_UNDETERMINED As Short = 4
	'  SaveFile or savedb enumerated constant.
	Public Const SITEMSTR_SAVEFILE_SUCCESS As Short = 1
	Public Const SITEMSTR_SAVEFILE_CANCELLED As Short = 2
	Public Const SITEMSTR_SAVEFILE_UNDETERMINED As Short = 4
	'  ExportFile enumerated constants.
	Public Const EXPORT_FILE_AS_METAFILE As Short = 1
	Public Const EXPORT_FILE_AS_TEXTFILE As Short = 2
	' transfer type flag 1 = capture; 2 = upload.
	Public Const TRANSFER_CAPTURE As Short = 1
	Public Const TRANSFER_UPLOAD As Short = 2
	' Constants for amplitude units, detector type and attenuation for SITE's
	' spectrum analyzer.
	Public Const SPA_AMPLITUDE_DBM As String = "dBm"
	''' <summary>
	''' These strings match STANDARD_SPEC_AN_LABEL_dBM through _W. Keep both sets in step when
	''' changing one.
	''' </summary>
	Public Const SPA_AMPLITUDE_DBV As String = "dBV"
	Public Const SPA_AMPLITUDE_DBMV As String = "dBmV"
	Public Const SPA_AMPLITUDE_DBUV As String = "dBuV"
  Public Const SPA_AMPLITUDE_V As String = "V"
  Public Const SPA_AMPLITUDE_W As String = "W"

    ' File Type Constants.  - do NOT change order.
  Public Const TYPE_DAT As Short = 0
  Public Const TYPE_OPEN_MDB As Short = 1
  Public Const TYPE_CREATE_MDB As Short = 2

  Public Const CAPTURE_TO_SCREEN As Short = 0
  Public Const CAPTURE_TO_DB As Short = 1
  Public Const PLOT_DISPLAY As Boolean = True
  Public Const NO_PLOT_DISPLAY As Boolean = False

  ' Number of SITE Setup info (and now plot parameter info) elements.
	Public Const HEADER_ELEMENTS As Short = 73
	' constants used for passing control values to CheckPlotNode so that it
	' knows which control being used as original argument ading more constans
	' when adding more tree views.
	Public Const MODE_STATIC As Short = 0
	Public Const MODE_EDIT As Short = 1
	Public Const MODE_QUERY As Short = 2

	Public Const OPEN_OR_CREATE_DB_ERROR As Short = 32755
	'-- constants for graphs' annotation label styles
	Public Const ANNOT_SANS_LINE As Short = (-1)
	'  Errors constants - possibly add more as code is written.
	Public Const ERROR_00000 As String = "Scale Error!  Top value <= Bottom value.  Please input new values."
	'  File filters for CMDialog:
	Public Const ALL_FILES_PLOT As String = "All Files (*.*)|*.*|Plot Files(*.dat)|*.dat"

End Module
