''' <summary>
''' Supports the conversion of saved instrument data files. ConvertFile sets shared flags and hands
''' the file named in FilenameVar to File_IO.FileOpenProc. SaveLogfile appends a record of the
''' converted files to a log under PathVar, and DecodeModelNumber turns a two-byte model code into
''' text. The two Set_* functions fill their ByRef structure argument with the byte offsets, bit
''' masks and unit scales that locate each field of a trace record for a given model, and for SM
''' records also a given measurement mode. Both read the shared VerNumVar to split model 19, so the
''' firmware version must be stored before either is called. Neither clears the structure first, so
''' any field a branch leaves out keeps whatever the caller last stored there.
''' </summary>
Module SiteCapture
    ''' <summary>
    ''' Holds a layout of the type Set_SM6_SM_Trace_Data_loc fills. That function writes only
    ''' through its ByRef argument, so this field changes only when it is the argument passed in.
    ''' </summary>
    Private smLoc As SiteTypes.SM6_SM_TraceDataLoc
    ''' <summary>
    ''' Same type as smLoc but a separate field, so filling one of them by passing it to
    ''' Set_SM6_SM_Trace_Data_loc leaves the other as it was.
    ''' </summary>
    Private stLoc As SiteTypes.SM6_SM_TraceDataLoc
    ''' <summary>
    ''' Of the type Set_SM6_SA_Trace_Data_loc fills. Like the SM tables, it changes only when it is
    ''' passed to that function.
    ''' </summary>
    Private saLoc As SiteTypes.SM6_SA_TraceDataLoc
    ''' <summary>
    ''' Declared as SiteTypes.SMTraceDataLoc, a different structure type from the SM6 tables above,
    ''' so neither Set_* function in this module accepts it as its ByRef argument.
    ''' </summary>
    Private oldsm_loc As SiteTypes.SMTraceDataLoc
    'Browse for Folder Stuff
    Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal HWND As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    ''' <summary>
    ''' Flags for BROWSEINFO.ulFlags. Each is a distinct bit (1, 2, 4, 8, &amp;H1000, &amp;H2000),
    ''' so they combine with Or. For example, BIF_RETURNONLYFSDIRS Or BIF_STATUSTEXT gives 5, and
    ''' testing that value with And 4 still finds the status text flag.
    ''' </summary>
    Private Const BIF_RETURNONLYFSDIRS As Short = 1
    Private Const BIF_DONTGOBELOWDOMAIN As Short = 2
    Private Const BIF_STATUSTEXT As Short = 4
    Private Const BIF_RETURNFSANCESTORS As Short = 8
    ''' <summary>
    ''' The S suffix makes the hex literal a Short to match the declared type. &amp;H1000 is 4096
    ''' and &amp;H2000 is 8192, both inside the Short range of -32768 to 32767.
    ''' </summary>
    Private Const BIF_BROWSEFORCOMPUTER As Short = &H1000S
    Private Const BIF_BROWSEFORPRINTER As Short = &H2000S
    ''' <summary>
    ''' Mirrors the Win32 BROWSEINFO structure read by the shell folder dialog. The native side
    ''' reads the members by position, so their order must not change.
    ''' </summary>
    Private Structure BROWSEINFO
        Dim hOwner As Integer
        Dim pidlRoot As Integer
        Dim pszDisplayName As String
        Dim lpszTitle As String
        Dim ulFlags As Integer
        ''' <summary>
        ''' lpfn carries the address of an optional dialog callback; a value of 0 means no callback
        ''' is called.
        ''' </summary>
        Dim lpfn As Integer
        Dim lParam As Integer
        Dim iImage As Integer
    End Structure
    ''' <summary>
    ''' One element of a shell item ID list. cb is the element's size in bytes, counting cb itself,
    ''' and abID is the first byte of its variable-length identifier data.
    ''' </summary>
    Private Structure SHITEMID
        Dim cb As Integer
        Dim abID As Byte
    End Structure
    ''' <summary>
    ''' A shell ID list is a run of SHITEMID elements closed by one whose cb is 0. This declaration
    ''' names only the first element.
    ''' </summary>
    Private Structure ITEMIDLIST
        Dim mkid As SHITEMID
    End Structure
    'End of Browse for Folder stuff
    Public Function SaveLogfile()
        ' Typed Object, but only ever given the file name string below. The & with PathVar turns
        ' it back into text when the full path is built.
        Dim MyPath As Object
        Dim OutFileNum As Short
        Dim OutString As String
        OutString = ""
        ' The blank lines come from paired vbCrLf values. The run of four after the time line sets
        ' the header apart from the list of converted files.
        OutString = OutString & "Software Tools (.dat file) to Master Tools (.spa file) Upgrade file LOG" & vbCrLf & vbCrLf
        ' The date and time are written in the machine's short date and long time formats.
        OutString = OutString & "Created Date:" & FormatDateTime(Today, DateFormat.ShortDate) & vbCrLf & vbCrLf
        OutString = OutString & "Created Time:" & FormatDateTime(TimeOfDay, DateFormat.LongTime) & vbCrLf & vbCrLf & vbCrLf & vbCrLf
        OutString = OutString & "Files Upgraded to .spa format" & vbCrLf & vbCrLf
        ' Whatever ConvertedList holds on the form's default instance when this runs is what gets
        ' logged.
        OutString = OutString & frmConversion.DefInstance.ConvertedList & vbCrLf
        ' These three extra line breaks, plus the one PrintLine adds, separate this entry from the
        ' next one appended on a later run.
        OutString = OutString & vbCrLf & vbCrLf & vbCrLf

        ' The doubled parentheses pass a temporary copy of PathVar. Neither FolderExists nor MkDir
        ' can then change the shared variable, even if it is declared ByRef.
        If Not FolderExists((PathVar)) Then
            ' PathVar is joined to the file name below with no separator in between. It must end
            ' in a path separator for the log to land inside this folder.
            MkDir((PathVar))
        End If
        ' A fixed name, so every run that uses the same PathVar writes into one shared log file.
        MyPath = "RendalorLogfile.Log"

        ' FreeFile returns a file number not currently in use. Taking it right before FileOpen
        ' keeps any other open from claiming the same number in between.
        OutFileNum = FreeFile()
        ' OpenMode.Append creates the file if it is absent and writes after any existing content,
        ' so each run adds an entry rather than replacing the log.
        FileOpen(OutFileNum, (PathVar & MyPath), OpenMode.Append)

        ' Set only after FileOpen has returned, so if opening raises an error, strVarpath keeps
        ' the path it held before.
        strVarpath = PathVar & MyPath

        ' PrintLine adds one more line break after the blank lines already at the end of
        ' OutString.
        PrintLine(OutFileNum, OutString)
        ' Flushes the text to disk and frees the number, so a later FreeFile can hand it out
        ' again.
        FileClose(OutFileNum)
    End Function
    ''' <summary>
    ''' Starts conversion of FilenameVar. With an empty name, only the wait cursor and the
    ''' SerialComm.Delay(100) call take effect.
    ''' </summary>
    Public Function ConvertFile()
        ' Set first so that the wait cursor shows during the delay and for the whole of
        ' FileOpenProc.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        SerialComm.Delay(100)
        ' Len returns 0 for an empty or Nothing string, which the condition treats as False. Any
        ' other length counts as True.
        If Len((FilenameVar)) Then
            ' checkistrue and datormdb are set before File_IO.FileOpenProc runs, and limitvar and
            ' dbVAR only after it returns. Keep that order when moving these lines.
            checkistrue = False
            datormdb = 1
            File_IO.FileOpenProc()
            limitvar = 1
            dbVAR = 1
        End If

    End Function
    ''' <summary>
    ''' Fills sa_loc with byte offsets and bit masks for the analyzer trace record of sm_model.
    ''' VerNumVar must already hold the firmware version, because model 19 is split on it. Each
    ''' branch assigns only the fields its layout has, and every other field keeps what sa_loc held
    ''' before. For example, the final Else never sets Freq_Marker_5_Loc or the Multi_Upper_Limit
    ''' offsets. The gap between consecutive offsets gives a field's width: Start_Freq_Loc 57 and
    ''' Stop_Freq_Loc 61 give a 4-byte field, and markers 2 apart are 2 bytes each. The header up to
    ''' Freq_Marker_4_Loc (91) is the same in every branch.
    ''' </summary>
    Public Function Set_SM6_SA_Trace_Data_loc(ByRef sm_model As Short, ByRef sa_loc As SiteTypes.SM6_SA_TraceDataLoc)
        ' Model 10 has only four frequency markers and no multi-limit offsets. Its limit value
        ' therefore sits at 93, straight after marker 4 at 91.
        If (sm_model = 10) Then
            sa_loc.Bytes_Following_Loc = 1
            sa_loc.Model_Loc = 3
            sa_loc.Ext_Model_Loc = 5
            sa_loc.Firmware_Ver_Loc = 12
            sa_loc.Measurement_Mode_Loc = 16
            sa_loc.Date_Stamp_Loc = 21
            sa_loc.Time_Stamp_Loc = 31
            sa_loc.Trace_name_Loc = 39
            sa_loc.Num_Data_Pt_Loc = 55
            sa_loc.Start_Freq_Loc = 57
            sa_loc.Stop_Freq_Loc = 61
            sa_loc.Center_Freq_Loc = 65
            sa_loc.Freq_Span_Loc = 69
            sa_loc.Min_Freq_Step_Size_Loc = 73
            sa_loc.Ref_Level_Loc = 77
            sa_loc.Scale_Per_Div_Loc = 81
            sa_loc.Freq_Marker_1_Loc = 85
            sa_loc.Freq_Marker_2_Loc = 87
            sa_loc.Freq_Marker_3_Loc = 89
            sa_loc.Freq_Marker_4_Loc = 91
            ' The next named offset after Limit_Value_Loc (93) is RBW_Setting_Loc (257), so this
            ' layout maps none of the 164 bytes in between.
            sa_loc.Limit_Value_Loc = 93
            sa_loc.RBW_Setting_Loc = 257
            sa_loc.VBW_Setting_Loc = 261
            sa_loc.OCC_BW_Method_Loc = 265
            sa_loc.OCC_BW_Percent_Loc = 266
            sa_loc.OCC_BW_dBc_Loc = 270
            sa_loc.Attenuation = 274
            ' The antenna name runs 16 bytes, from 278 up to Status_Byte_1_Loc at 294. Model 11
            ' keeps the same 16-byte gap (282 to its ReferenceLevelOffset at 298).
            sa_loc.AntennaNameLoc = 278
            sa_loc.Status_Byte_1_Loc = 294
            sa_loc.Status_Byte_2_Loc = 295
            sa_loc.Status_Byte_3_Loc = 296
            sa_loc.Status_Byte_4_Loc = 297
            sa_loc.Status_Byte_5_Loc = 298
            sa_loc.Status_Byte_6_Loc = 299
            ' Model 10 has six status bytes, 294 to 299, and AVE_Status_byte follows them directly
            ' at 300.
            sa_loc.AVE_Status_byte = 300
            ' The values from here to UpperChannelPWR (1 to 26) overlap the header offsets set
            ' above. They are not positions in the same record as Model_Loc or Start_Freq_Loc. The
            ' trailing comments give each field's width. ChannelPowerStatus and acprstatus are bit
            ' masks, not positions.
            sa_loc.ChannelPowervalue = 1
            sa_loc.Mainchcenterfreqvalue = 2
            sa_loc.MainchBWvalue = 6
            sa_loc.AdjchBWvalue = 10
            sa_loc.ChannelSpacingvalue = 14
            sa_loc.IntegBW = 6 '(2 bytes)
            sa_loc.ChannelPower = 14 '(4 bytes)
            sa_loc.ChannelPowerDensity = 18 '(4 bytes)
            sa_loc.ChannelPowerStatus = &H20
            sa_loc.acprstatus = &H40
            sa_loc.MainChannelBW = 6 '(2 bytes)
            sa_loc.AdjacentChannelBW = 10 '(2 bytes)
            sa_loc.ChannelSpacing = 14 '(2 bytes)
            sa_loc.MainChannelPWR = 18 '(4 bytes)
            sa_loc.LowerChannelPWR = 22 '(4 bytes)
            sa_loc.UpperChannelPWR = 26 '(4 bytes)
            ' Only AVE_Status_Byte_1_Loc has a large value (127); bytes 2 to 8 run from 1 to 7.
            ' The same eight values are set in every newer SA branch.
            sa_loc.AVE_Status_Byte_1_Loc = 127
            sa_loc.AVE_Status_Byte_2_Loc = 1
            sa_loc.AVE_Status_Byte_3_Loc = 2
            sa_loc.AVE_Status_Byte_4_loc = 3
            sa_loc.AVE_Status_Byte_5_loc = 4
            sa_loc.AVE_Status_Byte_6_loc = 5
            sa_loc.AVE_Status_Byte_7_loc = 6
            sa_loc.AVE_Status_Byte_8_loc = 7
            ' Trace points start 11 bytes after AVE_Status_byte (300 + 11 = 311). Anything that
            ' reads points must begin here and not right after the last named field.
            sa_loc.First_Data_Loc = 311
            ' One bit per marker: marker n uses bit n-1, so marker 4 is &H8 (bit 3). A status
            ' value of &H5 has markers 1 and 3 on.
            sa_loc.Marker_1_Status_Mask = &H1
            sa_loc.Marker_2_Status_Mask = &H2
            sa_loc.Marker_3_Status_Mask = &H4
            sa_loc.Marker_4_Status_Mask = &H8
            ' Delta masks start at marker 2, because marker 1 has none, so marker n uses bit n-2.
            ' A value of &H6 has the marker 3 and marker 4 delta bits set and marker 2 clear.
            sa_loc.Marker_2_Delta_Mask = &H1
            sa_loc.Marker_3_Delta_Mask = &H2
            sa_loc.Marker_4_Delta_Mask = &H4
            ' Limit_Status_Mask has the same value (&H4) as Marker_3_Delta_Mask, and
            ' Limit_Type_Mask the same (&H1) as Marker_2_Delta_Mask. The code does not say which
            ' status byte each is tested against, so the mask value alone does not identify the
            ' flag.
            sa_loc.Limit_Status_Mask = &H4
            sa_loc.Limit_Type_Mask = &H1
            ' Freq_Divisor and Freq_Multiplier_To_Hz are both 1,000,000 in every SA branch.
            ' Dividing a stored -25000 by Scale_dBm_Divisor gives -25.
            sa_loc.Freq_Unit = "MHz"
            sa_loc.Freq_Divisor = 1000000
            sa_loc.Freq_Multiplier_To_Hz = 1000000
            sa_loc.Scale_dBm_Divisor = 1000
            ' These three masks do not overlap: bit 0, bits 1 and 2, and bits 3 and 4. A two-bit
            ' field needs a shift after masking. For example, &H0D And &H6 gives &H4, which is 2
            ' once shifted right by one. &H0D And &H18 gives &H8, which is 1 once shifted right by
            ' three.
            sa_loc.Antenna_factor_mask = &H1
            sa_loc.Detection_alg_mask = &H6
            sa_loc.Amplitude_units_mask = &H18
        ElseIf (sm_model = 11) Then
            sa_loc.Bytes_Following_Loc = 1
            sa_loc.Model_Loc = 3
            sa_loc.Ext_Model_Loc = 5
            sa_loc.Firmware_Ver_Loc = 12
            sa_loc.Measurement_Mode_Loc = 16
            sa_loc.Date_Stamp_Loc = 21
            sa_loc.Time_Stamp_Loc = 31
            sa_loc.Trace_name_Loc = 39
            sa_loc.Num_Data_Pt_Loc = 55
            sa_loc.Start_Freq_Loc = 57
            sa_loc.Stop_Freq_Loc = 61
            sa_loc.Center_Freq_Loc = 65
            sa_loc.Freq_Span_Loc = 69
            sa_loc.Min_Freq_Step_Size_Loc = 73
            sa_loc.Ref_Level_Loc = 77
            sa_loc.Scale_Per_Div_Loc = 81
            sa_loc.Freq_Marker_1_Loc = 85
            sa_loc.Freq_Marker_2_Loc = 87
            sa_loc.Freq_Marker_3_Loc = 89
            sa_loc.Freq_Marker_4_Loc = 91
            ' Markers 5 and 6 take 93 and 95, 2 bytes each, which pushes the limit value from 93
            ' in model 10 to 97.
            sa_loc.Freq_Marker_5_Loc = 93
            sa_loc.Freq_Marker_6_Loc = 95
            sa_loc.Limit_Value_Loc = 97
            ' The single upper-limit segment stores its start and end points as X/Y pairs in
            ' 4-byte steps (101, 105, 109, 113).
            sa_loc.Multi_Upper_Limit_1_Start_X = 101
            sa_loc.Multi_Upper_Limit_1_Start_Y = 105
            sa_loc.Multi_Upper_Limit_1_End_X = 109
            sa_loc.Multi_Upper_Limit_1_End_Y = 113

            ' Everything from here through AntennaNameLoc sits exactly 4 bytes later than in model
            ' 10: 257 becomes 261 and 278 becomes 282. That is the room taken by the two added
            ' 2-byte markers.
            sa_loc.RBW_Setting_Loc = 261
            sa_loc.VBW_Setting_Loc = 265
            sa_loc.OCC_BW_Method_Loc = 269
            sa_loc.OCC_BW_Percent_Loc = 270
            sa_loc.OCC_BW_dBc_Loc = 274
            sa_loc.Attenuation = 278
            sa_loc.AntennaNameLoc = 282
            ' Gaps give the widths: ReferenceLevelOffset 4 bytes, Impedance 1, ImpedanceLoss 4,
            ' TGfrequencyOffset 4 and TGOutputpowerlevel 4. The status bytes begin at 315.
            sa_loc.ReferenceLevelOffset = 298
            sa_loc.Impedance = 302
            sa_loc.ImpedanceLoss = 303
            sa_loc.TGfrequencyOffset = 307
            sa_loc.TGOutputpowerlevel = 311
            sa_loc.Status_Byte_1_Loc = 315
            sa_loc.Status_Byte_2_Loc = 316
            sa_loc.Status_Byte_3_Loc = 317
            sa_loc.Status_Byte_4_Loc = 318
            sa_loc.Status_Byte_5_Loc = 319
            sa_loc.Status_Byte_6_Loc = 320
            ' Status bytes 1 to 8 are contiguous, 315 to 322. The final Else layout uses these
            ' same five setting offsets minus 4.
            sa_loc.Status_Byte_7_Loc = 321
            sa_loc.Status_Byte_8_Loc = 322
            sa_loc.Status_Byte_9_Loc = 326
            ' LinktraceID_Loc (325) falls between Status_Byte_8_Loc (322) and Status_Byte_9_Loc
            ' (326), so the status bytes are not one contiguous run past 322.
            sa_loc.LinktraceID_Loc = 325
            ' These two values (1 and 14) overlap the header offsets. The CtoI offsets after them
            ' start at 327.
            sa_loc.CtoIMeasStatusID_Loc = 1
            sa_loc.CtoICarTraceSignalType_Loc = 14
            ' The three C/I offsets are 4 bytes apart (327, 331, 335).
            sa_loc.CtoINBFHSS_Loc = 327
            sa_loc.CtoIWBFHSS_Loc = 331
            sa_loc.CtoIBroadband_Loc = 335
            sa_loc.AVE_Status_Byte_1_Loc = 127
            sa_loc.AVE_Status_Byte_2_Loc = 1
            sa_loc.AVE_Status_Byte_3_Loc = 2
            sa_loc.AVE_Status_Byte_4_loc = 3
            sa_loc.AVE_Status_Byte_5_loc = 4
            sa_loc.AVE_Status_Byte_6_loc = 5
            sa_loc.AVE_Status_Byte_7_loc = 6
            sa_loc.AVE_Status_Byte_8_loc = 7
            ' In this branch PreAmpStatus through LinearUnits are the single bits 1, 2, 4, 8 and
            ' 16 (bits 0 to 4). The model 16 group gives the same names other bits, for example
            ' PreAmpStatus &H20 and NormalizationStatus &H80.
            sa_loc.PreAmpStatus = 1
            sa_loc.NormalizationStatus = 2
            sa_loc.mWReadOut = 4
            sa_loc.ScaleType = 8
            sa_loc.LinearUnits = 16
            ' Trace points begin 16 bytes after CtoIBroadband_Loc (335 + 16 = 351).
            sa_loc.First_Data_Loc = 351
            sa_loc.Marker_1_Status_Mask = &H1
            sa_loc.Marker_2_Status_Mask = &H2
            sa_loc.Marker_3_Status_Mask = &H4
            sa_loc.Marker_4_Status_Mask = &H8
            ' Markers 5 and 6 continue the bit n-1 rule with &H10 and &H20. Delta masks still stop
            ' at marker 4 in this layout.
            sa_loc.Marker_5_Status_Mask = &H10
            sa_loc.Marker_6_Status_Mask = &H20
            sa_loc.ChannelPowervalue = 1
            sa_loc.Mainchcenterfreqvalue = 2
            sa_loc.MainchBWvalue = 6
            sa_loc.AdjchBWvalue = 10
            sa_loc.ChannelSpacingvalue = 14
            sa_loc.IntegBW = 6 '(2 bytes)
            sa_loc.ChannelPower = 14 '(4 bytes)
            sa_loc.ChannelPowerDensity = 18 '(4 bytes)
            sa_loc.ChannelPowerStatus = &H20
            sa_loc.acprstatus = &H40
            sa_loc.MainChannelBW = 6 '(2 bytes)
            sa_loc.AdjacentChannelBW = 10 '(2 bytes)
            sa_loc.ChannelSpacing = 14 '(2 bytes)
            sa_loc.MainChannelPWR = 18 '(4 bytes)
            sa_loc.LowerChannelPWR = 22 '(4 bytes)
            sa_loc.UpperChannelPWR = 26 '(4 bytes)
            sa_loc.Antenna_factor_mask = &H1
            sa_loc.Detection_alg_mask = &H6
            sa_loc.Amplitude_units_mask = &H18
            sa_loc.ChannelPowerStatus = &H20
            sa_loc.acprstatus = &H40
            sa_loc.Marker_2_Delta_Mask = &H1
            sa_loc.Marker_3_Delta_Mask = &H2
            sa_loc.Marker_4_Delta_Mask = &H4
            sa_loc.Limit_Status_Mask = &H4
            sa_loc.Limit_Type_Mask = &H1
            sa_loc.Freq_Unit = "MHz"
            sa_loc.Freq_Divisor = 1000000
            sa_loc.Freq_Multiplier_To_Hz = 1000000
            sa_loc.Scale_dBm_Divisor = 1000
        ElseIf (sm_model = 16) Or (sm_model = 17) Or (sm_model = 22) Or (sm_model = 19 And Val(VerNumVar) > 1.58) Then
            sa_loc.Bytes_Following_Loc = 1
            sa_loc.Model_Loc = 3
            sa_loc.Ext_Model_Loc = 5
            sa_loc.Firmware_Ver_Loc = 12
            sa_loc.Measurement_Mode_Loc = 16
            sa_loc.Date_Stamp_Loc = 21
            sa_loc.Time_Stamp_Loc = 31
            sa_loc.Trace_name_Loc = 39
            sa_loc.Num_Data_Pt_Loc = 55
            sa_loc.Start_Freq_Loc = 57
            sa_loc.Stop_Freq_Loc = 61
            sa_loc.Center_Freq_Loc = 65
            sa_loc.Freq_Span_Loc = 69
            sa_loc.Min_Freq_Step_Size_Loc = 73
            sa_loc.Ref_Level_Loc = 77
            sa_loc.Scale_Per_Div_Loc = 81
            sa_loc.Freq_Marker_1_Loc = 85
            sa_loc.Freq_Marker_2_Loc = 87
            sa_loc.Freq_Marker_3_Loc = 89
            sa_loc.Freq_Marker_4_Loc = 91
            ' Six frequency markers, 2 bytes apart, as in models 11, 12 and the older model 19.
            sa_loc.Freq_Marker_5_Loc = 93
            sa_loc.Freq_Marker_6_Loc = 95
            sa_loc.Limit_Value_Loc = 97
            sa_loc.Multi_Upper_Limit_1_Start_X = 101
            sa_loc.Multi_Upper_Limit_1_Start_Y = 105
            sa_loc.Multi_Upper_Limit_1_End_X = 109
            sa_loc.Multi_Upper_Limit_1_End_Y = 113
            ' From OCC_BW_dBc_Loc on, this layout sits 3 to 6 bytes lower than in models 11, 19
            ' and 12. OCC_BW_dBc_Loc is 271 against 274, Attenuation 272 against 278, and
            ' AntennaNameLoc 276 against 282. The settings after RBW therefore cannot be copied
            ' between these branches.
            sa_loc.RBW_Setting_Loc = 261
            sa_loc.VBW_Setting_Loc = 265
            sa_loc.OCC_BW_Method_Loc = 269
            sa_loc.OCC_BW_Percent_Loc = 270
            sa_loc.OCC_BW_dBc_Loc = 271
            sa_loc.Attenuation = 272
            sa_loc.AntennaNameLoc = 276
            ' Seven contiguous status bytes, 292 to 298. The first comes right after the 16-byte
            ' antenna name (276 + 16 = 292).
            sa_loc.Status_Byte_1_Loc = 292
            sa_loc.Status_Byte_2_Loc = 293
            sa_loc.Status_Byte_3_Loc = 294
            sa_loc.Status_Byte_4_Loc = 295
            sa_loc.Status_Byte_5_Loc = 296
            sa_loc.Status_Byte_6_Loc = 297
            sa_loc.Status_Byte_7_Loc = 298
            sa_loc.Status_Byte_8_Loc = 331 '(Bit0:Marker 7,
            'Bit1:Marker 8,
            'Bit 2: MaxHold
            'Bit 3: MinHold
            sa_loc.Status_Byte_9_Loc = 346 '12/20/04 for MST
            ' AVE_Status_byte is the same byte as Status_Byte_7_Loc (298), so both names read one
            ' byte. Status_Byte_8_Loc and Status_Byte_9_Loc do not follow it; they sit further on,
            ' at 331 and 346.
            sa_loc.AVE_Status_byte = 298
            sa_loc.ChannelPowervalue = 1
            sa_loc.Mainchcenterfreqvalue = 2
            sa_loc.MainchBWvalue = 6
            sa_loc.AdjchBWvalue = 10
            sa_loc.ChannelSpacingvalue = 14
            sa_loc.IntegBW = 6 '(2 bytes)
            ' MaxHold (4) and MinHold (8) are the Bit 2 and Bit 3 masks listed beside
            ' Status_Byte_8_Loc. Testing that byte with And 4 gives the max-hold flag.
            sa_loc.MaxHold = 4    ' added 10/5/01
            sa_loc.MinHold = 8
            sa_loc.OCC_Status_Loc = 64
            ' TraceMath_Mask 3 covers bits 0 and 1, a two-bit field that needs no shift. &H0E And
            ' 3 gives 2.
            sa_loc.TraceMath_Mask = 3
            ' S21Cal_Status (16) and BiasTee_Status (32) are single bits 4 and 5.
            sa_loc.S21Cal_Status = 16
            sa_loc.BiasTee_Status = 32
            sa_loc.ChannelPower = 14 '(4 bytes)
            sa_loc.ChannelPowerDensity = 18 '(4 bytes)
            sa_loc.ChannelPowerStatus = &H20
            sa_loc.acprstatus = &H40
            sa_loc.MainChannelBW = 6 '(2 bytes)
            sa_loc.AdjacentChannelBW = 10 '(2 bytes)
            sa_loc.ChannelSpacing = 14 '(2 bytes)
            sa_loc.MainChannelPWR = 18 '(4 bytes)
            sa_loc.LowerChannelPWR = 22 '(4 bytes)
            sa_loc.UpperChannelPWR = 26 '(4 bytes)
            sa_loc.AVE_Status_Byte_1_Loc = 127
            sa_loc.AVE_Status_Byte_2_Loc = 1
            sa_loc.AVE_Status_Byte_3_Loc = 2
            sa_loc.AVE_Status_Byte_4_loc = 3
            sa_loc.AVE_Status_Byte_5_loc = 4
            sa_loc.AVE_Status_Byte_6_loc = 5
            sa_loc.AVE_Status_Byte_7_loc = 6
            sa_loc.AVE_Status_Byte_8_loc = 7
            ' The gaps give each field's width: ReferenceLevelOffset 4 bytes, ExternalRefFreqLoc
            ' 1, SignalStandardLoc 2, ChannelSelectionLoc 2, InterferenceAnalCellStandLoc 1,
            ' InterferenceEstimatedBWLoc 4 and InterferenceAnalysisFREQ 8. The run ends at
            ' TriggerType (321).
            sa_loc.ReferenceLevelOffset = 299
            sa_loc.ExternalRefFreqLoc = 303
            sa_loc.SignalStandardLoc = 304
            sa_loc.ChannelSelectionLoc = 306
            sa_loc.InterferenceAnalCellStandLoc = 308
            sa_loc.InterferenceEstimatedBWLoc = 309
            sa_loc.InterferenceAnalysisFREQ = 313
            ' TriggerType and TriggerPosition take 1 byte each, and MinSweepTime and
            ' VideoTriggerLevel 4 each. The last of these ends at 331, the byte named
            ' Status_Byte_8_Loc above.
            sa_loc.TriggerType = 321
            sa_loc.TriggerPosition = 322
            sa_loc.MinSweepTime = 323
            sa_loc.VideoTriggerLevel = 327
            ' Impedance takes 1 byte, ImpedanceLoss 2, FreqScalefactor_loc 2, and FreqRangeMin_loc
            ' and FreqRangeMax_loc 4 each. The run ends at LinktraceID_Loc (345), and
            ' Status_Byte_9_Loc comes next at 346.
            sa_loc.Impedance = 332
            sa_loc.ImpedanceLoss = 333
            sa_loc.FreqScalefactor_loc = 335
            sa_loc.FreqRangeMin_loc = 337
            sa_loc.FreqRangeMax_loc = 341
            sa_loc.LinktraceID_Loc = 345
            sa_loc.CtoIMeasStatusID_Loc = 1
            sa_loc.CtoICarTraceSignalType_Loc = 14
            ' The C/I offsets start after LinktraceID_Loc (345) and Status_Byte_9_Loc (346), and
            ' are 4 bytes apart.
            sa_loc.CtoINBFHSS_Loc = 347
            sa_loc.CtoIWBFHSS_Loc = 351
            sa_loc.CtoIBroadband_Loc = 355
            ' 432 is the latest data start of any SA layout in this function, against 311, 351,
            ' 401, 339 and 131 in the others.
            sa_loc.First_Data_Loc = 432
            sa_loc.Marker_1_Status_Mask = &H1
            sa_loc.Marker_2_Status_Mask = &H2
            sa_loc.Marker_3_Status_Mask = &H4
            sa_loc.Marker_4_Status_Mask = &H8
            sa_loc.Marker_5_Status_Mask = &H10
            sa_loc.Marker_6_Status_Mask = &H20
            ' The delta masks here are one bit higher than in models 10, 11, 19 and 12, which use
            ' &H1 for marker 2. A status byte therefore cannot be decoded with another model's
            ' masks.
            sa_loc.Marker_2_Delta_Mask = &H2
            sa_loc.Marker_3_Delta_Mask = &H4
            sa_loc.Marker_4_Delta_Mask = &H8

            ' PreAmpMode, PreAmpStatus, DynamicAtten and NormalizationStatus are bits 4 to 7, one
            ' bit each.
            sa_loc.PreAmpMode = &H10
            sa_loc.PreAmpStatus = &H20
            sa_loc.DynamicAtten = &H40
            sa_loc.NormalizationStatus = &H80

            sa_loc.Antenna_factor_mask = &H1
            sa_loc.Detection_alg_mask = &H6
            sa_loc.Amplitude_units_mask = &H18
            sa_loc.ChannelPowerStatus = &H20
            sa_loc.acprstatus = &H40
            ' ScaleType is &H80 here but 8 in model 11, so a scale-type test written for one model
            ' misreads the other.
            sa_loc.ScaleType = &H80
            ' LinearUnits uses the same two bits as Amplitude_units_mask (&H18).
            sa_loc.LinearUnits = &H18
            sa_loc.Limit_Type_Mask = &H1
            sa_loc.Limit_Status_Mask = &H4
            sa_loc.Freq_Unit = "MHz"
            sa_loc.Freq_Divisor = 1000000
            sa_loc.Freq_Multiplier_To_Hz = 1000000
            sa_loc.Scale_dBm_Divisor = 1000
        ElseIf (sm_model = 19) Then
            sa_loc.Bytes_Following_Loc = 1
            sa_loc.Model_Loc = 3
            sa_loc.Ext_Model_Loc = 5
            sa_loc.Firmware_Ver_Loc = 12
            sa_loc.Measurement_Mode_Loc = 16
            sa_loc.Date_Stamp_Loc = 21
            sa_loc.Time_Stamp_Loc = 31
            sa_loc.Trace_name_Loc = 39
            sa_loc.Num_Data_Pt_Loc = 55
            sa_loc.Start_Freq_Loc = 57
            sa_loc.Stop_Freq_Loc = 61
            sa_loc.Center_Freq_Loc = 65
            sa_loc.Freq_Span_Loc = 69
            sa_loc.Min_Freq_Step_Size_Loc = 73
            sa_loc.Ref_Level_Loc = 77
            sa_loc.Scale_Per_Div_Loc = 81
            sa_loc.Freq_Marker_1_Loc = 85
            sa_loc.Freq_Marker_2_Loc = 87
            sa_loc.Freq_Marker_3_Loc = 89
            sa_loc.Freq_Marker_4_Loc = 91
            sa_loc.Freq_Marker_5_Loc = 93
            sa_loc.Freq_Marker_6_Loc = 95
            sa_loc.Limit_Value_Loc = 97
            sa_loc.Multi_Upper_Limit_1_Start_X = 101
            sa_loc.Multi_Upper_Limit_1_Start_Y = 105
            sa_loc.Multi_Upper_Limit_1_End_X = 109
            sa_loc.Multi_Upper_Limit_1_End_Y = 113

            sa_loc.RBW_Setting_Loc = 261
            sa_loc.VBW_Setting_Loc = 265
            sa_loc.OCC_BW_Method_Loc = 269
            sa_loc.OCC_BW_Percent_Loc = 270
            sa_loc.OCC_BW_dBc_Loc = 274
            sa_loc.Attenuation = 278
            sa_loc.AntennaNameLoc = 282

            ' AVE_Status_byte, set just below, is 304, the same byte as Status_Byte_7_Loc.
            ' Status_Byte_8_Loc is not adjacent; it is at 330.
            sa_loc.Status_Byte_1_Loc = 298
            sa_loc.Status_Byte_2_Loc = 299
            sa_loc.Status_Byte_3_Loc = 300
            sa_loc.Status_Byte_4_Loc = 301
            sa_loc.Status_Byte_5_Loc = 302
            sa_loc.Status_Byte_6_Loc = 303
            sa_loc.Status_Byte_7_Loc = 304


            sa_loc.Status_Byte_8_Loc = 330 '(Bit0:Marker 7,
            'Bit1:Marker 8,
            'Bit 2: MaxHold
            'Bit 3: MinHold
            sa_loc.AVE_Status_byte = 304
            sa_loc.ChannelPowervalue = 1
            sa_loc.Mainchcenterfreqvalue = 2
            sa_loc.MainchBWvalue = 6
            sa_loc.AdjchBWvalue = 10
            sa_loc.ChannelSpacingvalue = 14
            sa_loc.IntegBW = 6 '(2 bytes)
            sa_loc.ChannelPower = 14 '(4 bytes)
            sa_loc.ChannelPowerDensity = 18 '(4 bytes)
            sa_loc.ChannelPowerStatus = &H20
            sa_loc.acprstatus = &H40
            sa_loc.MainChannelBW = 6 '(2 bytes)
            sa_loc.AdjacentChannelBW = 10 '(2 bytes)
            sa_loc.ChannelSpacing = 14 '(2 bytes)
            sa_loc.MainChannelPWR = 18 '(4 bytes)
            sa_loc.LowerChannelPWR = 22 '(4 bytes)
            sa_loc.UpperChannelPWR = 26 '(4 bytes)
            sa_loc.TraceMath_Mask = 3  'for IQW200D
            sa_loc.AVE_Status_Byte_1_Loc = 127
            sa_loc.AVE_Status_Byte_2_Loc = 1
            sa_loc.AVE_Status_Byte_3_Loc = 2
            sa_loc.AVE_Status_Byte_4_loc = 3
            sa_loc.AVE_Status_Byte_5_loc = 4
            sa_loc.AVE_Status_Byte_6_loc = 5
            sa_loc.AVE_Status_Byte_7_loc = 6
            sa_loc.AVE_Status_Byte_8_loc = 7
            ' This block is the newer layout's run shifted up by 6: ReferenceLevelOffset 299
            ' becomes 305, ExternalRefFreqLoc 303 becomes 309, TriggerType 321 becomes 327 and
            ' VideoTriggerLevel 327 becomes 333. Status_Byte_1_Loc moves by the same 6, from 292
            ' to 298.
            sa_loc.ReferenceLevelOffset = 305
            sa_loc.ExternalRefFreqLoc = 309
            sa_loc.SignalStandardLoc = 310
            sa_loc.ChannelSelectionLoc = 312
            sa_loc.InterferenceAnalCellStandLoc = 314
            sa_loc.InterferenceEstimatedBWLoc = 315
            sa_loc.InterferenceAnalysisFREQ = 319
            sa_loc.TriggerType = 327
            sa_loc.TriggerPosition = 328
            sa_loc.MinSweepTime = 329
            sa_loc.VideoTriggerLevel = 333
            ' Named fields end at VideoTriggerLevel (333). Impedance, the frequency-range offsets,
            ' LinktraceID_Loc, Status_Byte_9_Loc and the C/I offsets are not assigned here, so
            ' they keep any earlier values.
            sa_loc.First_Data_Loc = 401
            sa_loc.Marker_1_Status_Mask = &H1
            sa_loc.Marker_2_Status_Mask = &H2
            sa_loc.Marker_3_Status_Mask = &H4
            sa_loc.Marker_4_Status_Mask = &H8
            sa_loc.Marker_5_Status_Mask = &H10
            sa_loc.Marker_6_Status_Mask = &H20
            ' Delta masks start at &H1, as in models 10, 11 and 12.
            sa_loc.Marker_2_Delta_Mask = &H1
            sa_loc.Marker_3_Delta_Mask = &H2
            sa_loc.Marker_4_Delta_Mask = &H4

            ' PreAmpStatus and DynamicAtten have the same bits as in the newer layout, but
            ' PreAmpMode, NormalizationStatus and ScaleType are not assigned in this branch.
            sa_loc.PreAmpStatus = &H20
            sa_loc.DynamicAtten = &H40
            sa_loc.Antenna_factor_mask = &H1
            sa_loc.Detection_alg_mask = &H6
            sa_loc.Amplitude_units_mask = &H18
            sa_loc.Limit_Type_Mask = &H1
            sa_loc.Limit_Status_Mask = &H4
            sa_loc.Freq_Unit = "MHz"
            sa_loc.Freq_Divisor = 1000000
            sa_loc.Freq_Multiplier_To_Hz = 1000000
            sa_loc.Scale_dBm_Divisor = 1000
        ElseIf (sm_model = 12) Then
            sa_loc.Bytes_Following_Loc = 1
            sa_loc.Model_Loc = 3
            sa_loc.Ext_Model_Loc = 5
            sa_loc.Firmware_Ver_Loc = 12
            sa_loc.Measurement_Mode_Loc = 16
            sa_loc.Date_Stamp_Loc = 21
            sa_loc.Time_Stamp_Loc = 31
            sa_loc.Trace_name_Loc = 39
            sa_loc.Num_Data_Pt_Loc = 55
            sa_loc.Start_Freq_Loc = 57
            sa_loc.Stop_Freq_Loc = 61
            sa_loc.Center_Freq_Loc = 65
            sa_loc.Freq_Span_Loc = 69
            sa_loc.Min_Freq_Step_Size_Loc = 73
            sa_loc.Ref_Level_Loc = 77
            sa_loc.Scale_Per_Div_Loc = 81
            sa_loc.Freq_Marker_1_Loc = 85
            sa_loc.Freq_Marker_2_Loc = 87
            sa_loc.Freq_Marker_3_Loc = 89
            sa_loc.Freq_Marker_4_Loc = 91
            sa_loc.Freq_Marker_5_Loc = 93
            sa_loc.Freq_Marker_6_Loc = 95
            sa_loc.Limit_Value_Loc = 97
            sa_loc.Multi_Upper_Limit_1_Start_X = 101
            sa_loc.Multi_Upper_Limit_1_Start_Y = 105
            sa_loc.Multi_Upper_Limit_1_End_X = 109
            sa_loc.Multi_Upper_Limit_1_End_Y = 113

            sa_loc.RBW_Setting_Loc = 261
            sa_loc.VBW_Setting_Loc = 265
            sa_loc.OCC_BW_Method_Loc = 269
            sa_loc.OCC_BW_Percent_Loc = 270
            sa_loc.OCC_BW_dBc_Loc = 274
            sa_loc.Attenuation = 278
            sa_loc.AntennaNameLoc = 282

            sa_loc.Status_Byte_1_Loc = 298
            sa_loc.Status_Byte_2_Loc = 299
            sa_loc.Status_Byte_3_Loc = 300
            sa_loc.Status_Byte_4_Loc = 301
            sa_loc.Status_Byte_5_Loc = 302
            sa_loc.Status_Byte_6_Loc = 303


            sa_loc.AVE_Status_byte = 304
            sa_loc.ChannelPowervalue = 1
            sa_loc.Mainchcenterfreqvalue = 2
            sa_loc.MainchBWvalue = 6
            sa_loc.AdjchBWvalue = 10
            sa_loc.ChannelSpacingvalue = 14
            sa_loc.IntegBW = 6 '(2 bytes)
            sa_loc.ChannelPower = 14 '(4 bytes)
            sa_loc.ChannelPowerDensity = 18 '(4 bytes)
            sa_loc.ChannelPowerStatus = &H20
            sa_loc.acprstatus = &H40
            sa_loc.MainChannelBW = 6 '(2 bytes)
            sa_loc.AdjacentChannelBW = 10 '(2 bytes)
            sa_loc.ChannelSpacing = 14 '(2 bytes)
            sa_loc.MainChannelPWR = 18 '(4 bytes)
            sa_loc.LowerChannelPWR = 22 '(4 bytes)
            sa_loc.UpperChannelPWR = 26 '(4 bytes)

            sa_loc.AVE_Status_Byte_1_Loc = 127
            sa_loc.AVE_Status_Byte_2_Loc = 1
            sa_loc.AVE_Status_Byte_3_Loc = 2
            sa_loc.AVE_Status_Byte_4_loc = 3
            sa_loc.AVE_Status_Byte_5_loc = 4
            sa_loc.AVE_Status_Byte_6_loc = 5
            sa_loc.AVE_Status_Byte_7_loc = 6
            sa_loc.AVE_Status_Byte_8_loc = 7
            sa_loc.ReferenceLevelOffset = 305
            ' Trace points start 34 bytes after ReferenceLevelOffset (305 + 34 = 339). The trigger
            ' and interference offsets are not assigned in this layout.
            sa_loc.First_Data_Loc = 339
            sa_loc.Marker_1_Status_Mask = &H1
            sa_loc.Marker_2_Status_Mask = &H2
            sa_loc.Marker_3_Status_Mask = &H4
            sa_loc.Marker_4_Status_Mask = &H8
            sa_loc.Marker_5_Status_Mask = &H10
            sa_loc.Marker_6_Status_Mask = &H20
            sa_loc.Marker_2_Delta_Mask = &H1
            sa_loc.Marker_3_Delta_Mask = &H2
            sa_loc.Marker_4_Delta_Mask = &H4


            sa_loc.Antenna_factor_mask = &H1
            sa_loc.Detection_alg_mask = &H6
            sa_loc.Amplitude_units_mask = &H18

            sa_loc.Limit_Type_Mask = &H1
            sa_loc.Limit_Status_Mask = &H4
            sa_loc.Freq_Unit = "MHz"
            sa_loc.Freq_Divisor = 1000000
            sa_loc.Freq_Multiplier_To_Hz = 1000000
            sa_loc.Scale_dBm_Divisor = 1000
        Else
            ' This is the shortest layout. The settings follow the limit value directly (RBW at
            ' 97), and the trace data starts at 131. Limit_Status_Mask is &H1 here, where the
            ' newer branches use &H4 and also set Limit_Type_Mask &H1.
            sa_loc.Bytes_Following_Loc = 1
            sa_loc.Model_Loc = 3
            sa_loc.Ext_Model_Loc = 5
            sa_loc.Firmware_Ver_Loc = 12
            sa_loc.Measurement_Mode_Loc = 16
            sa_loc.Date_Stamp_Loc = 21
            sa_loc.Time_Stamp_Loc = 31
            sa_loc.Trace_name_Loc = 39

            ' Any sm_model not matched above lands here, for example 7, 13 or 0.
            sa_loc.Num_Data_Pt_Loc = 55
            sa_loc.Start_Freq_Loc = 57
            sa_loc.Stop_Freq_Loc = 61
            sa_loc.Center_Freq_Loc = 65
            sa_loc.Freq_Span_Loc = 69
            sa_loc.Min_Freq_Step_Size_Loc = 73
            sa_loc.Ref_Level_Loc = 77
            sa_loc.Scale_Per_Div_Loc = 81
            sa_loc.Freq_Marker_1_Loc = 85
            sa_loc.Freq_Marker_2_Loc = 87
            sa_loc.Freq_Marker_3_Loc = 89
            sa_loc.Freq_Marker_4_Loc = 91
            sa_loc.Limit_Value_Loc = 93
            sa_loc.RBW_Setting_Loc = 97
            sa_loc.VBW_Setting_Loc = 101
            sa_loc.OCC_BW_Method_Loc = 105
            sa_loc.OCC_BW_Percent_Loc = 106
            sa_loc.OCC_BW_dBc_Loc = 110
            sa_loc.Attenuation = 114
            ' Only three status bytes (118 to 120), and the trace points start 11 bytes after the
            ' last one, at 131.
            sa_loc.Status_Byte_1_Loc = 118
            sa_loc.Status_Byte_2_Loc = 119
            sa_loc.Status_Byte_3_Loc = 120
            ' These five settings are model 11's offsets minus 4. ReferenceLevelOffset is 294
            ' against 298, Impedance 298 against 302, and TGOutputpowerlevel 307 against 311.
            sa_loc.ReferenceLevelOffset = 294
            sa_loc.Impedance = 298
            sa_loc.ImpedanceLoss = 299
            sa_loc.TGfrequencyOffset = 303
            sa_loc.TGOutputpowerlevel = 307
            sa_loc.First_Data_Loc = 131
            ' Four markers only, as in model 10. Marker 5 and 6 masks are left as they were.
            sa_loc.Marker_1_Status_Mask = &H1
            sa_loc.Marker_2_Status_Mask = &H2
            sa_loc.Marker_3_Status_Mask = &H4
            sa_loc.Marker_4_Status_Mask = &H8
            sa_loc.Marker_2_Delta_Mask = &H1
            sa_loc.Marker_3_Delta_Mask = &H2
            sa_loc.Marker_4_Delta_Mask = &H4
            sa_loc.Limit_Status_Mask = &H1
            sa_loc.Freq_Unit = "MHz"
            sa_loc.Freq_Divisor = 1000000
            sa_loc.Freq_Multiplier_To_Hz = 1000000
            sa_loc.Scale_dBm_Divisor = 1000


        End If

    End Function
    ''' <summary>
    ''' Returns the model code as a decimal string with no padding. Str puts a space before
    ''' non-negative numbers and Trim removes it, so " 19" becomes "19". If any step raises an
    ''' error, the handler exits without assigning, and the result is Nothing.
    ''' </summary>
    Public Function DecodeModelNumber(ByRef ModelCode As String) As String
        On Error GoTo ErrHandler
        'Convert 2 unsigned bytes from Serial data in ModelCode to
        'model number in string
        'Note ModelCode is expected to be 2 bytes of data from site
        Dim nModelCode As String
        ' For a negative number, Str writes a leading minus sign instead of a space, so the result
        ' keeps its sign: Str(-7) gives "-7".
        nModelCode = Trim(Str(ConvertTwoUnsignedBytesToNumber(ModelCode)))
        DecodeModelNumber = nModelCode
' The success path also falls through to this label.
ErrHandler:
        ' Success and error both end here. Callers tell a failure from a success only by a Nothing
        ' result.
        Exit Function
    End Function
    ''' <summary>
    ''' The header through Freq_Marker_4_Loc (83) is the same in every branch and mode. Models 7,
    ''' 13, 14 and 15 ignore meas_mode and always get one layout. The other models split on
    ''' meas_mode. Modes 0, 1, 2, 16 and 17 get distance fields and a later First_Data_Loc. Any
    ''' other mode, including 3, 4, 18 and 19 from the list below, gets the short layout with
    ''' First_Data_Loc 102.
    ''' </summary>
    Public Function Set_SM6_SM_Trace_Data_loc(ByRef sm_model As Short, ByRef sm_loc As SiteTypes.SM6_SM_TraceDataLoc, ByRef meas_mode As Short)
        'Must be called before each trace to set the data locations
        'for that trace type.
        'meas_mode values are:
        '     RL  = 0
        'FL  = 1
        'Z    = 2
        'LL   = 3
        'A    = 4
        'RTN = 16    'return loss
        'PHASE = 17
        'Z_TDR = 18  'impedance for TDR
        'ST_TDR = 19 'Return or Insertion Loss TDR
        If sm_model = 7 Then
            sm_loc.Bytes_Following_Loc = 1
            sm_loc.Model_Loc = 3
            sm_loc.Ext_Model_Loc = 5
            sm_loc.Firmware_Ver_Loc = 12
            sm_loc.Measurement_Mode_Loc = 16
            sm_loc.Date_Stamp_Loc = 21
            sm_loc.Time_Stamp_Loc = 31
            sm_loc.Trace_name_Loc = 39
            sm_loc.Num_Data_Pt_Loc = 55
            sm_loc.Start_Freq_Loc = 57
            sm_loc.Stop_Freq_Loc = 61
            sm_loc.Min_Freq_Step_Size_Loc = 65
            sm_loc.Scale_Top_Loc = 69
            sm_loc.Scale_Bottom_Loc = 73
            sm_loc.Freq_Marker_1_Loc = 77
            sm_loc.Freq_Marker_2_Loc = 79
            sm_loc.Freq_Marker_3_Loc = 81
            sm_loc.Freq_Marker_4_Loc = 83
            sm_loc.Limit_Value_Loc = 85
            ' Start and stop distance take 4 bytes each and the four distance markers 2 each.
            ' Propagation velocity and cable loss take 4 each, ending at 179 where the status
            ' bytes begin.
            sm_loc.Start_Distance_Loc = 155
            sm_loc.Stop_Distance_Loc = 159
            sm_loc.Dist_Marker_1_Loc = 163
            sm_loc.Dist_Marker_2_Loc = 165
            sm_loc.Dist_Marker_3_Loc = 167
            sm_loc.Dist_Marker_4_Loc = 169
            sm_loc.Prop_Velocity_Loc = 171
            sm_loc.Cable_Loss_Loc = 175
            sm_loc.Status_Byte_1_Loc = 179
            sm_loc.Status_Byte_2_Loc = 180
            sm_loc.Status_Byte_3_Loc = 181
            sm_loc.Status_Byte_4_Loc = 182
            ' Trace points start 11 bytes after Status_Byte_4_Loc (182 + 11 = 193).
            sm_loc.First_Data_Loc = 193
            sm_loc.Marker_1_Status_Mask = &H1
            sm_loc.Marker_2_Status_Mask = &H2
            sm_loc.Marker_3_Status_Mask = &H4
            sm_loc.Marker_4_Status_Mask = &H8
            sm_loc.Marker_2_Delta_Mask = &H1
            sm_loc.Marker_3_Delta_Mask = &H2
            sm_loc.Marker_4_Delta_Mask = &H4
            sm_loc.Limit_Status_Mask = &H1
            sm_loc.Cal_Status_Mask = &H10
            ' The distance unit bit is &H40 here and in the final Else layout. In models 13 to 19
            ' it is &H80, and &H40 is Limit_Type_Mask there.
            sm_loc.Distance_Unit_Mask = &H40
            sm_loc.DTF_Window_Mask = &H3
            sm_loc.Freq_Divisor = 1000000
            sm_loc.Freq_Unit = "MHz"
            sm_loc.Freq_Multiplier_To_Hz = 1000000
            sm_loc.Scale_dB_Divisor = 1000
            sm_loc.Scale_swr_Divisor = 1000
            ' Dither, bias-tee and output-power bits are &H2, &H4 and &H8. The code does not say
            ' which status byte they are tested against.
            sm_loc.Dither_Status_Mask = &H2
            sm_loc.BiasTee_Status_Mask = &H4
            sm_loc.Output_Power_Status_Mask = &H8
        ElseIf sm_model = 14 Or sm_model = 15 Then
            sm_loc.Bytes_Following_Loc = 1
            sm_loc.Model_Loc = 3
            sm_loc.Ext_Model_Loc = 5
            sm_loc.Firmware_Ver_Loc = 12
            sm_loc.Measurement_Mode_Loc = 16
            sm_loc.Date_Stamp_Loc = 21

            sm_loc.Time_Stamp_Loc = 31
            sm_loc.Trace_name_Loc = 39

            sm_loc.Num_Data_Pt_Loc = 55
            sm_loc.Start_Freq_Loc = 57
            sm_loc.Stop_Freq_Loc = 61
            sm_loc.Min_Freq_Step_Size_Loc = 65

            sm_loc.Scale_Top_Loc = 69
            sm_loc.Scale_Bottom_Loc = 73
            sm_loc.Freq_Marker_1_Loc = 77

            sm_loc.Freq_Marker_2_Loc = 79
            sm_loc.Freq_Marker_3_Loc = 81
            sm_loc.Freq_Marker_4_Loc = 83
            sm_loc.Freq_Marker_5_Loc = 85
            sm_loc.Freq_Marker_6_Loc = 87

            sm_loc.Single_Value_C_Model = 89
            sm_loc.Limit_Value_Loc = 93

            sm_loc.Multi_Upper_Limit_1_Start_X = 95
            sm_loc.Multi_Upper_Limit_1_Start_Y = 99
            sm_loc.Multi_Upper_Limit_1_End_X = 101
            sm_loc.Multi_Upper_Limit_1_End_Y = 105

            ' The distance block sits 8 bytes later than in model 7 (155 becomes 163). It has six
            ' distance markers, so the status bytes move from 179 to 191.
            sm_loc.Start_Distance_Loc = 163
            sm_loc.Stop_Distance_Loc = 167
            sm_loc.Dist_Marker_1_Loc = 171
            sm_loc.Dist_Marker_2_Loc = 173
            sm_loc.Dist_Marker_3_Loc = 175
            sm_loc.Dist_Marker_4_Loc = 177
            sm_loc.Dist_Marker_5_Loc = 179
            sm_loc.Dist_Marker_6_Loc = 181
            sm_loc.Prop_Velocity_Loc = 183
            sm_loc.Cable_Loss_Loc = 187
            sm_loc.Status_Byte_1_Loc = 191
            sm_loc.Status_Byte_2_Loc = 192
            sm_loc.Status_Byte_3_Loc = 193
            sm_loc.Status_Byte_4_Loc = 194
            ' Trace points start 34 bytes after Status_Byte_4_Loc (194 + 34 = 229).
            sm_loc.First_Data_Loc = 229
            sm_loc.Marker_1_Status_Mask = &H1
            sm_loc.Marker_2_Status_Mask = &H2
            sm_loc.Marker_3_Status_Mask = &H4
            sm_loc.Marker_4_Status_Mask = &H8
            sm_loc.Marker_5_Status_Mask = &H10
            sm_loc.Marker_6_Status_Mask = &H20
            ' Delta masks run to marker 6, keeping the bit n-2 rule: marker 5 is &H8 and marker 6
            ' is &H10.
            sm_loc.Marker_2_Delta_Mask = &H1
            sm_loc.Marker_3_Delta_Mask = &H2
            sm_loc.Marker_4_Delta_Mask = &H4
            sm_loc.Marker_5_Delta_Mask = &H8

            sm_loc.Marker_6_Delta_Mask = &H10
            sm_loc.Limit_Status_Mask = &H1
            sm_loc.Limit_Type_Mask = &H40
            sm_loc.Cal_Status_Mask = &H20
            ' Media_Status_Mask is assigned only in this branch. It takes &H10, and
            ' Cal_Status_Mask moves up to &H20.
            sm_loc.Media_Status_Mask = &H10
            sm_loc.Distance_Unit_Mask = &H80
            sm_loc.DTF_Window_Mask = &H3
            sm_loc.Freq_Divisor = 1000000
            ' Only this branch uses GHz. Freq_Multiplier_To_Hz is 1,000,000,000 while Freq_Divisor
            ' stays 1,000,000, so here the two values differ. In every other branch both are
            ' 1,000,000.
            sm_loc.Freq_Unit = "GHz"
            sm_loc.Freq_Multiplier_To_Hz = 1000000000
            sm_loc.Scale_dB_Divisor = 1000
            sm_loc.Scale_swr_Divisor = 1000
            sm_loc.Dither_Status_Mask = &H2
            ' Max_Hold 4 is assigned only in this branch.
            sm_loc.Max_Hold = 4
        ElseIf sm_model = 13 Then
            sm_loc.Bytes_Following_Loc = 1
            sm_loc.Model_Loc = 3
            sm_loc.Ext_Model_Loc = 5
            sm_loc.Firmware_Ver_Loc = 12
            sm_loc.Measurement_Mode_Loc = 16
            sm_loc.Date_Stamp_Loc = 21

            sm_loc.Time_Stamp_Loc = 31
            sm_loc.Trace_name_Loc = 39

            sm_loc.Num_Data_Pt_Loc = 55
            sm_loc.Start_Freq_Loc = 57
            sm_loc.Stop_Freq_Loc = 61
            sm_loc.Min_Freq_Step_Size_Loc = 65

            sm_loc.Scale_Top_Loc = 69
            sm_loc.Scale_Bottom_Loc = 73
            sm_loc.Freq_Marker_1_Loc = 77

            sm_loc.Freq_Marker_2_Loc = 79
            sm_loc.Freq_Marker_3_Loc = 81
            sm_loc.Freq_Marker_4_Loc = 83
            sm_loc.Freq_Marker_5_Loc = 85
            sm_loc.Freq_Marker_6_Loc = 87

            sm_loc.Single_Value_C_Model = 89
            sm_loc.Limit_Value_Loc = 93

            sm_loc.Multi_Upper_Limit_1_Start_X = 95
            sm_loc.Multi_Upper_Limit_1_Start_Y = 99
            sm_loc.Multi_Upper_Limit_1_End_X = 101
            sm_loc.Multi_Upper_Limit_1_End_Y = 105

            sm_loc.Start_Distance_Loc = 163
            sm_loc.Stop_Distance_Loc = 167
            sm_loc.Dist_Marker_1_Loc = 171
            sm_loc.Dist_Marker_2_Loc = 173
            sm_loc.Dist_Marker_3_Loc = 175
            sm_loc.Dist_Marker_4_Loc = 177
            sm_loc.Dist_Marker_5_Loc = 179
            sm_loc.Dist_Marker_6_Loc = 181
            sm_loc.Prop_Velocity_Loc = 183
            sm_loc.Cable_Loss_Loc = 187
            sm_loc.Status_Byte_1_Loc = 191
            sm_loc.Status_Byte_2_Loc = 192
            sm_loc.Status_Byte_3_Loc = 193
            sm_loc.Status_Byte_4_Loc = 194
            sm_loc.First_Data_Loc = 229
            sm_loc.Marker_1_Status_Mask = &H1
            sm_loc.Marker_2_Status_Mask = &H2
            sm_loc.Marker_3_Status_Mask = &H4
            sm_loc.Marker_4_Status_Mask = &H8
            sm_loc.Marker_5_Status_Mask = &H10
            sm_loc.Marker_6_Status_Mask = &H20
            sm_loc.Marker_2_Delta_Mask = &H1
            sm_loc.Marker_3_Delta_Mask = &H2
            sm_loc.Marker_4_Delta_Mask = &H4
            sm_loc.Marker_5_Delta_Mask = &H8

            sm_loc.Marker_6_Delta_Mask = &H10
            sm_loc.Limit_Status_Mask = &H1
            sm_loc.Limit_Type_Mask = &H40
            sm_loc.Cal_Status_Mask = &H20

            sm_loc.Distance_Unit_Mask = &H80
            sm_loc.DTF_Window_Mask = &H3

            sm_loc.BiasTee_Voltage_Loc = &H40   ' added 10/5/01
            sm_loc.BiasTee_Current_Loc = &H80

            sm_loc.Freq_Divisor = 1000000
            sm_loc.Freq_Unit = "MHz"
            sm_loc.Freq_Multiplier_To_Hz = 1000000
            sm_loc.Scale_dB_Divisor = 1000
            sm_loc.Scale_swr_Divisor = 1000
            sm_loc.Dither_Status_Mask = &H2
            sm_loc.BiasTee_Status_Mask = &H4
            sm_loc.Output_Power_Status_Mask = &H8
        ElseIf sm_model = 16 Or sm_model = 17 Or sm_model = 19 And Val(VerNumVar) > 1.58 Then
            Select Case meas_mode
                Case 0, 1, 2, 16, 17

                    ' Through Cable_Loss_Loc (187), this layout matches models 13 to 15 offset for
                    ' offset. The differences start at Average_CableLoss_Loc.
                    sm_loc.Bytes_Following_Loc = 1
                    sm_loc.Model_Loc = 3
                    sm_loc.Ext_Model_Loc = 5
                    sm_loc.Firmware_Ver_Loc = 12
                    sm_loc.Measurement_Mode_Loc = 16
                    sm_loc.Date_Stamp_Loc = 21
                    sm_loc.Time_Stamp_Loc = 31
                    sm_loc.Trace_name_Loc = 39
                    sm_loc.Num_Data_Pt_Loc = 55
                    sm_loc.Start_Freq_Loc = 57
                    sm_loc.Stop_Freq_Loc = 61
                    sm_loc.Min_Freq_Step_Size_Loc = 65
                    sm_loc.Scale_Top_Loc = 69
                    sm_loc.Scale_Bottom_Loc = 73

                    sm_loc.Freq_Marker_1_Loc = 77
                    sm_loc.Freq_Marker_2_Loc = 79
                    sm_loc.Freq_Marker_3_Loc = 81
                    sm_loc.Freq_Marker_4_Loc = 83
                    sm_loc.Freq_Marker_5_Loc = 85
                    sm_loc.Freq_Marker_6_Loc = 87

                    sm_loc.Single_Value_C_Model = 89
                    sm_loc.Limit_Value_Loc = 93

                    sm_loc.Multi_Upper_Limit_1_Start_X = 95
                    sm_loc.Multi_Upper_Limit_1_Start_Y = 99
                    sm_loc.Multi_Upper_Limit_1_End_X = 101
                    sm_loc.Multi_Upper_Limit_1_End_Y = 105

                    sm_loc.Start_Distance_Loc = 163
                    sm_loc.Stop_Distance_Loc = 167

                    sm_loc.Dist_Marker_1_Loc = 171
                    sm_loc.Dist_Marker_2_Loc = 173
                    sm_loc.Dist_Marker_3_Loc = 175
                    sm_loc.Dist_Marker_4_Loc = 177
                    sm_loc.Dist_Marker_5_Loc = 179
                    sm_loc.Dist_Marker_6_Loc = 181

                    sm_loc.Prop_Velocity_Loc = 183
                    sm_loc.Cable_Loss_Loc = 187
                    ' Average_CableLoss_Loc takes 191, so the status bytes start at 195 instead of
                    ' 191 as in models 13, 14 and 15.
                    sm_loc.Average_CableLoss_Loc = 191
                    sm_loc.Status_Byte_1_Loc = 195
                    sm_loc.Status_Byte_2_Loc = 196
                    sm_loc.Status_Byte_3_Loc = 197
                    sm_loc.Status_Byte_4_Loc = 198
                    sm_loc.Status_Byte_5_Loc = 199
                    ' Data starts at 325 here, but at 229 in the older model 19 layout, although
                    ' both share the header through Status_Byte_5_Loc (199).
                    sm_loc.First_Data_Loc = 325
                    sm_loc.Marker_1_Status_Mask = &H1
                    sm_loc.Marker_2_Status_Mask = &H2
                    sm_loc.Marker_3_Status_Mask = &H4
                    sm_loc.Marker_4_Status_Mask = &H8
                    sm_loc.Marker_5_Status_Mask = &H10
                    sm_loc.Marker_6_Status_Mask = &H20
                    ' The delta masks are one bit higher than in the other SM branches, which use
                    ' &H1 for marker 2.
                    sm_loc.Marker_2_Delta_Mask = &H2
                    sm_loc.Marker_3_Delta_Mask = &H4
                    sm_loc.Marker_4_Delta_Mask = &H8
                    ' Limit status uses bit 0 and limit type bit 6 (&H40). The distance unit takes
                    ' bit 7 (&H80).
                    sm_loc.Limit_Status_Mask = &H1
                    sm_loc.Limit_Type_Mask = &H40
                    ' Cal_Status_Mask is &H10 for model 7 and the short layouts but &H20 here,
                    ' with &H10 taken by ICal_Status_Mask.
                    sm_loc.ICal_Status_Mask = &H10
                    sm_loc.Cal_Status_Mask = &H20
                    sm_loc.Dither_Status_Mask = &H2
                    ' TraceMath_Status_Mask is assigned only in this branch and the matching older
                    ' model 19 long layout.
                    sm_loc.TraceMath_Status_Mask = &H4
                    sm_loc.Distance_Unit_Mask = &H80
                    sm_loc.DTF_Window_Mask = &H3
                    sm_loc.Freq_Divisor = 1000000
                    sm_loc.Freq_Unit = "MHz"
                    sm_loc.Freq_Multiplier_To_Hz = 1000000
                    sm_loc.Scale_dB_Divisor = 1000
                    sm_loc.Scale_swr_Divisor = 1000
                ' Mode 32 assigns nothing, so sm_loc keeps whatever it held before this call.
                ' Listing it here only keeps it out of Case Else.
                Case 32

                Case Else 'SM6
                    ' This short layout does not assign Freq_Marker_5_Loc, Freq_Marker_6_Loc,
                    ' Single_Value_C_Model, the multi-limit offsets, Dist_Marker_5_Loc,
                    ' Dist_Marker_6_Loc, Average_CableLoss_Loc or Status_Byte_5_Loc. A structure
                    ' last filled for a long mode keeps those long-mode values.
                    sm_loc.Bytes_Following_Loc = 1
                    sm_loc.Model_Loc = 3
                    sm_loc.Ext_Model_Loc = 5
                    sm_loc.Firmware_Ver_Loc = 12
                    sm_loc.Measurement_Mode_Loc = 16
                    sm_loc.Date_Stamp_Loc = 21
                    sm_loc.Time_Stamp_Loc = 31
                    sm_loc.Trace_name_Loc = 39
                    sm_loc.Num_Data_Pt_Loc = 55
                    sm_loc.Start_Freq_Loc = 57
                    sm_loc.Stop_Freq_Loc = 61
                    sm_loc.Min_Freq_Step_Size_Loc = 65
                    sm_loc.Scale_Top_Loc = 69
                    sm_loc.Scale_Bottom_Loc = 73
                    sm_loc.Freq_Marker_1_Loc = 77
                    sm_loc.Freq_Marker_2_Loc = 79
                    sm_loc.Freq_Marker_3_Loc = 81
                    sm_loc.Freq_Marker_4_Loc = 83
                    sm_loc.Limit_Value_Loc = 85
                    ' An offset or mask of 0 marks a field this layout does not have; every real
                    ' offset here is at least 1. Status_Byte_4_Loc is 0 for the same reason.
                    sm_loc.Start_Distance_Loc = 0
                    sm_loc.Stop_Distance_Loc = 0
                    sm_loc.Dist_Marker_1_Loc = 0
                    sm_loc.Dist_Marker_2_Loc = 0
                    sm_loc.Dist_Marker_3_Loc = 0
                    sm_loc.Dist_Marker_4_Loc = 0
                    sm_loc.Prop_Velocity_Loc = 0
                    sm_loc.Cable_Loss_Loc = 0
                    ' The three status bytes follow the limit value (85) at 89 to 91. Trace points
                    ' begin 11 bytes later, at 102.
                    sm_loc.Status_Byte_1_Loc = 89
                    sm_loc.Status_Byte_2_Loc = 90
                    sm_loc.Status_Byte_3_Loc = 91
                    sm_loc.Status_Byte_4_Loc = 0
                    sm_loc.First_Data_Loc = 102
                    sm_loc.Marker_1_Status_Mask = &H1
                    sm_loc.Marker_2_Status_Mask = &H2
                    sm_loc.Marker_3_Status_Mask = &H4
                    sm_loc.Marker_4_Status_Mask = &H8
                    sm_loc.Marker_2_Delta_Mask = &H1
                    sm_loc.Marker_3_Delta_Mask = &H2
                    sm_loc.Marker_4_Delta_Mask = &H4
                    sm_loc.Limit_Status_Mask = &H1
                    sm_loc.Cal_Status_Mask = &H10
                    ' A mask of 0 makes And give 0 for every status byte, so the distance unit and
                    ' window always read as clear.
                    sm_loc.Distance_Unit_Mask = 0
                    sm_loc.DTF_Window_Mask = 0
                    sm_loc.Freq_Unit = "MHz"
                    sm_loc.Freq_Divisor = 1000000
                    sm_loc.Freq_Multiplier_To_Hz = 1000000
                    sm_loc.Scale_dB_Divisor = 1000
                    sm_loc.Scale_swr_Divisor = 1000

            End Select

        ElseIf sm_model = 19 Then 'IQW200D
            ' Reached only for model 19 whose VerNumVar is 1.58 or lower or not numeric, because
            ' the test above takes the newer firmware.
            Select Case meas_mode

                ' Field for field the same as the newer firmware's long layout, with two
                ' differences. First_Data_Loc is 229 instead of 325, and the delta masks are one
                ' bit lower.
                Case 0, 1, 2, 16, 17

                    sm_loc.Bytes_Following_Loc = 1
                    sm_loc.Model_Loc = 3
                    sm_loc.Ext_Model_Loc = 5
                    sm_loc.Firmware_Ver_Loc = 12
                    sm_loc.Measurement_Mode_Loc = 16
                    sm_loc.Date_Stamp_Loc = 21
                    sm_loc.Time_Stamp_Loc = 31
                    sm_loc.Trace_name_Loc = 39
                    sm_loc.Num_Data_Pt_Loc = 55
                    sm_loc.Start_Freq_Loc = 57
                    sm_loc.Stop_Freq_Loc = 61
                    sm_loc.Min_Freq_Step_Size_Loc = 65
                    sm_loc.Scale_Top_Loc = 69
                    sm_loc.Scale_Bottom_Loc = 73
                    sm_loc.Freq_Marker_1_Loc = 77
                    sm_loc.Freq_Marker_2_Loc = 79
                    sm_loc.Freq_Marker_3_Loc = 81
                    sm_loc.Freq_Marker_4_Loc = 83
                    sm_loc.Freq_Marker_5_Loc = 85
                    sm_loc.Freq_Marker_6_Loc = 87
                    sm_loc.Single_Value_C_Model = 89
                    sm_loc.Limit_Value_Loc = 93

                    sm_loc.Multi_Upper_Limit_1_Start_X = 95
                    sm_loc.Multi_Upper_Limit_1_Start_Y = 99
                    sm_loc.Multi_Upper_Limit_1_End_X = 101
                    sm_loc.Multi_Upper_Limit_1_End_Y = 105

                    sm_loc.Start_Distance_Loc = 163
                    sm_loc.Stop_Distance_Loc = 167
                    sm_loc.Dist_Marker_1_Loc = 171
                    sm_loc.Dist_Marker_2_Loc = 173
                    sm_loc.Dist_Marker_3_Loc = 175
                    sm_loc.Dist_Marker_4_Loc = 177
                    sm_loc.Dist_Marker_5_Loc = 179
                    sm_loc.Dist_Marker_6_Loc = 181
                    sm_loc.Prop_Velocity_Loc = 183
                    sm_loc.Cable_Loss_Loc = 187
                    sm_loc.Average_CableLoss_Loc = 191
                    sm_loc.Status_Byte_1_Loc = 195
                    sm_loc.Status_Byte_2_Loc = 196
                    sm_loc.Status_Byte_3_Loc = 197
                    sm_loc.Status_Byte_4_Loc = 198
                    sm_loc.Status_Byte_5_Loc = 199
                    sm_loc.First_Data_Loc = 229
                    sm_loc.Marker_1_Status_Mask = &H1
                    sm_loc.Marker_2_Status_Mask = &H2
                    sm_loc.Marker_3_Status_Mask = &H4
                    sm_loc.Marker_4_Status_Mask = &H8
                    sm_loc.Marker_5_Status_Mask = &H10

                    sm_loc.Marker_6_Status_Mask = &H20


                    ' Marker 2 starts at &H1 here, as in models 7, 12, 13, 14 and 15.
                    sm_loc.Marker_2_Delta_Mask = &H1
                    sm_loc.Marker_3_Delta_Mask = &H2
                    sm_loc.Marker_4_Delta_Mask = &H4
                    sm_loc.Limit_Status_Mask = &H1
                    sm_loc.Limit_Type_Mask = &H40
                    sm_loc.ICal_Status_Mask = &H10
                    sm_loc.Cal_Status_Mask = &H20
                    sm_loc.Dither_Status_Mask = &H2

                    sm_loc.Distance_Unit_Mask = &H80
                    sm_loc.DTF_Window_Mask = &H3

                    sm_loc.TraceMath_Status_Mask = &H4
                    sm_loc.Freq_Divisor = 1000000
                    sm_loc.Freq_Unit = "MHz"
                    sm_loc.Freq_Multiplier_To_Hz = 1000000
                    sm_loc.Scale_dB_Divisor = 1000
                    sm_loc.Scale_swr_Divisor = 1000
                Case 32

                Case Else
                    ' Identical, offset for offset, to the short layout used for newer firmware.
                    sm_loc.Bytes_Following_Loc = 1
                    sm_loc.Model_Loc = 3
                    sm_loc.Ext_Model_Loc = 5
                    sm_loc.Firmware_Ver_Loc = 12
                    sm_loc.Measurement_Mode_Loc = 16
                    sm_loc.Date_Stamp_Loc = 21
                    sm_loc.Time_Stamp_Loc = 31
                    sm_loc.Trace_name_Loc = 39
                    sm_loc.Num_Data_Pt_Loc = 55
                    sm_loc.Start_Freq_Loc = 57
                    sm_loc.Stop_Freq_Loc = 61
                    sm_loc.Min_Freq_Step_Size_Loc = 65
                    sm_loc.Scale_Top_Loc = 69
                    sm_loc.Scale_Bottom_Loc = 73
                    sm_loc.Freq_Marker_1_Loc = 77
                    sm_loc.Freq_Marker_2_Loc = 79
                    sm_loc.Freq_Marker_3_Loc = 81
                    sm_loc.Freq_Marker_4_Loc = 83
                    sm_loc.Limit_Value_Loc = 85
                    sm_loc.Start_Distance_Loc = 0
                    sm_loc.Stop_Distance_Loc = 0
                    sm_loc.Dist_Marker_1_Loc = 0
                    sm_loc.Dist_Marker_2_Loc = 0
                    sm_loc.Dist_Marker_3_Loc = 0
                    sm_loc.Dist_Marker_4_Loc = 0
                    sm_loc.Prop_Velocity_Loc = 0
                    sm_loc.Cable_Loss_Loc = 0
                    sm_loc.Status_Byte_1_Loc = 89
                    sm_loc.Status_Byte_2_Loc = 90
                    sm_loc.Status_Byte_3_Loc = 91
                    sm_loc.Status_Byte_4_Loc = 0
                    sm_loc.First_Data_Loc = 102
                    sm_loc.Marker_1_Status_Mask = &H1
                    sm_loc.Marker_2_Status_Mask = &H2
                    sm_loc.Marker_3_Status_Mask = &H4
                    sm_loc.Marker_4_Status_Mask = &H8
                    sm_loc.Marker_2_Delta_Mask = &H1
                    sm_loc.Marker_3_Delta_Mask = &H2
                    sm_loc.Marker_4_Delta_Mask = &H4
                    sm_loc.Limit_Status_Mask = &H1
                    sm_loc.Cal_Status_Mask = &H10
                    sm_loc.Distance_Unit_Mask = 0
                    sm_loc.DTF_Window_Mask = 0
                    sm_loc.Freq_Unit = "MHz"
                    sm_loc.Freq_Divisor = 1000000
                    sm_loc.Freq_Multiplier_To_Hz = 1000000
                    sm_loc.Scale_dB_Divisor = 1000
                    sm_loc.Scale_swr_Divisor = 1000

            End Select

        ElseIf sm_model = 12 Then 'IQ208D
            ' For modes 0, 1, 2, 16 and 17 this matches the older model 19 layout except that it
            ' has no Average_CableLoss_Loc. Its status bytes therefore start at 191 and run to
            ' 194, and data still starts at 229.
            Select Case meas_mode

                ' Status_Byte_5_Loc, Average_CableLoss_Loc and TraceMath_Status_Mask are not
                ' assigned here. After a model 19 long-mode call on the same structure, they still
                ' hold 199, 191 and &H4.
                Case 0, 1, 2, 16, 17

                    sm_loc.Bytes_Following_Loc = 1
                    sm_loc.Model_Loc = 3
                    sm_loc.Ext_Model_Loc = 5
                    sm_loc.Firmware_Ver_Loc = 12
                    sm_loc.Measurement_Mode_Loc = 16
                    sm_loc.Date_Stamp_Loc = 21
                    sm_loc.Time_Stamp_Loc = 31
                    sm_loc.Trace_name_Loc = 39
                    sm_loc.Num_Data_Pt_Loc = 55
                    sm_loc.Start_Freq_Loc = 57
                    sm_loc.Stop_Freq_Loc = 61
                    sm_loc.Min_Freq_Step_Size_Loc = 65
                    sm_loc.Scale_Top_Loc = 69
                    sm_loc.Scale_Bottom_Loc = 73
                    sm_loc.Freq_Marker_1_Loc = 77
                    sm_loc.Freq_Marker_2_Loc = 79
                    sm_loc.Freq_Marker_3_Loc = 81
                    sm_loc.Freq_Marker_4_Loc = 83
                    sm_loc.Freq_Marker_5_Loc = 85
                    sm_loc.Freq_Marker_6_Loc = 87
                    sm_loc.Single_Value_C_Model = 89
                    sm_loc.Limit_Value_Loc = 93

                    sm_loc.Multi_Upper_Limit_1_Start_X = 95
                    sm_loc.Multi_Upper_Limit_1_Start_Y = 99
                    sm_loc.Multi_Upper_Limit_1_End_X = 101
                    sm_loc.Multi_Upper_Limit_1_End_Y = 105

                    sm_loc.Start_Distance_Loc = 163
                    sm_loc.Stop_Distance_Loc = 167
                    sm_loc.Dist_Marker_1_Loc = 171
                    sm_loc.Dist_Marker_2_Loc = 173
                    sm_loc.Dist_Marker_3_Loc = 175
                    sm_loc.Dist_Marker_4_Loc = 177
                    sm_loc.Dist_Marker_5_Loc = 179
                    sm_loc.Dist_Marker_6_Loc = 181
                    sm_loc.Prop_Velocity_Loc = 183
                    sm_loc.Cable_Loss_Loc = 187
                    sm_loc.Status_Byte_1_Loc = 191
                    sm_loc.Status_Byte_2_Loc = 192
                    sm_loc.Status_Byte_3_Loc = 193
                    sm_loc.Status_Byte_4_Loc = 194
                    sm_loc.First_Data_Loc = 229
                    sm_loc.Marker_1_Status_Mask = &H1
                    sm_loc.Marker_2_Status_Mask = &H2
                    sm_loc.Marker_3_Status_Mask = &H4
                    sm_loc.Marker_4_Status_Mask = &H8
                    sm_loc.Marker_5_Status_Mask = &H10

                    sm_loc.Marker_6_Status_Mask = &H20


                    sm_loc.Marker_2_Delta_Mask = &H1
                    sm_loc.Marker_3_Delta_Mask = &H2
                    sm_loc.Marker_4_Delta_Mask = &H4
                    sm_loc.Limit_Status_Mask = &H1
                    sm_loc.Limit_Type_Mask = &H40
                    sm_loc.ICal_Status_Mask = &H10
                    sm_loc.Cal_Status_Mask = &H20
                    sm_loc.Dither_Status_Mask = &H2

                    sm_loc.Distance_Unit_Mask = &H80
                    sm_loc.DTF_Window_Mask = &H3


                    sm_loc.Freq_Divisor = 1000000
                    sm_loc.Freq_Unit = "MHz"
                    sm_loc.Freq_Multiplier_To_Hz = 1000000
                    sm_loc.Scale_dB_Divisor = 1000
                    sm_loc.Scale_swr_Divisor = 1000
                Case 32

                ' The same short layout as the model 16, 17 and 19 branches, again with no
                ' long-mode fields cleared.
                Case Else
                    sm_loc.Bytes_Following_Loc = 1
                    sm_loc.Model_Loc = 3
                    sm_loc.Ext_Model_Loc = 5
                    sm_loc.Firmware_Ver_Loc = 12
                    sm_loc.Measurement_Mode_Loc = 16
                    sm_loc.Date_Stamp_Loc = 21
                    sm_loc.Time_Stamp_Loc = 31
                    sm_loc.Trace_name_Loc = 39
                    sm_loc.Num_Data_Pt_Loc = 55
                    sm_loc.Start_Freq_Loc = 57
                    sm_loc.Stop_Freq_Loc = 61
                    sm_loc.Min_Freq_Step_Size_Loc = 65
                    sm_loc.Scale_Top_Loc = 69
                    sm_loc.Scale_Bottom_Loc = 73
                    sm_loc.Freq_Marker_1_Loc = 77
                    sm_loc.Freq_Marker_2_Loc = 79
                    sm_loc.Freq_Marker_3_Loc = 81
                    sm_loc.Freq_Marker_4_Loc = 83
                    sm_loc.Limit_Value_Loc = 85
                    sm_loc.Start_Distance_Loc = 0
                    sm_loc.Stop_Distance_Loc = 0
                    sm_loc.Dist_Marker_1_Loc = 0
                    sm_loc.Dist_Marker_2_Loc = 0
                    sm_loc.Dist_Marker_3_Loc = 0
                    sm_loc.Dist_Marker_4_Loc = 0
                    sm_loc.Prop_Velocity_Loc = 0
                    sm_loc.Cable_Loss_Loc = 0
                    sm_loc.Status_Byte_1_Loc = 89
                    sm_loc.Status_Byte_2_Loc = 90
                    sm_loc.Status_Byte_3_Loc = 91
                    sm_loc.Status_Byte_4_Loc = 0
                    sm_loc.First_Data_Loc = 102
                    sm_loc.Marker_1_Status_Mask = &H1
                    sm_loc.Marker_2_Status_Mask = &H2
                    sm_loc.Marker_3_Status_Mask = &H4
                    sm_loc.Marker_4_Status_Mask = &H8
                    sm_loc.Marker_2_Delta_Mask = &H1
                    sm_loc.Marker_3_Delta_Mask = &H2
                    sm_loc.Marker_4_Delta_Mask = &H4
                    sm_loc.Limit_Status_Mask = &H1
                    sm_loc.Cal_Status_Mask = &H10
                    sm_loc.Distance_Unit_Mask = 0
                    sm_loc.DTF_Window_Mask = 0
                    sm_loc.Freq_Unit = "MHz"
                    sm_loc.Freq_Divisor = 1000000
                    sm_loc.Freq_Multiplier_To_Hz = 1000000
                    sm_loc.Scale_dB_Divisor = 1000
                    sm_loc.Scale_swr_Divisor = 1000

            End Select

        Else
            ' This branch has no Case 32, so mode 32 falls into Case Else and gets the short
            ' layout. In the model 16/17/19/12 branches it assigns nothing instead.
            Select Case meas_mode
                ' Reached by every model not matched above, model 22 included, for the long
                ' measurement modes. This layout has only four frequency and four distance
                ' markers.
                Case 0, 1, 2, 16, 17
                    sm_loc.Bytes_Following_Loc = 1
                    sm_loc.Model_Loc = 3
                    sm_loc.Ext_Model_Loc = 5
                    sm_loc.Firmware_Ver_Loc = 12
                    sm_loc.Measurement_Mode_Loc = 16
                    sm_loc.Date_Stamp_Loc = 21
                    sm_loc.Time_Stamp_Loc = 31
                    sm_loc.Trace_name_Loc = 39
                    sm_loc.Num_Data_Pt_Loc = 55
                    sm_loc.Start_Freq_Loc = 57
                    sm_loc.Stop_Freq_Loc = 61
                    sm_loc.Min_Freq_Step_Size_Loc = 65
                    sm_loc.Scale_Top_Loc = 69
                    sm_loc.Scale_Bottom_Loc = 73
                    sm_loc.Freq_Marker_1_Loc = 77
                    sm_loc.Freq_Marker_2_Loc = 79
                    sm_loc.Freq_Marker_3_Loc = 81
                    sm_loc.Freq_Marker_4_Loc = 83
                    sm_loc.Limit_Value_Loc = 85
                    ' In this layout the distance fields follow the limit value directly (89 to
                    ' 112), the status bytes take 113 to 116, and data starts at 127.
                    sm_loc.Start_Distance_Loc = 89
                    sm_loc.Stop_Distance_Loc = 93
                    sm_loc.Dist_Marker_1_Loc = 97
                    sm_loc.Dist_Marker_2_Loc = 99
                    sm_loc.Dist_Marker_3_Loc = 101
                    sm_loc.Dist_Marker_4_Loc = 103
                    sm_loc.Prop_Velocity_Loc = 105
                    sm_loc.Cable_Loss_Loc = 109
                    sm_loc.Status_Byte_1_Loc = 113
                    sm_loc.Status_Byte_2_Loc = 114
                    sm_loc.Status_Byte_3_Loc = 115
                    sm_loc.Status_Byte_4_Loc = 116
                    ' Trace points start 11 bytes after Status_Byte_4_Loc (116 + 11 = 127).
                    sm_loc.First_Data_Loc = 127
                    sm_loc.Marker_1_Status_Mask = &H1
                    sm_loc.Marker_2_Status_Mask = &H2
                    sm_loc.Marker_3_Status_Mask = &H4
                    sm_loc.Marker_4_Status_Mask = &H8
                    sm_loc.Marker_2_Delta_Mask = &H1
                    sm_loc.Marker_3_Delta_Mask = &H2
                    sm_loc.Marker_4_Delta_Mask = &H4
                    sm_loc.Limit_Status_Mask = &H1
                    sm_loc.Cal_Status_Mask = &H10


                    ' The distance unit is bit 6 (&H40) here, as in model 7. No Limit_Type_Mask is
                    ' assigned, so bit 6 has no second name in this layout.
                    sm_loc.Distance_Unit_Mask = &H40
                    sm_loc.DTF_Window_Mask = &H3

                    ' Dither is bit 1 (&H2), as in every branch that assigns it.
                    sm_loc.Dither_Status_Mask = &H2
                    sm_loc.Freq_Divisor = 1000000
                    sm_loc.Freq_Unit = "MHz"
                    sm_loc.Freq_Multiplier_To_Hz = 1000000
                    sm_loc.Scale_dB_Divisor = 1000
                    sm_loc.Scale_swr_Divisor = 1000

                ' Catches modes 3, 4, 18 and 19, and also 32 and any other value not in the long
                ' list.
                Case Else
                    sm_loc.Bytes_Following_Loc = 1
                    sm_loc.Model_Loc = 3
                    sm_loc.Ext_Model_Loc = 5
                    sm_loc.Firmware_Ver_Loc = 12
                    sm_loc.Measurement_Mode_Loc = 16
                    sm_loc.Date_Stamp_Loc = 21
                    sm_loc.Time_Stamp_Loc = 31
                    sm_loc.Trace_name_Loc = 39
                    sm_loc.Num_Data_Pt_Loc = 55
                    sm_loc.Start_Freq_Loc = 57
                    sm_loc.Stop_Freq_Loc = 61
                    sm_loc.Min_Freq_Step_Size_Loc = 65
                    sm_loc.Scale_Top_Loc = 69
                    sm_loc.Scale_Bottom_Loc = 73
                    sm_loc.Freq_Marker_1_Loc = 77
                    sm_loc.Freq_Marker_2_Loc = 79
                    sm_loc.Freq_Marker_3_Loc = 81
                    sm_loc.Freq_Marker_4_Loc = 83
                    sm_loc.Limit_Value_Loc = 85
                    sm_loc.Start_Distance_Loc = 0
                    sm_loc.Stop_Distance_Loc = 0
                    sm_loc.Dist_Marker_1_Loc = 0
                    sm_loc.Dist_Marker_2_Loc = 0
                    sm_loc.Dist_Marker_3_Loc = 0
                    sm_loc.Dist_Marker_4_Loc = 0
                    sm_loc.Prop_Velocity_Loc = 0
                    sm_loc.Cable_Loss_Loc = 0
                    sm_loc.Status_Byte_1_Loc = 89
                    sm_loc.Status_Byte_2_Loc = 90
                    sm_loc.Status_Byte_3_Loc = 91
                    sm_loc.Status_Byte_4_Loc = 0
                    ' The same data start (102) as every other short layout, so short traces read
                    ' alike for all models.
                    sm_loc.First_Data_Loc = 102
                    sm_loc.Marker_1_Status_Mask = &H1
                    sm_loc.Marker_2_Status_Mask = &H2
                    sm_loc.Marker_3_Status_Mask = &H4
                    sm_loc.Marker_4_Status_Mask = &H8
                    sm_loc.Marker_2_Delta_Mask = &H1
                    sm_loc.Marker_3_Delta_Mask = &H2
                    sm_loc.Marker_4_Delta_Mask = &H4
                    sm_loc.Limit_Status_Mask = &H1
                    sm_loc.Cal_Status_Mask = &H10
                    sm_loc.Distance_Unit_Mask = 0
                    sm_loc.DTF_Window_Mask = 0
                    sm_loc.Freq_Unit = "MHz"
                    sm_loc.Freq_Divisor = 1000000
                    sm_loc.Freq_Multiplier_To_Hz = 1000000
                    sm_loc.Scale_dB_Divisor = 1000
                    sm_loc.Scale_swr_Divisor = 1000

            End Select
        End If


    End Function

End Module
