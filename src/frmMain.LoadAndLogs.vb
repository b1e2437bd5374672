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

    ''' <summary>
    ''' One line in ConversionLog.txt; nothing while no conversion has the log open.
    ''' </summary>
    Public Sub WriteLogEntry(ByVal message As String)
        WriteLine(GlobalMethods.mLogFileStreamWriter, message)
    End Sub

    ''' <summary>
    ''' One line in DocumentsConversionLog.txt, open while a conversion runs Documents.
    ''' </summary>
    Public Sub WriteDocumentLogEntry(ByVal message As String)
        WriteLine(GlobalMethods.mDocumentLogFileStreamWriter, message)
    End Sub

    Private Sub WriteLine(ByVal writer As IO.StreamWriter, ByVal message As String)
        ' A closed writer has no BaseStream.
        If writer IsNot Nothing AndAlso writer.BaseStream IsNot Nothing Then writer.WriteLine(message)
    End Sub

    ''' <summary>
    ''' Turns the inputs off while a conversion runs (enabled False) and on again after. The
    ''' Cancel box works the other way round and starts each run unchecked.
    ''' </summary>
    Public Sub SetFormState(ByVal enabled As Boolean)
        MenuStrip1.Enabled = enabled
        TabControl1.Enabled = enabled
        gbDataMode.Enabled = enabled
        gbProvider.Enabled = enabled
        gbImageOptions.Enabled = enabled
        btnConvert.Enabled = enabled
        If Not enabled Then CheckBoxCancel.Checked = False
        CheckBoxCancel.Enabled = Not enabled
    End Sub

    Private Sub btnConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConvert.Click
        Convert()
    End Sub

    ''' <summary>
    ''' Sets Data File Location, the folder of the source text files.
    ''' </summary>
    Private Sub btnSrcBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSrcBrowse.Click
        If dlgFolder.ShowDialog() = DialogResult.OK Then
            txtSrcFiles.Text = dlgFolder.SelectedPath
        End If
    End Sub

    Private Sub CheckSharedConnectionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckSharedConnectionToolStripMenuItem.Click
        Try
            Dim con = GlobalMethods.SharedConnection
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
