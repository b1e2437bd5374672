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

End Module
