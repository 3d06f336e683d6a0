Option Strict Off
Option Explicit On

Module SerialComm
    Public tempacp11(20) As String
    Dim trace_header() As SiteTypes.SiteMasterDataType

    Dim saLoc As SiteTypes.SM6_SA_TraceDataLoc

    Public Function SelallTextlen(ByRef txt As System.Windows.Forms.TextBox) As Object
        ' This sets only the length, so the whole text is selected only when SelectionStart is
        ' already 0.
        txt.SelectionLength = Len(txt.Text)
    End Function
    Public Function ConvertDoubleToFour(ByRef Value As Double) As String
        'the function returns a four byte string representing the unsigned
        'integer in Value.  if Value is greater than the maximum allowed
        'by four bytes, the function returns 0 in all four bytes.
        'Borland stores the lsb in the lowest memory location, therefore
        'the MSB of 'Value' is converted first, and returned as the lowest
        'order element of the four byte return.

        Dim strTemp As String

        On Error GoTo errorhandler

        strTemp = (Chr(0)) & (Chr(0)) & (Chr(0)) & (Chr(0))
        ' The zero string is set first, so values of 4294967296 or more come back as four zero
        ' bytes.
        ConvertDoubleToFour = strTemp
        If Value < 4294967296.0# Then

            ' The first character gets the most significant byte, so 305419896 becomes characters
            ' 18, 52, 86, 120.
            strTemp = (Mid(strTemp, 1, 0)) & (Chr(Int(Value / 16777216.0#))) & (Mid(strTemp, 2))
            ' The byte just written is read back, so the amount subtracted always matches the
            ' stored digit. Because Value is ByRef, the caller's variable is left holding the
            ' remainder.
            Value = Value - 16777216.0# * Asc(Mid(strTemp, 1, 1))

            strTemp = (Mid(strTemp, 1, 1)) & (Chr(Int(Value / 65536.0#))) & (Mid(strTemp, 3))
            Value = Value - 65536.0# * Asc(Mid(strTemp, 2, 1))


            strTemp = (Mid(strTemp, 1, 2)) & (Chr(Int(Value / 256.0#))) & (Mid(strTemp, 4))
            Value = Value - 256.0# * Asc(Mid(strTemp, 3, 1))


            strTemp = (Mid(strTemp, 1, 3)) & (Chr(Int(Value)))
        End If




        ConvertDoubleToFour = strTemp
        Exit Function


ErrorHandler: 'if error occurs just exit - error string already initialized
        ConvertDoubleToFour = Chr(0) & Chr(0) & Chr(0) & Chr(0)

    End Function


    Public Function ConvertDoubleToFourSigned(ByRef Value As Double) As String

        'the function returns a four byte string representing the signed
        'integer in Value.  if Value is greater than the maximum allowed
        'by four bytes, the function returns 0 in all four bytes.
        'Borland stores the lsb in the lowest memory location, therefore
        'the MSB of 'Value' is converted first, and returned as the lowest
        'order element of the four byte return.

        Dim strTemp As String

        On Error GoTo errorhandler

        strTemp = (Chr(0)) & (Chr(0)) & (Chr(0)) & (Chr(0))
        ConvertDoubleToFourSigned = strTemp
        If Value < 0 Then
            ' Negative values are stored as two's complement, so -1 becomes 4294967295 and the
            ' result is four characters of 255.
            Value = Value + 4294967296.0#
        End If
        If Value < 4294967296.0# Then

            strTemp = (Mid(strTemp, 1, 0)) & (Chr(Int(Value / 16777216.0#))) & (Mid(strTemp, 2))
            Value = Value - 16777216.0# * Asc(Mid(strTemp, 1, 1))


            strTemp = (Mid(strTemp, 1, 1)) & (Chr(Int(Value / 65536.0#))) & (Mid(strTemp, 3))
            Value = Value - 65536.0# * Asc(Mid(strTemp, 2, 1))


            strTemp = (Mid(strTemp, 1, 2)) & (Chr(Int(Value / 256.0#))) & (Mid(strTemp, 4))
            Value = Value - 256.0# * Asc(Mid(strTemp, 3, 1))


            strTemp = (Mid(strTemp, 1, 3)) & (Chr(Int(Value)))
        End If

        ConvertDoubleToFourSigned = strTemp
        Exit Function


ErrorHandler: 'if error occurs just exit - error string already initialized
        ConvertDoubleToFourSigned = Chr(0) & Chr(0) & Chr(0) & Chr(0)
    End Function


    Public Function ConvertDoubleTotwo(ByRef Value As Double) As String

        'the function returns a two byte string representing the unsigned
        'integer in Value.  if Value is greater than the maximum allowed
        'by two bytes, the function returns 0 in both two bytes.
        'Borland stores the lsb in the lowest memory location, therefore
        'the MSB of 'Value' is converted first, and returned as the lowest
        'order element of the two byte return.

        Dim strTemp As String

        On Error GoTo errorhandler

        strTemp = (Chr(0)) & (Chr(0))
        ConvertDoubleTotwo = strTemp
        If Value < 65536.0# Then

            strTemp = (Mid(strTemp, 1, 0)) & (Chr(Int(Value / 256.0#))) & (Mid(strTemp, 2))
            Value = Value - 256.0# * Asc(Mid(strTemp, 1, 1))


            strTemp = (Mid(strTemp, 1, 1)) & (Chr(Int(Value)))
        End If

        ConvertDoubleTotwo = strTemp
        Exit Function


ErrorHandler: 'if error occurs just exit - error string already initialized
        ConvertDoubleTotwo = (Chr(0)) & (Chr(0))
    End Function

    Public Function Delay(ByRef MilliSec As Short) As Object
        'Delay MilliSec  'wait MilliSec/1000 seconds

        Dim t As Integer

        ' The wait is a busy loop. DoEvents keeps the form responsive, but it can also run other
        ' event handlers before the delay ends.
        t = GetTickCount() + MilliSec
        Do While GetTickCount() < t
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Function

    Public Function ConvertDoubleTotwoSegmentline(ByRef Value As Double) As String

        Dim strTemp As String

        On Error GoTo errorhandler

        strTemp = Chr(0) & Chr(0)
        ConvertDoubleTotwoSegmentline = strTemp
        If Value < 65536.0# Then

            strTemp = (Mid(strTemp, 1, 0)) & (Chr(Int(Value / 256.0#))) & (Mid(strTemp, 2))
            ' This uses Int(Value / 256) directly instead of reading the byte back. For example,
            ' 4660 gives characters 18 and 52.
            Value = Value - 256.0# * Int(Value / 256.0#)


            strTemp = (Mid(strTemp, 1, 1)) & (Chr(Int(Value)))
        End If

        ConvertDoubleTotwoSegmentline = strTemp
        Exit Function


ErrorHandler: 'if error occurs just exit - error string already initialized
        ConvertDoubleTotwoSegmentline = (Chr(0)) & (Chr(0))
    End Function

    Public Function Long_To_String(ByRef In_val As Integer) As String
        'In_val is a four byte long data type
        'Long_To_String returns a 4 bytes string

        Dim Out_str As String
        Dim u As Short

        On Error GoTo errorhandler
        Out_str = ""
        ' The mask -16777216 is &HFF000000, and the others pick out one byte each. So 305419896
        ' gives characters 18, 52, 86, 120. And 255 keeps the top byte of a negative value in 0-255.
        u = (In_val And -16777216) \ 16777216 And 255

        Out_str = Out_str & Chr(u)

        u = (In_val And 16711680) \ 65536
        Out_str = Out_str & Chr(u)

        u = (In_val And 65280) \ 256
        Out_str = Out_str & Chr(u)

        u = In_val And 255
        Out_str = Out_str & Chr(u)

        Long_To_String = Out_str
        Exit Function
ErrorHandler:
        Long_To_String = Chr(0) & Chr(0) & Chr(0) & Chr(0)
        Exit Function
    End Function

    Public Function ConvertFourSignedBytesToNumber(ByRef theBytes As String) As Single

        On Error GoTo ErrorHandler

        Dim hiByte, midByte, midloByte, loByte As Double
        Dim differnct, number, unsigntosign As Double

        hiByte = Asc(Mid(theBytes, 1, 1))
        midloByte = Asc(Mid(theBytes, 2, 1))

        midByte = Asc(Mid(theBytes, 3, 1))
        loByte = Asc(Mid(theBytes, 4, 1))

        If (hiByte And 128) > 0 Then
            differnct = 4294967296.0#
        Else
            differnct = 0
        End If
        ' The second character carries weight 65536 and the third 256, so the order is most
        ' significant first.
        number = loByte + (256 * midByte) + (65536 * midloByte) + (16777216 * hiByte)
        ' The sum is exact in Double. The Single result holds whole numbers exactly only up to
        ' 16777216, so larger readings are rounded.
        ConvertFourSignedBytesToNumber = number - differnct
        Exit Function

ErrorHandler:
        ' A string shorter than four characters makes Mid return an empty string and Asc raise an
        ' error, which lands here. The value 65535 can also be a real reading.
        ConvertFourSignedBytesToNumber = 65535
        Exit Function
        Resume

    End Function

    Public Function ConvertFourUnsignedBytesToNumber(ByRef theBytes As String) As Double
        'function to convert first four bytes of a string to an unsigned integer

        Dim hiByte, midByte, midloByte, loByte, number As Double

        On Error GoTo ErrorHandler

        hiByte = Asc(Mid(theBytes, 1, 1))
        midloByte = Asc(Mid(theBytes, 2, 1))
        midByte = Asc(Mid(theBytes, 3, 1))
        loByte = Asc(Mid(theBytes, 4, 1))
        number = loByte + (256 * midByte) + (65536 * midloByte) + (16777216 * hiByte)
        ConvertFourUnsignedBytesToNumber = number
        Exit Function

ErrorHandler:
        ConvertFourUnsignedBytesToNumber = 65535
        Exit Function
        Resume

    End Function

    Public Function ConvertFourUnsignedBytesToNumber_Reversed(ByRef theBytes As String) As Double
        'function to convert first four bytes of a string to an unsigned integer

        Dim hiByte, midByte, midloByte, loByte, number As Double

        On Error GoTo ErrorHandler
        ' The first character is the least significant here, so characters 120, 86, 52, 18 give
        ' 305419896.
        loByte = Asc(Mid(theBytes, 1, 1))
        midByte = Asc(Mid(theBytes, 2, 1))
        midloByte = Asc(Mid(theBytes, 3, 1))
        hiByte = Asc(Mid(theBytes, 4, 1))

        number = loByte + (256 * midByte) + (65536 * midloByte) + (16777216 * hiByte)
        ConvertFourUnsignedBytesToNumber_Reversed = number
        Exit Function

ErrorHandler:
        ConvertFourUnsignedBytesToNumber_Reversed = 65535
        Exit Function
        Resume

    End Function

    Public Function ConvertOneByteToNumber(ByRef thebyte As String) As Single
        'function to convert a string into byte

        On Error GoTo ErrorHandler

        ' Asc of an empty string raises an error, which returns 0.
        ConvertOneByteToNumber = Asc(thebyte)
        Exit Function

ErrorHandler:
        ConvertOneByteToNumber = 0
        Exit Function
        Resume

    End Function

    Public Function ConvertTwoSignedBytesToNumber(ByRef theBytes As String) As Single
        'function to convert first two bytes of a string into a signed integer
        'this function is used for setpoint

        Dim hiByte As Single
        Dim loByte As Single
        Dim differnce As Single
        Dim signeddata As Single

        On Error GoTo ErrorHandler

        hiByte = Asc(Mid(theBytes, 1, 1))
        loByte = Asc(Mid(theBytes, 2, 1))

        ' The high bit marks a negative value, so 255, 254 gives 65534 - 65536 = -2.
        If (hiByte And 128) > 0 Then
            differnce = 65536
        Else
            differnce = 0
        End If

        signeddata = (hiByte * 256 + loByte - differnce)

        ConvertTwoSignedBytesToNumber = signeddata
        Exit Function

ErrorHandler:
        ConvertTwoSignedBytesToNumber = 65535
        Exit Function
        Resume

    End Function


    Public Function ConvertTwoUnsignedBytesToNumber(ByRef theBytes As String) As Single
        'function to convert first two bytes of a string to unsigned integer
        Dim hiByte As Single
        Dim loByte As Single
        Dim UnsignedData As Single

        On Error GoTo ErrorHandler

        hiByte = Asc(Mid(theBytes, 1, 1))
        loByte = Asc(Mid(theBytes, 2, 1))

        ' For example, characters 1 and 44 give 300.
        UnsignedData = hiByte * 256 + loByte

        ConvertTwoUnsignedBytesToNumber = UnsignedData

        Exit Function

ErrorHandler:
        ConvertTwoUnsignedBytesToNumber = 65535
        Exit Function
        Resume

    End Function


    Public Function String_To_Long(ByRef In_str As String) As Integer
        'In_str is a 4 bytes string
        'String_To_Long returns the long integer with these bytes, the first the highest

        On Error GoTo errorhandler
        Dim Byte_1 As Integer
        Dim Byte_2 As Integer
        Dim Byte_3 As Integer
        Dim Byte_4 As Integer

        ' In_str is ByRef, so the caller's string is cut to its first four characters.
        In_str = Microsoft.VisualBasic.Left(In_str, 4)
        Byte_1 = Asc(Mid(In_str, 1, 1))
        Byte_2 = Asc(Mid(In_str, 2, 1))
        Byte_3 = Asc(Mid(In_str, 3, 1))
        Byte_4 = Asc(Mid(In_str, 4, 1))
        ' The shift puts the first byte in the sign bit without overflow, so 255 gives a negative
        ' value as Long_To_String writes it.
        String_To_Long = (Byte_1 << 24) Or (Byte_2 * 65536 + Byte_3 * 256 + Byte_4)

        Exit Function

ErrorHandler:
        String_To_Long = 0

    End Function

End Module
