Public Class MainWindowTests

    <Fact>
    Public Sub ProgramStartsWithMainWindowThatReadsStoredSettings()
        SaveSetting("MeasConvertUtility", "Settings", "CommPort%", "3")
        Dim app As New Global.MeasConvertUtility.My.MyApplication()
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        app.GetType().GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
        Dim mainForm As frmConversion = app.GetType().GetProperty("MainForm", flags).GetValue(app)

        mainForm.Show()

        Assert.Same(frmConversion.DefInstance, mainForm)
        Assert.True(mainForm.Visible)
        Assert.True(mainForm.optnDATFiles.Checked)
        Assert.False(mainForm.optnMDBFiles.Checked)
        Assert.Equal(3S, gblComPort)
        SaveSetting("MeasConvertUtility", "Settings", "CommPort%", "1")
    End Sub
End Class
