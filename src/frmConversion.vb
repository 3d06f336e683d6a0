Option Strict Off
Option Explicit On

Public Class frmConversion
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Exposes the default form to Visual Basic applications. 
    ''' </summary>
    ''' <remarks>Code written assuming an earlier release of Visual Basic may still run in this version of Visual BAsic if they 
    ''' refer to the Form name rather than explicity declaring an instance of the form.</remarks>
    Public Shared Property DefInstance() As frmConversion
        Get
            ' A disposed default instance is replaced by a new form.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmConversion()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmConversion)
            m_vb6FormDefInstance = Value
        End Set
    End Property
    ''' <summary>
    ''' Used so that the default form instance is properly cleaned up 
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmConversion
    ''' <summary>
    ''' Indicates whether the default instance of the form is being used 
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' The .spa files written in the current batch, one a line. SaveLogfile writes them to the log.
    ''' </summary>
    Public ConvertedList As String

    Private Sub frmConversion_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        read_application_registry()
    End Sub

    Private Sub cmdConvert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConvert.Click
        Dim OpenDialog As New OpenFileDialog
        OpenDialog.Multiselect = True
        OpenDialog.Filter = "Trace files (*.dat;*.gsm)|*.dat;*.gsm"
        OpenDialog.InitialDirectory = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Last_Open_File_Dir$", "")
        If OpenDialog.ShowDialog(Me) = DialogResult.OK Then ConvertFiles(OpenDialog.FileNames)
    End Sub

    Private Sub cmdView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdView.Click
        If lstConverted.SelectedItem IsNot Nothing Then ViewFile(lstConverted.SelectedItem)
    End Sub

    ''' <summary>
    ''' Converts each file to a .spa file beside it, names the files that could not be read, and
    ''' writes the log.
    ''' </summary>
    Public Sub ConvertFiles(ByVal FileNames() As String)
        Dim Converted As String = ""
        Dim Skipped As String = ""
        Dim ListCount As Integer
        ConvertedList = ""
        For Each FileName As String In FileNames
            PathVar = IO.Path.GetDirectoryName(FileName) & IO.Path.DirectorySeparatorChar
            FilenameVar = IO.Path.GetFileName(FileName)
            ListCount = lstConverted.Items.Count
            ConvertFile()
            If checkistrue = 1 Then
                Skipped = Skipped & " " & FilenameVar
            ElseIf lstConverted.Items.Count > ListCount Then
                Converted = Converted & " " & FilenameVar
            End If
        Next
        lblStatus.Text = "Converted:" & Converted & vbCrLf & "Skipped:" & Skipped
        If FileNames.Length > 0 Then SaveLogfile()
    End Sub

    ''' <summary>
    ''' Writes the file that OpenFile read as a .spa file beside it, with its checksum set.
    ''' </summary>
    Public Sub OpenDattoSPA()
        Dim SpaFile As String = PathVar & ExtractFileTitleWithoutExtFromFileTitle(FilenameVar) & ".spa"
        Dim SpaText As String
        Dim FileNum As Integer
        ' OpenFile marks a .gsm file with mode 111 and builds its text itself.
        If Pub_SiteMaster_Header(0).Measurement_Mode = 111 Then
            SpaText = Out_str_gsm
        Else
            SpaText = prepare_plotdata_string()
        End If
        If SpaText = "Error" Then
            checkistrue = 1
            Exit Sub
        End If
        FileNum = FreeFile()
        FileOpen(FileNum, SpaFile, OpenMode.Output)
        Print(FileNum, SpaText)
        FileClose(FileNum)
        SetCheckSum(SpaFile)
        ConvertedList = ConvertedList & SpaFile & vbCrLf
        lstConverted.Items.Add(SpaFile)
    End Sub

    ''' <summary>
    ''' Shows a file's text and plot in the viewer.
    ''' </summary>
    Public Sub ViewFile(ByVal FileName As String)
        frmViewer.DefInstance.FileTitle = IO.Path.GetFileName(FileName)
        frmViewer.DefInstance.ShowFileContents(IO.File.ReadAllText(FileName))
    End Sub

    ''' <summary>
    ''' Copies trace FromIndex's header into entry ToIndex of the headers that
    ''' prepare_plotdata_string reads.
    ''' </summary>
    Public Sub Copy_Trace_Header_From_Public(ByVal FromIndex As Short, ByVal ToIndex As Short)
        traceHeader(ToIndex) = Pub_SiteMaster_Header(FromIndex)
    End Sub

    ''' <summary>
    ''' Copies trace FromIndex's points into row ToIndex of the points that prepare_plotdata_string
    ''' reads.
    ''' </summary>
    Public Sub Copy_Trace_Data_From_Public(ByVal FromIndex As Short, ByVal ToIndex As Short)
        Dim i As Short
        For i = 0 To UBound(Pub_freq_array, 2)
            traceFreq(ToIndex, i) = Pub_freq_array(FromIndex, i)
            traceMag(ToIndex, i) = Pub_Mag_array(FromIndex, i)
            tracePhase(ToIndex, i) = Pub_Phase_array(FromIndex, i)
        Next i
    End Sub
End Class
