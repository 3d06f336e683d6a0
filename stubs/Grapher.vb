' Stand-in for the graph control PlotControl.Grapher that frmViewer shows, which can't be had
' here. It draws the points it is given as a line, on a Y axis with grid lines at YResolution
' steps from MinimumY to MaximumY (or over the data's range when AutoScale), with axis labels.
Namespace PlotControl
    Public Class Grapher
        Inherits Control

        Private xData() As Single = {}
        Private yData() As Single = {}

        Public Property AutoScale As Boolean
        Public Property MinimumY As Double
        Public Property MaximumY As Double
        Public Property YResolution As Double
        Public Property PenWidth As Integer = 1
        Public Property XLabel As String
        Public Property YLabel As String

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public Sub SetData(ByVal X() As Single, ByVal Y() As Single)
            xData = X
            yData = Y
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim area As New Rectangle(40, 20, Width - 50, Height - 55)
            Dim minY As Double = MinimumY, maxY As Double = MaximumY
            Dim minX As Double = 0, maxX As Double = 0
            Dim i As Integer
            If xData.Length > 0 Then
                minX = xData(0) : maxX = xData(xData.Length - 1)
            End If
            If AutoScale AndAlso yData.Length > 0 Then
                minY = yData(0) : maxY = yData(0)
                For i = 1 To yData.Length - 1
                    minY = Math.Min(minY, yData(i)) : maxY = Math.Max(maxY, yData(i))
                Next
            End If
            If maxY <= minY Then maxY = minY + 1
            If maxX <= minX Then maxX = minX + 1

            g.DrawRectangle(Pens.Black, area)
            If YResolution > 0 Then
                Dim v As Double = minY
                Do While v <= maxY + YResolution / 1000
                    Dim py As Single = CSng(area.Bottom - (v - minY) / (maxY - minY) * area.Height)
                    g.DrawLine(Pens.LightGray, area.Left + 1, py, area.Right - 1, py)
                    g.DrawString(v.ToString("0.##"), Font, Brushes.Black, 2, py - 6)
                    v += YResolution
                Loop
            End If
            g.DrawString(minX.ToString("0.###"), Font, Brushes.Black, area.Left, area.Bottom + 2)
            Dim maxText As String = maxX.ToString("0.###")
            g.DrawString(maxText, Font, Brushes.Black, area.Right - g.MeasureString(maxText, Font).Width, area.Bottom + 2)
            If XLabel IsNot Nothing Then g.DrawString(XLabel, Font, Brushes.Black, area.Left + (area.Width - g.MeasureString(XLabel, Font).Width) / 2, area.Bottom + 16)
            If YLabel IsNot Nothing Then g.DrawString(YLabel, Font, Brushes.Black, 2, 3)

            Dim count As Integer = Math.Min(xData.Length, yData.Length)
            If count < 2 Then Return
            Dim points(count - 1) As PointF
            For i = 0 To count - 1
                points(i) = New PointF(CSng(area.Left + (xData(i) - minX) / (maxX - minX) * area.Width),
                                       CSng(area.Bottom - (yData(i) - minY) / (maxY - minY) * area.Height))
            Next
            Using linePen As New Pen(Color.Blue, PenWidth)
                g.SetClip(area)
                g.DrawLines(linePen, points)
            End Using
        End Sub
    End Class
End Namespace
