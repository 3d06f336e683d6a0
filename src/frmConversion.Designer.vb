<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmConversion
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
  Friend WithEvents optnDATFiles As System.Windows.Forms.RadioButton
  Friend WithEvents optnMDBFiles As System.Windows.Forms.RadioButton
  Friend WithEvents cmdConvert As System.Windows.Forms.Button
  Friend WithEvents lstConverted As System.Windows.Forms.ListBox
  Friend WithEvents lblStatus As System.Windows.Forms.Label
  Friend WithEvents cmdView As System.Windows.Forms.Button
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.optnDATFiles = New System.Windows.Forms.RadioButton
    Me.optnMDBFiles = New System.Windows.Forms.RadioButton
    Me.cmdConvert = New System.Windows.Forms.Button
    Me.lstConverted = New System.Windows.Forms.ListBox
    Me.lblStatus = New System.Windows.Forms.Label
    Me.cmdView = New System.Windows.Forms.Button
    Me.SuspendLayout()
    '
    'optnDATFiles
    '
    Me.optnDATFiles.Checked = True
    Me.optnDATFiles.Location = New System.Drawing.Point(12, 12)
    Me.optnDATFiles.Name = "optnDATFiles"
    Me.optnDATFiles.Size = New System.Drawing.Size(200, 20)
    Me.optnDATFiles.TabIndex = 0
    Me.optnDATFiles.Text = "Trace files (.dat, .gsm)"
    '
    'optnMDBFiles
    '
    Me.optnMDBFiles.Location = New System.Drawing.Point(12, 36)
    Me.optnMDBFiles.Name = "optnMDBFiles"
    Me.optnMDBFiles.Size = New System.Drawing.Size(200, 20)
    Me.optnMDBFiles.TabIndex = 1
    Me.optnMDBFiles.Text = "Database (.mdb)"
    '
    'cmdConvert
    '
    Me.cmdConvert.Location = New System.Drawing.Point(330, 12)
    Me.cmdConvert.Name = "cmdConvert"
    Me.cmdConvert.Size = New System.Drawing.Size(90, 24)
    Me.cmdConvert.TabIndex = 2
    Me.cmdConvert.Text = "Convert..."
    '
    'lstConverted
    '
    Me.lstConverted.HorizontalScrollbar = True
    Me.lstConverted.Location = New System.Drawing.Point(12, 64)
    Me.lstConverted.Name = "lstConverted"
    Me.lstConverted.Size = New System.Drawing.Size(408, 160)
    Me.lstConverted.TabIndex = 3
    '
    'lblStatus
    '
    Me.lblStatus.Location = New System.Drawing.Point(12, 230)
    Me.lblStatus.Name = "lblStatus"
    Me.lblStatus.Size = New System.Drawing.Size(310, 44)
    Me.lblStatus.TabIndex = 4
    '
    'cmdView
    '
    Me.cmdView.Location = New System.Drawing.Point(330, 230)
    Me.cmdView.Name = "cmdView"
    Me.cmdView.Size = New System.Drawing.Size(90, 24)
    Me.cmdView.TabIndex = 5
    Me.cmdView.Text = "View"
    '
    'frmConversion
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(432, 282)
    Me.Controls.Add(Me.optnDATFiles)
    Me.Controls.Add(Me.optnMDBFiles)
    Me.Controls.Add(Me.cmdConvert)
    Me.Controls.Add(Me.lstConverted)
    Me.Controls.Add(Me.lblStatus)
    Me.Controls.Add(Me.cmdView)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.Name = "frmConversion"
    Me.Text = " Trace File Conversion "
    Me.ResumeLayout(False)

  End Sub
#End Region
End Class
