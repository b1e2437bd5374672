Namespace Global

    ''' <summary>
    ''' Shows a conversion step's progress in the main window's status line. The conversion runs on
    ''' the window's own thread, so each update lets the window repaint and take clicks (the Cancel
    ''' box) before the step goes on.
    ''' </summary>
    Public Class Status
        Private ReadOnly total As Integer
        Private count As Integer

        ''' <param name="total">The number of rows the step will process; 0 when unknown.</param>
        Public Sub New(ByVal total As Integer)
            Me.total = total
        End Sub

        Public Sub incrementCount()
            count += 1
        End Sub

        ''' <summary>
        ''' Shows the message with the running count ("(n of total)"), or alone when StatusMode is
        ''' True or the total is unknown.
        ''' </summary>
        Public Sub UpdateStatus(ByVal message As String, ByVal StatusMode As Boolean)
            If Not StatusMode AndAlso total > 0 Then message &= " (" & count & " of " & total & ")"
            UpdateMessage(message, StatusMode)
        End Sub

        Public Sub UpdateMessage(ByVal message As String, ByVal StatusMode As Boolean)
            BrilaLio.My.MyProject.Forms.frmMain.lblStatus.Text = message
            Application.DoEvents()
        End Sub
    End Class

End Namespace
