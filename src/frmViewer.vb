Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Public Class frmViewer
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Exposes the default form to Visual Basic applications. 
    ''' </summary>
    ''' <remarks>Code written assuming an earlier release of Visual Basic may still run in this version of Visual BAsic if they 
    ''' refer to the Form name rather than explicity declaring an instance of the form.</remarks>
    Public Shared Property DefInstance() As frmViewer
        Get
            ' A disposed default instance is replaced by a new form, so the viewer can be shown
            ' again after it is closed.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmViewer()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmViewer)
            m_vb6FormDefInstance = Value
        End Set
    End Property
    ''' <summary>
    ''' Used so that the default form instance is properly cleaned up 
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmViewer
    ''' <summary>
    ''' Indicates whether the default instance of the form is being used 
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean


    Public Property FileTitle() As String
        Get
            ' Returns the text after the first hyphen, the one that the setter writes, so a title
            ' set to "a-b.dat" reads back as "a-b.dat". With no hyphen the whole caption is returned.
            FileTitle = Trim((VB.Mid((Me.Text), InStr((Me.Text), "-") + 1)))
        End Get
        Set(ByVal NewValue As String)
            Me.Text = "File View - " + NewValue
        End Set
    End Property

    Friend Sub ShowFileContents(ByVal FileContents As Object)

        Dim Index As Short
        Dim PointCount As Integer
        Dim TotalStartFreq As Single
        Dim TotalStopFreq As Single
        Dim TotalSpan As Single
        Dim StepSize As Single
        Dim FreqArray() As Single
        Dim PowerArray() As Single

        TextBox1.Text = FileContents
        Me.Show()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = 0

        Graph.XLabel = "Frequency (MHz)"
        Graph.YLabel = "dB"

        'Parse file contents
        FileContents = Replace(FileContents, " ", "")
        ' Spaces were removed above so that "Start_Freq = 10" matches "Start_Freq=". Missing keys
        ' fall back to 0 to 500 MHz with 401 points.
        TotalStartFreq = ExtractValue(FileContents, "Start_Freq", 0)
        TotalStopFreq = ExtractValue(FileContents, "Stop_Freq", 500)
        ' Index is a Short, so the point count must stay below 32768.
        PointCount = ExtractValue(FileContents, "UI_DATA_POINTS", 401)
        ReDim FreqArray(PointCount - 1)
        ReDim PowerArray(PointCount - 1)
        ' A SPAN entry overrides Stop_Freq for the axis. Stop_Freq is used only through the
        ' default span.
        TotalSpan = ExtractValue(FileContents, "SPAN", TotalStopFreq - TotalStartFreq)
        ' With the defaults, 500 / 400 gives 1.25 MHz between points. A single point sits at the start.
        StepSize = TotalSpan / Math.Max(PointCount - 1, 1)

        'Fill graph arrays
        For Index = 0 To PointCount - 1
            If Index > UBound(FreqArray) Then 'Redim arrays
                ReDim Preserve FreqArray(Index), PowerArray(Index)
            End If
            FreqArray(Index) = TotalStartFreq + Index * StepSize
            ' Points are numbered from 1 in the file, and a missing P_n plots as 0 dB.
            PowerArray(Index) = ExtractValue(FileContents, "P_" & Format(Index + 1), 0)
        Next Index
        ReDim Preserve FreqArray(Index - 1), PowerArray(Index - 1)

        'Do the plot
        Graph.PenWidth = 1
        Graph.AutoScale = False
        ' The Y axis is fixed at -80 to 20 dB in steps of 10 instead of being scaled to the data.
        Graph.MinimumY = -80
        Graph.MaximumY = 20
        Graph.YResolution = 10
        Graph.SetData(FreqArray, PowerArray)
    End Sub

    Private Function ExtractValue(ByVal SourceString As String, ByVal Param As String, ByVal DefaultValue As Single) As Single

        Dim Position As Integer
        ' The match is case-insensitive and takes the first occurrence. Val then reads the leading
        ' number after the equals sign, so "SPAN=100MHz" gives 100.
        Position = InStr(SourceString, Param & "=", CompareMethod.Text)

        If Position > 0 Then
            ExtractValue = Val(Mid(SourceString, Position + Len(Param) + 1))
        Else
            ExtractValue = DefaultValue
        End If

    End Function

    ''' <summary>
    ''' Ensure the window is restored to its normal size instead of minimized when displayed from taskbar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmViewer_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        End If
    End Sub
End Class
