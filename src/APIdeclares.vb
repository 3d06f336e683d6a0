' Declares the ANSI SendMessage Win32 call and a list-box message constant, plus a string helper
' that returns its input as given on error.
Option Strict Off
Option Explicit On
Module APIdeclares
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal HWND As Integer, ByVal wMsg As Integer, ByVal wParam As Short, ByVal lParam As Integer) As Integer
    Public Const LB_SETHORIZONTALEXTENT As Short = &H194S

    Public Function ConvToDBCS(ByRef in_string As String) As String
        On Error GoTo L0
        If Len("Hello") = 10 Then
            ConvToDBCS = Trim(StrConv(in_string, VbStrConv.None))
            Exit Function
        End If
        ConvToDBCS = in_string
        Exit Function
' Any runtime error in the function lands here and returns the input string untouched.
L0:
        ConvToDBCS = in_string
    End Function

End Module
