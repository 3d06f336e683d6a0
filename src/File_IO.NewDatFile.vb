Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module File_IO

    ' Read_New_DAT_File's results, as Parse_DAT_String returns them: 1 on success, 2 for a version
    ' below 2.0 (OpenFile then hands the file to Read_DAT_File) and 12 on error.
    Public Const HDR_DAT_READ_SUCCESS As Short = 1
    Public Const HDR_DAT_READ_CANCELLED As Short = 2
    Public Const HDR_DAT_READ_ERR As Short = 12

    Public Function Read_New_DAT_File(ByRef Filename As String) As Short

        On Error GoTo ErrHandler

        Dim temp_array() As Byte
        Dim temp_string As String
        Dim Counter As Integer
        Dim in_char_array() As Char
        Dim Resultcode As Short
        Dim in_filenum As Short

        in_filenum = FreeFile()
        FileOpen(in_filenum, Filename, OpenMode.Binary)

        If LOF(in_filenum) = 0 Then
            ' Added notice to user
            MsgBox("Can't open file: " & Filename)
            Read_New_DAT_File = HDR_DAT_READ_ERR
            FileClose(in_filenum)
            Exit Function
        End If

        ReDim temp_array(LOF(in_filenum) - 1)

        For Counter = 0 To LOF(in_filenum) - 1
            FileGet(in_filenum, temp_array(Counter), -1)
        Next Counter

        temp_array = encrypt_string2(temp_array)

        in_char_array = System.Text.Encoding.ASCII.GetChars(temp_array)
        temp_string = New String(in_char_array)

        temp_string = ConvToDBCS(temp_string)
        FileClose(in_filenum)

        Resultcode = Parse_DAT_String(temp_string)
        If Resultcode = HDR_DAT_READ_CANCELLED Then
            Read_New_DAT_File = HDR_DAT_READ_CANCELLED

            Exit Function
        ElseIf Resultcode <> HDR_DAT_READ_SUCCESS Then
            GoTo ErrHandler
        Else
            Read_New_DAT_File = HDR_DAT_READ_SUCCESS
        End If

        FileClose(in_filenum)

        Exit Function

ErrHandler:
        On Error Resume Next
        Read_New_DAT_File = HDR_DAT_READ_ERR
        FileClose(in_filenum)
        Exit Function

    End Function

    Public Sub ParseFileLine(ByRef temp As String, ByRef v1 As Single, ByRef v2 As Single)

        ' Returns -1 if line is not in recognized format

        On Error GoTo ErrHandler

        Dim index As Short
        Dim readString1 As String
        Dim readString2 As String

        index = InStr(temp, ",")
        If index <> 0 Then
            readString1 = Left(temp, index - 1)
            readString2 = Right(temp, Len(temp) - index)
            v1 = Val(readString1)
            v2 = Val(readString2)
            Exit Sub
        Else
            v1 = Val(temp)
            v2 = 0
            Exit Sub
        End If


ErrHandler:
        v1 = (v2 = 0)
        Exit Sub

    End Sub

    ' Takes string and breaks it into fields based on comma delimiter.
    Public Sub BreakLineIntoFields(ByRef breakLine As String, ByRef delim As String, ByRef FieldList() As String, ByRef numFields As Short)

        ' Takes first field from line and create entry in FieldList.
        ' Then searches for next delimiter, and repeats.

        On Error GoTo ErrHandler

        Dim remainingField As String
        Dim index As Short

        If breakLine = "" Then Exit Sub

        remainingField = breakLine
        numFields = 0

        Do
            index = InStr(remainingField, delim)
            If index > 0 Then
                FieldList(numFields + 1) = Left((remainingField), index - 1)
                numFields = numFields + 1
                remainingField = Trim(Right(remainingField, Len(remainingField) - index))
            Else
                FieldList(numFields + 1) = remainingField
                numFields = numFields + 1
                Exit Do
            End If
        Loop

ExitHandler:
        Exit Sub

ErrHandler:
        Resume ExitHandler

    End Sub

    Private Function DecodeSpecialChar(ByRef InputText As String) As String
        ' Replaces special characters with what they should be

        On Error GoTo ErrHandler

        Dim i As Short
        Dim CurrChar As String

        DecodeSpecialChar = InputText

        For i = 1 To Len(DecodeSpecialChar)
            CurrChar = Mid(DecodeSpecialChar, i, 1)
            If CurrChar = VB.Chr(178) Then
                Mid(DecodeSpecialChar, i, 1) = Chr(34)
            ElseIf CurrChar = VB.Chr(179) Then
                Mid(DecodeSpecialChar, i, 1) = ","
            ElseIf CurrChar = VB.Chr(149) Then
                Mid(DecodeSpecialChar, i, 1) = "2"
            End If
        Next i

        Exit Function

ErrHandler:
        DecodeSpecialChar = InputText
        Exit Function
    End Function

    Public Function encrypt_string(ByRef in_string As String) As String
        Dim temp_char, offset_value As Byte
        Dim i, str_len As Integer
        Dim safe_string As String = in_string
        ' use only values driven from module 7 arithmetic
        Dim offset_value0 As Byte = &H5C
        Dim offset_value1 As Byte = &H27
        Dim offset_value2 As Byte = &HBA
        Dim offset_value3 As Byte = &H7B
        Dim offset_value4 As Byte = &HF2
        Dim offset_value5 As Byte = &H32
        Dim offset_value6 As Byte = &HA5

        Dim start_value As Integer = 15
        Dim key_index As Short

        ' Get length of in_string
        str_len = Len(in_string)

        ' Verify that string is long enough.
        If (str_len <= 14) Then
            Return in_string
        End If

        ' Program starts by checking each value with the offset values

        ' Program checks an in_value

        key_index = 1
        For i = start_value To str_len
            offset_value = Switch(key_index = 1, offset_value0, _
                    key_index = 2, offset_value1, _
                    key_index = 3, offset_value2, _
                    key_index = 4, offset_value3, _
                    key_index = 5, offset_value4, _
                    key_index = 6, offset_value5, _
                    key_index = 7, offset_value6)

            temp_char = Asc(Mid(safe_string, i, 1))

            ' Does an xor function with the current offset value
            temp_char = temp_char Xor offset_value

            Mid(safe_string, i, 1) = Chr(temp_char)

            key_index += 1
            If key_index > 7 Then key_index = 1
        Next i

        encrypt_string = safe_string

    End Function

    Public Function encrypt_string2(ByRef in_string() As Byte) As Byte()
        Dim temp_char, offset_value As Byte
        Dim i, str_len As Integer
        Dim safe_string() As Byte = in_string
        ' use only values driven from module 7 arithmetic
        Dim offset_value0 As Byte = &H5C
        Dim offset_value1 As Byte = &H27
        Dim offset_value2 As Byte = &HBA
        Dim offset_value3 As Byte = &H7B
        Dim offset_value4 As Byte = &HF2
        Dim offset_value5 As Byte = &H32
        Dim offset_value6 As Byte = &HA5

        Dim start_value As Integer = 14
        Dim key_index As Short

        ' Get length of in_string
        str_len = in_string.Length

        ' Verify that string is long enough.
        If (str_len <= 14) Then
            Return in_string
        End If

        ' Program starts by checking each value with the offset values

        ' Program checks an in_value

        key_index = 1
        For i = start_value To str_len - 1
            offset_value = Switch(key_index = 1, offset_value0, _
                    key_index = 2, offset_value1, _
                    key_index = 3, offset_value2, _
                    key_index = 4, offset_value3, _
                    key_index = 5, offset_value4, _
                    key_index = 6, offset_value5, _
                    key_index = 7, offset_value6)

            temp_char = Val(safe_string(i))

            ' Does an xor function with the current offset value
            temp_char = temp_char Xor offset_value

            safe_string(i) = temp_char

            key_index += 1

            If key_index > 7 Then key_index = 1

        Next i

        Return safe_string

    End Function

End Module
