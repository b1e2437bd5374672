Namespace Global.Conversions

    ''' <summary>
    ''' The conversion-log viewer: the rows of the destination's ConversionLog table, newest last.
    ''' It reads through con when a caller hands one over, else through its own SqlClient
    ''' connection to ServerName and DatabaseName.
    ''' </summary>
    Public Class frmLog
        Inherits Form

        Public Property ServerName As String
        Public Property DatabaseName As String
        Public Property con As OleDb.OleDbConnection
        Friend WithEvents grdLog As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

        Public Sub New()
            Text = "Conversion Log"
            Size = New Size(900, 500)
            Controls.Add(grdLog)
        End Sub

        Private Sub frmLog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            Const sql As String = "SELECT * FROM ConversionLog ORDER BY LogId"
            Dim table As New DataTable
            If con IsNot Nothing Then
                Using adapter As New OleDb.OleDbDataAdapter(sql, con)
                    adapter.Fill(table)
                End Using
            Else
                Using adapter As New SqlClient.SqlDataAdapter(sql, Replace(Replace(BrilaLio.GlobalMethods.SQLCLIENT_CONSTR, "[database]", DatabaseName), "[server]", ServerName))
                    adapter.Fill(table)
                End Using
            End If
            grdLog.DataSource = table
        End Sub
    End Class

End Namespace
