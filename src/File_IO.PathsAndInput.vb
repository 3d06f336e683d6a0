Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module File_IO

	''' <summary>
	''' Position of the CrLf that ended the last line SInput read. It is module state kept between
	''' calls, so only one buffer can be walked at a time.
	''' </summary>
	Private line_end_pointer As Integer

	''' <summary>
	''' The last dot wins, so "a.b.dxf" becomes "a.b". With no dot, or a dot only in the first
	''' position, the input comes back unchanged. Empty input returns Nothing.
	''' </summary>
	Public Function ExtractFileTitleWithoutExtFromFileTitle(ByRef InFileTitle As String) As String
		'This function returns a file title chopped off before the dot (".") character
		'Example: "Untitled1234.dxf" becomes "Untitled1234"

		On Error GoTo ErrHandler

		Dim i As Short
		Dim FileTitleLen As Short

		FileTitleLen = Len((InFileTitle))

		If FileTitleLen = 0 Then
			Exit Function
		End If

		For i = FileTitleLen To 1 Step -1
			If VB.Mid((InFileTitle), i, 1) = "." Then Exit For
		Next i

		' When no dot is found the loop leaves i at 0, so control falls through to ErrHandler,
		' which returns the input.
		If i > 1 Then
			ExtractFileTitleWithoutExtFromFileTitle = VB.Left((InFileTitle), i - 1)
			Exit Function
		End If

ErrHandler:
		ExtractFileTitleWithoutExtFromFileTitle = InFileTitle
	End Function

    ''' <summary>
    ''' With no backslash, or only one in the first position, the input is returned unchanged and
    ''' nothing is saved. A trailing backslash gives an empty title.
    ''' </summary>
    Public Function ExtractFileTitleFromFilename(ByRef infilename As String) As String

        'This function extracts the file name from a file path
        'Example: "c:\trace\test.dxf" becomes "test.dxf"

        On Error GoTo ErrHandler

        Dim i As Short, infilenameLen As Short

        infilenameLen = Len((infilename))

        If infilenameLen = 0 Then
            Exit Function
        End If

        For i = infilenameLen To 1 Step -1
            If VB.Mid((infilename), i, 1) = "\" Then Exit For
        Next i

        If i > 1 Then
            ' For "c:\trace\test.dxf", a length of 16 and the last backslash at 9 give the
            ' rightmost 7 characters. The registry value stored below is the whole infilename
            ' argument, under a section named after this assembly.
            ExtractFileTitleFromFilename = VB.Right((infilename), CShort(infilenameLen - i))
            ' Save the file path w/o the file title for later using "File Open"
            SaveSetting(Reflection.Assembly.GetExecutingAssembly().GetName.Name, "Settings", "Last_Open_File_Dir$", infilename)
            Exit Function
        End If

ErrHandler:
        ExtractFileTitleFromFilename = infilename
    End Function

    ''' <summary>
    ''' Returns the folder with its trailing backslash, so "c:\trace\test.dxf" gives "c:\trace\".
    ''' Without a usable backslash it gives "". Empty input gives Nothing.
    ''' </summary>
    Public Function ExtractPathFromFilename(ByRef infilename As String) As String

        On Error GoTo ErrHandler ' Turn on error handling.

        Dim i As Short, infilenameLen As Short

        infilenameLen = Len((infilename))

        If infilenameLen = 0 Then Exit Function ' Nothing to process.

        For i = infilenameLen To 1 Step -1
            If VB.Mid((infilename), i, 1) = "\" Then Exit For ' Get position of backslash character.
        Next i

        If i > 1 Then
            ExtractPathFromFilename = VB.Left((infilename), i) ' Get everything up to and including the backslash character.
            Exit Function
        End If

ErrHandler: ' Get here when an error occurs.
        ExtractPathFromFilename = ""
    End Function

    ''' <summary>
    ''' Parameters count only up to the first one that is Nothing, so they must be passed without
    ''' gaps. A String variable holding Nothing counts as absent. Each target is converted by the
    ''' type of the value it currently holds. Errors such as Short overflow reach the caller, since
    ''' there is no error handler.
    ''' </summary>
    Public Sub SInput(ByRef the_string As String, ByRef param_1 As Object, Optional ByRef param_2 As Object = Nothing, Optional ByRef param_3 As Object = Nothing, Optional ByRef param_4 As Object = Nothing, Optional ByRef param_5 As Object = Nothing, Optional ByRef param_6 As Object = Nothing, Optional ByRef reset_pointer As Boolean = False)

        ' This is a function for parsing comma-delimited files.  Pass the file string buffer to "the_string" with
        ' references to one to six variables to extract data into.  When reading the next line in the file for
        ' subsequent calls to "SInput", do not pass the next line to the_string.  Instead, pass the whole file
        ' to the_string.  The pointer to the end of the previously read line is kept in
        ' line_end_pointer.

        Dim lf_pointer_int As Integer, i_int As Short, param_count As Short
        Dim temp As String
        Dim start_pointer As Short, end_pointer As Short, length_pointer As Short, stop_pointer As Short
        Dim comma_string As String
        Dim temp_string_array(6) As String, param_array(6) As Object
        Dim line_length As Integer

        If reset_pointer Then
            line_end_pointer = 1
            crlf_length = VB.Len(VB.vbCrLf)
        End If
        comma_string = ","

        ' Searching from line_end_pointer + 1 skips the CrLf that ended the previous line. For "1,2"
        ' CrLf "3,4" CrLf, the reset call reads "1,2" and leaves line_end_pointer at 4. The next call
        ' reads from 6 for 5 - 2 characters, giving "3,4".
        lf_pointer_int = InStr(line_end_pointer + 1, the_string, VB.vbCrLf) ' Find the line feed after the initial line feed in the buffer.

        ' With no further CrLf, the rest of the buffer after the last line break is the final
        ' line.
        If (lf_pointer_int = 1) Or (lf_pointer_int = 0) Then ' Either way the last line in the file was reached.
            line_length = Len(the_string) - (line_end_pointer + 1)
            If line_length < 0 Then line_length = 0
            ' A reset call starts at the buffer's first character, as below.
            If reset_pointer Then
                temp = Mid(the_string, line_end_pointer)
            Else
                temp = Mid(the_string, line_end_pointer + crlf_length, line_length)
            End If
        Else
            line_length = lf_pointer_int - line_end_pointer ' the length of the next line
            If line_length > 1 Or reset_pointer Then
                If reset_pointer Then
                    temp = Mid(the_string, line_end_pointer, line_length) ' Get the new line from the file buffer.
                Else
                    temp = Mid(the_string, line_end_pointer + crlf_length, line_length - crlf_length)
                End If
            Else
                temp = ""
            End If
        End If

        line_end_pointer = lf_pointer_int

        param_count = 6 ' Note:  Why more than 6 parameters is not allowed.

        If IsNothing(param_6) Then
            param_count = 5
        Else
            param_array(6) = param_6
        End If
        If IsNothing(param_5) Then
            param_count = 4
        Else
            param_array(5) = param_5
        End If
        If IsNothing(param_4) Then
            param_count = 3
        Else
            param_array(4) = param_4
        End If
        If IsNothing(param_3) Then
            param_count = 2
        Else
            param_array(3) = param_3
        End If
        If IsNothing(param_2) Then
            param_count = 1
        Else
            param_array(2) = param_2
        End If

        param_array(1) = param_1
        start_pointer = 1
        length_pointer = Len(temp)
        end_pointer = 1
        i_int = 1
        ' Every comma splits a field, quoted or not. Fields past param_count are ignored, and
        ' targets beyond the last field get no text.
        Do

            'Find the positions of the commas in the line

            stop_pointer = InStr(end_pointer, temp, comma_string)
            If stop_pointer Then
                temp_string_array(i_int) = Mid(temp, end_pointer, stop_pointer - end_pointer)
            Else ' This is the last "number".
                temp_string_array(i_int) = VB.Right((temp), Len(temp) - (end_pointer - 1))
            End If
            end_pointer = stop_pointer + 1
            i_int = i_int + 1
        Loop Until (stop_pointer = 0) Or (i_int > param_count)

        ' Convert each "number" into the correct type of data.
        For i_int = 1 To param_count
            Select Case VarType((param_array(i_int)))
                Case 0, 1 ' vbEmpty, vbNull.
                    param_array(i_int) = param_array(i_int)
                Case 2 ' VbInteger
                    ' Val reads the leading number and ignores what follows, so "12abc" gives 12.
                    ' Values outside the Short range throw.
                    temp_string_array(i_int) = CStr(VB.Val((temp_string_array(i_int))))
                    param_array(i_int) = CShort(temp_string_array(i_int))
                Case 3 ' VbLong
                    temp_string_array(i_int) = CStr(VB.Val(temp_string_array(i_int)))
                    param_array(i_int) = CInt(temp_string_array(i_int))
                Case 4 ' VbSingle
                    ' The target receives the text of the number, so " 1.50" becomes "1.5".
                    temp_string_array(i_int) = CStr(VB.Val(temp_string_array(i_int)))
                    If temp_string_array(i_int) <> "" Then
                        param_array(i_int) = temp_string_array(i_int)
                    Else
                        param_array(i_int) = VB.Val(temp_string_array(i_int))
                    End If
                Case 5 ' VbDouble
                    temp_string_array(i_int) = CStr(VB.Val(temp_string_array(i_int)))
                    If temp_string_array(i_int) <> "" Then
                        param_array(i_int) = temp_string_array(i_int)
                    Else
                        param_array(i_int) = VB.Val(temp_string_array(i_int))
                    End If
                Case 8 ' VbString
                    temp = temp_string_array(i_int)
                    ' Strings are taken to be quoted: the first and last characters are dropped
                    ' whatever they are, so an unquoted abc becomes "b". A field of two characters
                    ' or fewer is kept as it is, unless it is two quotes.
                    If Len(temp) >= 3 Then
                        param_array(i_int) = Mid(temp, 2, Len(temp) - 2)
                    ElseIf temp = """""" Then
                        param_array(i_int) = ""
                    Else
                        param_array(i_int) = temp
                    End If
                Case 11 ' VbBoolean
                    ' Only the second character is checked, which matches fields written as #TRUE#
                    ' or #FALSE#. Anything else is read as a number, with nonzero meaning True.
                    If (Mid(temp_string_array(i_int), 2, 1) = "T") Then
                        param_array(i_int) = True
                    ElseIf (Mid(temp_string_array(i_int), 2, 1) = "F") Then
                        param_array(i_int) = False
                    Else
                        temp_string_array(i_int) = CStr(VB.Val(temp_string_array(i_int)))
                        param_array(i_int) = CBool(temp_string_array(i_int))
                    End If
                Case Else
                    param_array(i_int) = param_array(i_int)
            End Select
        Next i_int

        ' Only set the parameters to array if their counterpart is present 
        If Not IsNothing(param_6) Then
            ' Absent parameters are skipped, so omitted optionals are never assigned.
            param_6 = param_array(6)
        End If
        If Not IsNothing(param_5) Then
            param_5 = param_array(5)
        End If
        If Not IsNothing(param_4) Then
            param_4 = param_array(4)
        End If
        If Not IsNothing(param_3) Then
            param_3 = param_array(3)
        End If
        If Not IsNothing(param_2) Then
            param_2 = param_array(2)
        End If
        If Not IsNothing(param_1) Then
            param_1 = param_array(1)
        End If
    End Sub
End Module
