Public Class LogAndViewerTests

    <Fact>
    Public Sub LogListsTheFilesOfEachBatch()
        Dim folder As String = NewFolder()
        Dim sources() As String = {WriteEncodedDat(folder, "a.dat", DatText(1)), WriteGsm(folder, "b.gsm")}

        frmConversion.DefInstance.ConvertFiles(sources)

        Dim log As String = File.ReadAllText(IO.Path.Combine(folder, "RendalorLogfile.Log"))
        Assert.Contains(IO.Path.Combine(folder, "a.spa") & vbCrLf, log)
        Assert.Contains(IO.Path.Combine(folder, "b.spa") & vbCrLf, log)
    End Sub

    <Fact>
    Public Sub ViewerShowsAConvertedFileAndPlotsItsPoints()
        Dim source As String = WriteEncodedDat(NewFolder(), "view.dat", DatText(1))
        frmConversion.DefInstance.ConvertFiles({source})
        Dim spaFile As String = IO.Path.ChangeExtension(source, ".spa")
        frmConversion.DefInstance.ViewFile(spaFile)
        frmViewer.DefInstance.Close()

        frmConversion.DefInstance.ViewFile(spaFile)

        Assert.True(frmViewer.DefInstance.Visible)
        Assert.Equal("view.spa", frmViewer.DefInstance.FileTitle)
        Assert.Equal(File.ReadAllText(spaFile), frmViewer.DefInstance.TextBox1.Text)
        Assert.Equal({100.0F, 150.0F, 200.0F}, GraphData("xData"))
        Assert.Equal({-50.0F, -51.0F, -52.0F}, GraphData("yData"))
    End Sub

    <Fact>
    Public Sub ViewerFillsWhatTheFileLeavesOut()
        frmViewer.DefInstance.ShowFileContents("")
        Dim x() As Single = GraphData("xData")
        Assert.Equal(401, x.Length)
        Assert.Equal(0.0F, x(0))
        Assert.Equal(500.0F, x(400))
        Assert.All(GraphData("yData"), Sub(y) Assert.Equal(0.0F, y))

        frmViewer.DefInstance.ShowFileContents("START_FREQ = 10" & vbCrLf & "STOP_FREQ=90" & vbCrLf & "SPAN=40" & vbCrLf & "UI_DATA_POINTS=3" & vbCrLf & "P_1=-5 , 10 MHz")
        Assert.Equal({10.0F, 30.0F, 50.0F}, GraphData("xData"))
        Assert.Equal({-5.0F, 0.0F, 0.0F}, GraphData("yData"))
    End Sub
End Class
