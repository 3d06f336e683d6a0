' Reads and converts instrument data files. It maps mode names to numeric mode codes and applies a
' repeating seven-byte XOR to the text that follows a fixed-length header. It also reads the
' quoted type field out of a data file, writes out a fully decoded copy of a file, and clears file
' attributes through a folder tree. FileOpenProc reads the shared PathVar and FilenameVar and
' opens each selected file through OpenFile. It hands each one to frmConversion.OpenDattoSPA
' unless checkistrue is 1, and it sets MultiTraceON before any file is opened.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports Microsoft.VisualBasic.Compatibility

Imports System.IO

Partial Module File_IO

   ''' <summary>
   ''' Environment.TickCount counts milliseconds since the system started, and it turns negative
   ''' after about 24.9 days of uptime.
   ''' </summary>
   Public Function GetTickCount() As Integer
      Return Environment.TickCount
   End Function

    '********************************************************************************************************
    'All types of Modes  
    Public Const RL_Freq As Integer = 0
    Public Const SWR_Freq As Integer = 1
    Public Const CL_Freq As Integer = 2
    Public Const Transmission As Integer = 7
    Public Const RL_Dist As Integer = 16
    Public Const SWR_Dist As Integer = 17
    Public Const Spec_Anal As Integer = 48
    Public Const Power_Monitor As Integer = 65
    Public Const Power_Meter As Integer = 64
    Public Const T1_Mode As Integer = 96
    Public Const E1_Mode As Integer = 112
    Public Const CDMA_Mode As Integer = 144
    Public Const EvDO_Mode As Integer = 146
    Public Const GSM_Mode As Integer = 145
    Public Const CS_Mode As Integer = 57
    Public Const Spectro_Mode As Integer = 87
    '*********************************************************************************************************

    Public Function FromModeName(ByVal Mode As String) As Byte
        ' The match is on the exact display text, and any name not listed falls through to
        ' GetUnknown. Every listed constant is at most 146, so it fits the Byte return type.
        Select Case Mode
            Case "RL Frequency"
                FromModeName = RL_Freq
            Case "SWR Frequency"
                FromModeName = SWR_Freq
            Case "Cable Loss Frequency"
                FromModeName = CL_Freq
            Case "RL Distance"
                FromModeName = RL_Dist
            Case "SWR Distance"
                FromModeName = SWR_Dist
            Case "Spectrum Analyzer Mode"
                FromModeName = Spec_Anal
            Case "Power Meter Mode"
                FromModeName = Power_Meter
            Case "Power Monitor Mode"
                FromModeName = Power_Monitor
            Case "T1 Tester Mode"
                FromModeName = T1_Mode
            Case "E1 Tester Mode"
                FromModeName = E1_Mode
            Case "CDMA"
                FromModeName = CDMA_Mode
            Case "EVDO"
                FromModeName = EvDO_Mode
            Case "GSM"
                FromModeName = GSM_Mode
            Case "CS"
                FromModeName = CS_Mode
            Case "Spectro Mode"
                FromModeName = Spectro_Mode
            Case Else
                FromModeName = GetUnknown(Mode)
        End Select

    End Function
    ''' <summary>
    ''' Passes Val the text after the first "(". For example, "Custom (33)" has "(" at position 8
    ''' and length 11, so Right takes "33)" and Val returns 33. With no "(", InStr gives 0 and the
    ''' whole string goes to Val. On return the value is narrowed to Byte, so only 0 to 255 convert
    ''' without an overflow error.
    ''' </summary>
    Private Function GetUnknown(ByVal sString As String) As Integer
        GetUnknown = Val(VB.Right(sString, VB.Len(sString) - InStr(sString, "(")))
    End Function

   ''' <summary>
   ''' Applies the same cycled XOR as encrypt_string_org but starts at character 29, so the first 28
   ''' characters are left as they are. Because XOR is its own inverse, running it a second time
   ''' restores the input.
   ''' </summary>
   Function encrypt_string_db(ByRef in_string As String) As String
      Dim x16 As String
      Dim b As Byte
      Dim s As Short
      Dim i As Integer
      Dim key As Byte
      Dim k1, k2, k3, k4, k5, k6, k7 As Byte
      Dim temp As Byte
      Dim length As Integer
      Dim iStart As Integer

      x16 = in_string

      'make a key
      k1 = 92
      k2 = 39
      k3 = 186
      k4 = 123
      k5 = 242
      k6 = 50
      k7 = 165
      iStart = 29 'offset into the string

      'encryption
      length = Len(in_string)
      ' Strings of 28 characters or fewer have nothing past the protected prefix, so they come
      ' back unchanged.
      If length <= 28 Then
         encrypt_string_db = in_string
         Exit Function
      End If

      s = 1
      For i = iStart To length
         ' s cycles 1 to 7, so character 29 uses k1, character 35 uses k7 and character 36 wraps
         ' back to k1.
         key = Switch(s = 1, k1, s = 2, k2, s = 3, k3, s = 4, k4, s = 5, k5, s = 6, k6, s = 7, k7)
         temp = Asc(Mid(x16, i, 1))
         temp = temp Xor key
         Mid(x16, i, 1) = Chr(temp)
         s = s + 1
         If s > 7 Then s = 1
      Next

      encrypt_string_db = x16
   End Function

   ''' <summary>
   ''' Starts at character 15 with k1, which matches the (length - 15) Mod 7 indexing in DATFileType
   ''' and DumpUnsupportedFile. Their decoding therefore reverses what this function produces.
   ''' </summary>
   Function encrypt_string_org(ByRef in_string As String) As String

      Dim x16 As String
      Dim b As Byte
      Dim s As Short
      Dim i As Integer
      Dim key As Byte
      Dim k1, k2, k3, k4, k5, k6, k7 As Byte
      Dim temp As Byte
      Dim length As Integer
      Dim iStart As Integer
      ' Any runtime error, for example from converting a character, makes the function return the
      ' literal "Error" instead of a partial result.
      On Error GoTo es

      'make a key
      k1 = 92
      k2 = 39
      k3 = 186
      k4 = 123
      k5 = 242
      k6 = 50
      k7 = 165
      iStart = 15 'offset into the string

      'encryption
      length = Len(in_string)
      If length <= 14 Then
         encrypt_string_org = in_string
         Exit Function
      Else
         x16 = in_string
      End If

      s = 1
      For i = iStart To length
         key = Switch(s = 1, k1, s = 2, k2, s = 3, k3, s = 4, k4, s = 5, k5, s = 6, k6, s = 7, k7)
         temp = Asc(Mid(x16, i, 1))
         temp = temp Xor key
         Mid(x16, i, 1) = Chr(temp)
         s = s + 1
         If s > 7 Then s = 1
      Next

      encrypt_string_org = x16
      Exit Function
es:
      encrypt_string_org = "Error"
   End Function

   ''' <summary>
   ''' Returns "Unknown" for an empty file or one that does not start with a quote followed by G. It
   ''' returns "" when any step throws, such as a missing file. Otherwise it returns the text
   ''' between the first two quotes found at or after position 15 of the decoded header.
   ''' </summary>
   Public Function DATFileType(ByVal Filename As String) As String

      Dim buf As String, hldr As String
      Dim ff As Integer
      Dim temp As Byte
      Dim TypeStart As Long
      Dim TypeEnd As Long
      Dim k As Long
      Dim kindex As Integer
      Dim length As Long
      Dim Quote As Integer
      Dim keyBytes(6) As Byte
      Dim bSkip As Boolean
      Dim sLTNamed As Boolean
      Dim ktTemp() As String

      Try

         DATFileType = "Unknown"
         If FileLen(Filename) = 0 Then Exit Function

         keyBytes(0) = 92
         keyBytes(1) = 39
         keyBytes(2) = 186
         keyBytes(3) = 123
         keyBytes(4) = 242
         keyBytes(5) = 50
         keyBytes(6) = 165

         ff = FreeFile()
         FileOpen(ff, Filename, OpenMode.Binary)
         buf = Space(LOF(ff))
         FileGet(ff, buf)
         FileClose()

         ' Verify that the file starts with "G first
         If Left(buf, 2) <> Chr(34) & "G" Then
            Exit Function
         End If

         ' Decodes one character at a time and stops once four quote characters have been seen, so
         ' only the header is built. The leading quote in the first 14 plain characters counts
         ' toward the four.
         For length = 1 To Len(buf)
            temp = Asc(Mid(buf, length, 1))
            If length > 14 Then
               ' Position 15 uses keyBytes(0), position 21 uses keyBytes(6) and position 22 wraps
               ' to keyBytes(0).
               kindex = (length - 15) Mod 7
               temp = temp Xor keyBytes(kindex)
            End If
            hldr = hldr & Chr(temp)
            If temp = Asc(Chr(34)) Then Quote = Quote + 1
            If Quote = 4 Then Exit For
         Next

         ' Skip the part of the Filename that is TAG
         TypeStart = InStr(15, hldr, Chr(34))
         ' If no closing quote is found, TypeEnd is 0 and Mid gets a negative length. That throws,
         ' and the Catch turns it into "".
         TypeEnd = InStr(TypeStart + 1, hldr, Chr(34))

         DATFileType = Mid(hldr, TypeStart + 1, TypeEnd - TypeStart - 1)

      Catch ex As Exception

         DATFileType = ""

      End Try


   End Function

   ''' <summary>
   ''' Setting FileAttributes.Normal clears every attribute, including hidden and archive, not just
   ''' read-only. The sub then recurses into each subfolder, and On Error Resume Next lets errors
   ''' pass without stopping it.
   ''' </summary>
   Public Sub RemoveReadOnlyAttributes(ByVal folder As String)
      On Error Resume Next
      Dim file1 As String
      For Each file1 In My.Computer.FileSystem.GetFiles(folder)
         System.IO.File.SetAttributes(file1, FileAttributes.Normal)
      Next
      Dim folder1 As String
      For Each folder1 In My.Computer.FileSystem.GetDirectories(folder)
         RemoveReadOnlyAttributes(folder1)
      Next

   End Sub
   ''' <summary>
   ''' Uses the same check and decoding as DATFileType, but decodes the whole file rather than
   ''' stopping at the fourth quote. The input path is PathVar + FilenameVar. There is no error
   ''' handler, so a missing file or a malformed header raises to the caller.
   ''' </summary>
   Public Function DumpUnsupportedFile(ByVal OutFilename As String) As String

      Dim buf As String, hldr As String
      Dim ff As Integer
      Dim temp As Byte
      Dim TypeStart As Long
      Dim TypeEnd As Long
      Dim k As Long
      Dim kindex As Integer
      Dim length As Long
      Dim keyBytes(6) As Byte
      Dim bSkip As Boolean
      Dim sLTNamed As Boolean
      Dim ktTemp() As String
      Dim InFilename As String

      InFilename = PathVar + FilenameVar

      DumpUnsupportedFile = "Unknown"
      If FileLen(InFilename) = 0 Then Exit Function

      keyBytes(0) = 92
      keyBytes(1) = 39
      keyBytes(2) = 186
      keyBytes(3) = 123
      keyBytes(4) = 242
      keyBytes(5) = 50
      keyBytes(6) = 165

      ff = FreeFile()
      FileOpen(ff, InFilename, OpenMode.Binary)
      buf = Space(LOF(ff))
      FileGet(ff, buf)
      FileClose()

      ' Verify that the file starts with "G first
      If Left(buf, 2) <> Chr(34) & "G" Then
         Exit Function
      End If

      For length = 1 To Len(buf)
         temp = Asc(Mid(buf, length, 1))
         If length > 14 Then
            kindex = (length - 15) Mod 7
            temp = temp Xor keyBytes(kindex)
         End If
         hldr = hldr & Chr(temp)

      Next

      ' Skip the part of the Filename that is TAG
      TypeStart = InStr(15, hldr, Chr(34))
      TypeEnd = InStr(TypeStart + 1, hldr, Chr(34))

      DumpUnsupportedFile = Mid(hldr, TypeStart + 1, TypeEnd - TypeStart - 1)

      ' Opening for Output and closing at once creates or truncates the target. The binary write
      ' that follows then leaves none of an older, longer file's bytes behind.
      FileOpen(ff, OutFilename, OpenMode.Output)
      FileClose()
      FileOpen(ff, OutFilename, OpenMode.Binary)
      FilePut(ff, hldr)
      FileClose()

   End Function

   ''' <summary>
   ''' A FilenameVar containing Chr(0) is treated as a list of several files in the PathVar folder,
   ''' and anything else as one file. On Error Resume Next lets a failure on one file continue with
   ''' the next.
   ''' </summary>
   Public Sub FileOpenProc()

        On Error Resume Next

      Dim i, k As Short
      Dim Filename As String
      Dim DefaultFile As String
      DefaultFile = FilenameVar
      strpath = PathVar

      ' When the MDB option is checked, nothing is opened here.
      If frmConversion.DefInstance.optnMDBFiles.Checked Then Exit Sub

      Dim UserInputStr As String
      Dim resultstring As String
      Dim itemp2 As Short
      Dim ptr1 As Short
      Dim ptr2 As Short
      Dim Filename2 As String
      Dim searchPos As Integer

      ' The text after the first Chr(0) is the file list. For example, "x" & Chr(0) & "a.dat" &
      ' Chr(0) & "b.dat" gives k = 2 and Filename = "a.dat" & Chr(0) & "b.dat".
      k = InStr(DefaultFile, Chr(0))
      If k <> 0 Then
         MultiTraceON = 1
         ' The files are all in the folder of PathVar.
         Filename2 = strpath
         ptr1 = Len(DefaultFile) - k
         Filename = Right(DefaultFile, ptr1)
         i = 0
         searchPos = 1
         Do
            k = InStr(searchPos, Filename, Chr(0))
            searchPos = k + 1
         Loop Until k = 0
         ' user input elements=user input amount-1
         count = count - 1
         Do
            k = InStr(Filename, Chr(0))
            If k = 0 Then
               resultstring = Filename2 + Filename
               FilenameVar = Filename
            Else
               ' Each pass takes the name before the next Chr(0) and then cuts Filename to what
               ' follows it. In the example, k = 6 opens PathVar + "a.dat" and leaves "b.dat", and
               ' the next pass finds no Chr(0), opens PathVar + "b.dat" and ends the loop.
               resultstring = Filename2 + Left(Filename, k - 1)
               ptr1 = Len(Filename) - k
               FilenameVar = Mid(Filename, 1, k - 1)
               Filename = Mid(Filename, k + 1, Len(Filename) - k + 1)
            End If
            OpenFile(resultstring, Filename2, False)
            ' The conversion is skipped only when checkistrue is 1 after OpenFile.
            If checkistrue <> 1 Then
               frmConversion.DefInstance.OpenDattoSPA()
            End If
         Loop Until k = 0
        ' Stores the folder of the multi-file selection in the registry under the running
        ' assembly's name.
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", _
           "Last_Open_File_Dir$", Filename2)

      Else
         MultiTraceON = 0
         Filename = FilenameVar
         UserInputStr = Filename
         FilenameVar = UserInputStr
            ' With an empty FilenameVar there is nothing to open, so the sub ends without calling
            ' OpenFile.
            If DefaultFile <> "" Then
                OpenFile(DefaultFile, Filename, True)
                If checkistrue <> 1 Then
                    frmConversion.DefInstance.OpenDattoSPA()
                End If
            End If
        End If
10:
   End Sub
End Module
