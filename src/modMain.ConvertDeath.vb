' Copies death records from an ODBC source table into the SQL Server destination, one row at a
' time. ConvertDeath takes the image folder and the copy or move mode from frmMain, reads the
' resource path from the destination Options table, and counts the source rows for progress. It
' then streams each row to ProcessDeath along with a shared destination command, status counter
' and log.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Deployment.Application
Imports BrilaLio.GlobalMethods
Imports ConversionStorage.Domain
Imports DocuProSecUtil

Partial Module modMain
#Region " MAIN OBJECTS AND VARIABLES "

#Region " Vital Records "
#End Region

#End Region

#Region " CONVERT VITAL RECORDS "


    Public Sub ConvertDeath(ByVal sourceConnection As Object, sqlDestConnection As SqlConnection)

        Dim srcTable As New DataTable
        Dim sqlCmdDest As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
        Dim statusLog As List(Of ConversionLog) = New List(Of ConversionLog)
        Dim sourceTable As String = String.Empty
        Dim resourceImagesPath As String
        Dim moveImage As CopyOrMoveImage
        Dim destinationPath As String
        Dim rowCount As Integer = 0

        Dim sourceTableCommand As Object = New OdbcCommand
        Dim rowCountCommand As Object = New OdbcCommand
        Dim odbcAdapter As Object = New OdbcDataAdapter

        sourceTable = deathTable

        sourceTableCommand.Connection = sourceConnection
        rowCountCommand.Connection = sourceConnection
        sqlCmdDest.Connection = sqlDestConnection

        destinationPath = frmMain.txtDestImages.Text & String.Empty
        ' Adds a trailing backslash so the image subfolder appends cleanly, e.g. "D:\Out" becomes
        ' "D:\Out\"; an empty path stays empty.
        If Not String.IsNullOrEmpty(destinationPath) AndAlso Not destinationPath.EndsWith("\") Then destinationPath &= "\"

        ' If neither move nor copy-skip is checked, the mode is CopyOverwrite.
        If frmMain.radMove.Checked = True Then
            moveImage = CopyOrMoveImage.Move
        ElseIf frmMain.radCopySkip.Checked = True Then
            moveImage = CopyOrMoveImage.CopySkip
        Else 'Overwrite
            moveImage = CopyOrMoveImage.CopyOverwrite
        End If

        ' If no resource_path row exists, resourceImagesPath becomes just "\Images\".
        Dim query As String = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'"
        sqlCmdDest.CommandText = query
        resourceImagesPath = sqlCmdDest.ExecuteScalar & "\Images\"

        'Main SQL
        query = "SELECT * FROM " & sourceTable
        sourceTableCommand.CommandText = query

        'Row count query
        If ApplicationDeployment.IsNetworkDeployed = True Or frmMain.chkDataTable.Checked = False Then
            query = "SELECT COUNT(*) FROM " & sourceTable
            rowCountCommand.CommandText = query
            ' Appending "" and applying Val turns a null result into 0.
            rowCount = CInt(Val(rowCountCommand.ExecuteScalar & ""))
        Else
            odbcAdapter.SelectCommand = sourceTableCommand
            ' A CommandTimeout of 0 lets the fill run with no time limit.
            odbcAdapter.SelectCommand.CommandTimeout = 0
            odbcAdapter.Fill(srcTable)
            rowCount = srcTable.Rows.Count
        End If

        Dim statusData As New Status(rowCount)

        Dim sourceTableReader As OdbcDataReader

        sourceTableReader = sourceTableCommand.executeReader

        ' Cancel is checked after each Read, so one row may be read but not processed.
        While sourceTableReader.Read And frmMain.CheckBoxCancel.Checked = False
            statusData.incrementCount()
            ProcessDeath(sourceTableReader, sqlDestConnection, sqlCmdDest, statusData, statusLog, destinationPath & vitalDeathSourceImageFolder, resourceImagesPath, moveImage)
        End While

        sourceTableReader.Close()

        ' Only the reader and commands are released here, and the connections stay open for the
        ' caller.
        sourceTableCommand.Dispose()

        sqlCmdDest.Dispose()

    End Sub

#End Region

End Module
