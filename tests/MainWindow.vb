Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's modules reach the main window through its default instance, so the tests drive
''' that same instance.
''' </summary>
Module MainWindow

    Function Open() As BrilaLio.frmMain
        Dim form = BrilaLio.My.MyProject.Forms.frmMain
        If Not form.Visible Then form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Closes the main window so that the next Open starts it (and its Load) anew.</summary>
    Sub CloseWindow()
        BrilaLio.My.MyProject.Forms.frmMain.Close()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Points the main window at a new destination database, the source folder and a new log
    ''' folder, ticks the sections and presses Convert; the boxes are unticked again after.
    ''' Returns the database.
    ''' </summary>
    Function Convert(ByVal sourceFolder As String, ParamArray sections() As CheckBox) As String
        Return Convert(sourceFolder, Destination.NewDatabase(), sections)
    End Function

    ''' <summary>The same, into the given database (one a test has prepared, e.g. its Options).</summary>
    Function Convert(ByVal sourceFolder As String, ByVal database As String, ParamArray sections() As CheckBox) As String
        Dim form = Open()
        form.txtDestSql.Text = Destination.Server
        form.txtDestDatabase.Text = database
        form.txtSrcFiles.Text = sourceFolder
        form.txtLogFolder.Text = Destination.NewFolder()
        Try
            For Each box In sections
                box.Checked = True
            Next
            form.btnConvert.PerformClick()
        Finally
            For Each box In sections
                box.Checked = False
            Next
        End Try
        Return form.txtDestDatabase.Text
    End Function

End Module
