''' <summary>
''' Values written to the default MySettings show in the reopened window's boxes, and boxes edited
''' on the form are written back to MySettings by SaveSettings.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub SavedSettingsShowAfterLoadAndSaveSettingsKeepsChangedBoxes()
        Dim settings = BrilaLio.My.MySettings.Default
        settings.DestSql = "127.0.0.1,14330"
        settings.ProjectCounty = "Adams"
        CloseWindow()
        Dim form = Open()
        Assert.Equal("127.0.0.1,14330", form.txtDestSql.Text)
        Assert.Equal("Adams", form.txtProjectCounty.Text)

        form.txtProjectCounty.Text = "Brown"
        form.txtDestDatabase.Text = "Recorder"
        form.SaveSettings()
        ' Reload rereads the saved values, so the asserts see what SaveSettings stored rather than
        ' values still held in memory.
        settings.Reload()
        Assert.Equal("Brown", settings.ProjectCounty)
        Assert.Equal("Recorder", settings.DestDatabase)
    End Sub

End Class
