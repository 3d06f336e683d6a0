<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmViewer
#Region "Windows Form Designer generated code "
  Public Sub New()
    MyBase.New()
    'This call is required by the Windows Form Designer.
    InitializeComponent()
  End Sub
  'Form overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
    If Disposing Then
      If Not components Is Nothing Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(Disposing)
  End Sub
  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer
  Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
  Friend WithEvents Graph As PlotControl.Grapher
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmViewer))
    Me.TextBox1 = New System.Windows.Forms.TextBox
    Me.Graph = New PlotControl.Grapher
    Me.SuspendLayout()
    '
    'TextBox1
    '
    Me.TextBox1.Location = New System.Drawing.Point(4, 3)
    Me.TextBox1.Multiline = True
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.TextBox1.Size = New System.Drawing.Size(263, 304)
    Me.TextBox1.TabIndex = 0
    Me.TextBox1.Text = ""
    Me.TextBox1.WordWrap = False
    '
    'Graph
    '
    Me.Graph.AutoScale = False
    Me.Graph.Location = New System.Drawing.Point(271, 4)
    Me.Graph.MaximumY = 0
    Me.Graph.MinimumY = 0
    Me.Graph.Name = "Graph"
    Me.Graph.PenWidth = 1
    Me.Graph.Size = New System.Drawing.Size(344, 303)
    Me.Graph.TabIndex = 1
    Me.Graph.XLabel = Nothing
    Me.Graph.YLabel = Nothing
    Me.Graph.YResolution = 0
    '
    'frmViewer
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(620, 312)
    Me.Controls.Add(Me.Graph)
    Me.Controls.Add(Me.TextBox1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.Name = "frmViewer"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = " File Viewer "
    Me.ResumeLayout(False)

  End Sub
#End Region
End Class
