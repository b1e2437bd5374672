Partial Public Class frmMain

    ''' <summary>
    ''' Puts the saved settings into their boxes before anything reads them (GlobalMethods takes
    ''' txtSharedServer and txtDestDatabase the first time it is touched) and shows the version.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtSrcServer.Text = My.Settings.SrcServer
        txtSrcData.Text = My.Settings.SrcData
        txtSrcFiles.Text = My.Settings.SrcFiles
        txtSrcImages.Text = My.Settings.SrcImages
        txtSrcImageServer.Text = My.Settings.SrcImageServer
        txtImageSource.Text = My.Settings.ImageSource
        txtDestSql.Text = My.Settings.DestSql
        txtDestDatabase.Text = My.Settings.DestDatabase
        txtSharedServer.Text = My.Settings.SharedServer
        txtDestImages.Text = My.Settings.DestImages
        txtLogFolder.Text = My.Settings.LogFolder
        txtProjectCounty.Text = My.Settings.ProjectCounty
        lblVersion.Text = "Version " & My.Application.Info.Version.ToString
    End Sub

    ''' <summary>
    ''' Keeps the server, database and folder boxes and the county for the next start.
    ''' </summary>
    Public Sub SaveSettings()
        My.Settings.SrcServer = txtSrcServer.Text
        My.Settings.SrcData = txtSrcData.Text
        My.Settings.SrcFiles = txtSrcFiles.Text
        My.Settings.SrcImages = txtSrcImages.Text
        My.Settings.SrcImageServer = txtSrcImageServer.Text
        My.Settings.ImageSource = txtImageSource.Text
        My.Settings.DestSql = txtDestSql.Text
        My.Settings.DestDatabase = txtDestDatabase.Text
        My.Settings.SharedServer = txtSharedServer.Text
        My.Settings.DestImages = txtDestImages.Text
        My.Settings.LogFolder = txtLogFolder.Text
        My.Settings.ProjectCounty = txtProjectCounty.Text
        My.Settings.Save()
    End Sub

End Class
