' Utility routines for trace files. BaseFilename reduces a path to a bare file name.
' ExtractParameter finds a "Name:" entry in a block of trace text and returns its value up to the
' next carriage return, optionally scaled, rounded to a number of decimals and followed by a units
' suffix. FromSignalStandard turns a signal-standard name into a numeric code from 1 to 88 and
' passes any name it does not list to GetUnknown. The three functions share no state and can be
' called in any order.
Partial Module File_IO

    Public Function BaseFilename(ByVal s As String) As String
        ' InStrRev returns 0 when there is no backslash, so Mid then starts at 1 and keeps the
        ' whole string. For example, "C:\traces\run1.tr.dat" becomes "run1.tr.dat".
        s = Mid(s, InStrRev(s, "\") + 1)
        ' This cuts at the first dot, not the last, so "run1.tr.dat" becomes "run1". A name with
        ' no dot is left as it is.
        If InStr(s, ".") Then s = Left(s, InStr(s, ".") - 1)
        BaseFilename = s
    End Function

    Public Function ExtractParameter(ByVal TraceData As String, ByVal sPName As String, Optional ByVal Resolution As Integer = -1, Optional ByVal Multiplier As Double = 1.0, Optional ByVal Units As String = "") As String
        Dim iStart As Long, iEnd As Long
        Dim sTemp As String
        Dim dTemp As Double

        Try
            ' The search ignores case and takes the first match. That match can sit at the end of
            ' a longer name that shares the same suffix.
            iStart = InStr(1, TraceData, (sPName & ":"), vbTextCompare)

            If iStart > 0 Then
                ' The value starts just after the colon that follows the name. Any leading space
                ' is kept here and removed by Trim at the end.
                iStart = InStr(CInt(iStart + 1), TraceData, ":", CompareMethod.Text) + 1
                ' The value runs to the next carriage return. If there is none, iEnd is 0 and
                ' sTemp stays unset, so the result is just the trimmed units.
                iEnd = InStr(CInt(iStart), TraceData, vbCr, CompareMethod.Binary)
                If iEnd > iStart Then
                    sTemp = Mid(TraceData, CInt(iStart), CInt(iEnd - iStart))
                    If Multiplier <> 1 Then
                        ' Val reads only the leading numeric part of the text, so text that does
                        ' not start with a number scales from 0.
                        dTemp = Multiplier * Val(sTemp)
                        sTemp = Format(dTemp, "")
                    End If
                    ' The default Resolution of -1, and any value of 15 or more, skip rounding.
                    ' Any text the multiplier produced is still returned.
                    If Resolution >= 0 And Resolution < 15 Then
                        dTemp = Val(sTemp)
                        ' The first Resolution + 3 characters of the mask give Resolution decimal
                        ' places. For example, 3 gives "#0.000", so 2.5 becomes "2.500".
                        sTemp = Format(dTemp, Left("#0.000000000000000", Resolution + 3))  '( max resolution = 15 sig digits )
                        If Resolution = 9 Then
                            ' At nine decimals the digits are split into groups by spaces. For
                            ' example, "1.234567891" becomes "1.234 567891" and then "1.234 567
                            ' 891".
                            sTemp = Left(sTemp, Len(sTemp) - 6) & " " & Right(sTemp, 6)
                            sTemp = Left(sTemp, Len(sTemp) - 3) & " " & Right(sTemp, 3)
                        End If
                    End If

                End If
                ExtractParameter = Trim(sTemp & " " & Units)
            Else
                ' "- -" is returned when the parameter name is not in the text.
                ExtractParameter = "- -"
            End If
        Catch
            ' Any error raised while extracting or formatting also returns the "- -" placeholder.
            ExtractParameter = "- -"
        End Try
    End Function


    Public Function FromSignalStandard(ByVal SigStd As String) As Integer

        ' Codes run 1 to 88 in order.
        Select Case SigStd

            Case "AMPS/EIA 553" : Return 1
            Case "AMPS/EIA 553(A)" : Return 2
            Case "AMPS/EIA 553(B)" : Return 3

            Case "C-450(P)" : Return 4
            Case "C-450(SA)" : Return 5

            Case "CDMA China 1" : Return 6
            Case "CDMA China 1(A)" : Return 7
            Case "CDMA China 1(B)" : Return 8

            Case "CDMA China 2" : Return 9
            Case "CDMA China 2(A)" : Return 10
            Case "CDMA China 2(B)" : Return 11

            Case "CDMA Japan" : Return 12
            Case "CDMA Japan(A)" : Return 13
            Case "CDMA Japan(B)" : Return 14
            Case "CDMA Japan(C)" : Return 15

            Case "CDMA Korea PCS" : Return 16
            Case "CDMA US Cellular" : Return 17
            Case "CDMA US Cellular(A)" : Return 18
            Case "CDMA US Cellular(B)" : Return 19
            Case "CDMA US PCS" : Return 20

            Case "CDMA2000 Class0 Korea Cellular" : Return 21
            Case "CDMA2000 Class0 Korea Cellular(A)" : Return 22
            Case "CDMA2000 Class0 Korea Cellular(B)" : Return 23

            Case "CDMA2000 Class0 N.A. Cellular" : Return 24
            Case "CDMA2000 Class0 N.A. Cellular(A)" : Return 25
            Case "CDMA2000 Class0 N.A. Cellular(B)" : Return 26

            Case "CDMA2000 Class1 N.A. PCS" : Return 27

            Case "CDMA2000 Class2 (TACS Band)" : Return 28
            Case "CDMA2000 Class2 (TACS Band-A)" : Return 29
            Case "CDMA2000 Class2 (TACS Band-B)" : Return 30

            Case "CDMA2000 Class3 (JTACS Band)" : Return 31
            Case "CDMA2000 Class3 (JTACS Band-A)" : Return 32
            Case "CDMA2000 Class3 (JTACS Band-B)" : Return 33

            Case "CDMA2000 Class4 Korea PCS" : Return 34

            Case "CDMA2000 Class5 (NMT-450-20kHz)" : Return 35
            Case "CDMA2000 Class5 (NMT-450-20kHz-A)" : Return 36
            Case "CDMA2000 Class5 (NMT-450-20kHz-B)" : Return 37
            Case "CDMA2000 Class5 (NMT-450-25kHz)" : Return 38
            Case "CDMA2000 Class5 (NMT-450-25kHz-A)" : Return 39
            Case "CDMA2000 Class5 (NMT-450-25kHz-B)" : Return 40

            Case "CDMA2000 Class6 IMT-2000" : Return 41
            Case "CDMA2000 Class7 N.A. 700 MHz Cellular" : Return 42

            Case "Digital Multimedia Broadcasting" : Return 43

            Case "ETACS" : Return 44
            Case "ETACS(A)" : Return 45
            Case "ETACS(B)" : Return 46

            Case "GSM 1800" : Return 47
            Case "GSM 1900" : Return 48
            Case "GSM 900" : Return 49
            Case "GSM 900(A)" : Return 50
            Case "GSM 900(B)" : Return 51

            Case "JTACS" : Return 52
            Case "JTACS(A)" : Return 53
            Case "JTACS(B)" : Return 54
            Case "JTACS(C)" : Return 55

            Case "MATS-E" : Return 56

            Case "N-AMPS/IS-88L" : Return 57
            Case "N-AMPS/IS-88L(A)" : Return 58
            Case "N-AMPS/IS-88L(B)" : Return 59
            Case "N-AMPS/IS-88M" : Return 60
            Case "N-AMPS/IS-88M(A)" : Return 61
            Case "N-AMPS/IS-88M(B)" : Return 62
            Case "N-AMPS/IS-88U" : Return 63

            Case "NADC IS136 Cellular" : Return 64
            Case "NADC IS136 PCS" : Return 65

            Case "NMT-411-25kHz" : Return 66
            Case "NMT-450-20kHz" : Return 67
            Case "NMT-450-25kHz" : Return 68
            Case "NMT-470-20kHz" : Return 69
            Case "NMT-900" : Return 70
            Case "NMT-900(Offset)" : Return 71

            Case "NTACS" : Return 72
            Case "NTACS(A)" : Return 73
            Case "NTACS(B)" : Return 74
            Case "NTACS(C)" : Return 75

            Case "PDC 800 Analog" : Return 76
            Case "PDC 1500 (JDC)" : Return 77
            Case "PHS" : Return 78

            Case "SMR 800-12.5kHz" : Return 79
            Case "SMR 800-25kHz" : Return 80
            Case "SMR 1500" : Return 81

            Case "TACS" : Return 82

            Case "UMTS/WCDMA/3G" : Return 83
            Case "UMTS/WCDMA/3G Region 2" : Return 84

            Case "802.11b" : Return 85
            Case "802.11 FH" : Return 86
            Case "802.11 DS" : Return 87
            Case "802.11g" : Return 88

            Case Else
                ' Names not listed above are passed to GetUnknown, and its result is returned
                ' unchanged.
                Return GetUnknown(SigStd)

        End Select
    End Function


End Module
