' Stand-in for the checksum library (namespace Checksum) that modPlots calls, which can't be had
' here. The checksum is an HMAC-SHA256 of the file's text, keyed by key, taken with the 10
' characters after CHECKSUM= zeroed, and written there as 10 hexadecimal digits.
Namespace Checksum
    Public Class Tools
        Private Const Marker As String = "CHECKSUM="
        Private Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

        ''' <summary>Writes the checksum into the file. Returns 0 on success, 1 when the file has
        ''' no CHECKSUM= field.</summary>
        Public Shared Function ResetChecksum(ByVal FileName As String, ByVal Key As String) As Integer
            Dim text As String = File.ReadAllText(FileName, Latin1)
            Dim start As Integer = ValueStart(text)
            If start < 0 Then Return 1
            File.WriteAllText(FileName, text.Substring(0, start) & Compute(text, start, Key) & text.Substring(start + 10), Latin1)
            Return 0
        End Function

        ''' <summary>Returns 1 when the stored checksum matches the file's text, else 0.</summary>
        Public Shared Function VerifyChecksum(ByVal FileName As String, ByVal Key As String) As Integer
            Dim text As String = File.ReadAllText(FileName, Latin1)
            Dim start As Integer = ValueStart(text)
            If start < 0 Then Return 0
            Return If(text.Substring(start, 10) = Compute(text, start, Key), 1, 0)
        End Function

        Private Shared Function ValueStart(ByVal Text As String) As Integer
            Dim pos As Integer = Text.IndexOf(Marker, StringComparison.Ordinal)
            If pos < 0 OrElse pos + Marker.Length + 10 > Text.Length Then Return -1
            Return pos + Marker.Length
        End Function

        Private Shared Function Compute(ByVal Text As String, ByVal Start As Integer, ByVal Key As String) As String
            Dim body As String = Text.Substring(0, Start) & New String("0"c, 10) & Text.Substring(Start + 10)
            Using hmac As New HMACSHA256(Latin1.GetBytes(Key))
                Return BitConverter.ToString(hmac.ComputeHash(Latin1.GetBytes(body)), 0, 5).Replace("-", "")
            End Using
        End Function
    End Class
End Namespace
