' Stand-in for FixedLengthString of the Visual Basic 6 compatibility library, which is not on
' this machine. SiteConstants only creates it with a length, so it holds that many spaces.
Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Class FixedLengthString
        Private m_Value As String

        Public Sub New(ByVal MaxChars As Integer)
            m_Value = New String(" "c, MaxChars)
        End Sub
    End Class
End Namespace
