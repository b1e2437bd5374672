' Moves every row of the military discharge source table, read over ODBC, into the SQL Server
' destination by passing each row to ProcessMilitary. Image folder, copy-or-move mode and the
' destination's resource Images path are settled first. A row count sizes the Status tracker, then
' a reader streams the rows, sharing one insert command, status and log list, until the form's
' cancel box is checked.
Imports System.Data.SqlClient
Imports System.IO
Imports ConversionStorage
Imports ConversionStorage.Domain

Partial Module modMain

    Public Sub ConvertMilitary(ByVal sourceConnection As Object, ByVal sqlDestConnection As SqlConnection)

        Dim cmdSQLInsert As New SqlCommand
        Dim strQuery As String
        Dim dtMilitaryDischarge As New DataTable
        Dim cmdSource, cmdCount, daSource
        Dim drMilitaryDischarge As Odbc.OdbcDataReader
        Dim resourceImagePath As String
        Dim strSourceTable As String = String.Empty
        Dim CopyOrMoveImages As GlobalMethods.CopyOrMoveImage
        Dim conversionStatus As Status
        Dim conversionLogList As New List(Of Domain.ConversionLog)
        Dim recordCount As Integer = 0

        cmdSource = New Odbc.OdbcCommand()
        cmdCount = New Odbc.OdbcCommand
        daSource = New Odbc.OdbcDataAdapter()

        strSourceTable = militaryDischargeTable

        'Get the appropriate reader.

        cmdSource.Connection = sourceConnection
        cmdCount.Connection = sourceConnection
        cmdSQLInsert.Connection = sqlDestConnection

        ' Appending String.Empty turns a Nothing Text into "", so the checks below always see a
        ' string.
        Dim destImagePath As String = frmMain.txtDestImages.Text + String.Empty

        ' A trailing backslash is added only to a non-empty path, e.g. "D:\Out" becomes "D:\Out\";
        ' an empty path stays empty.
        If Not (String.IsNullOrEmpty(destImagePath) OrElse destImagePath.EndsWith("\")) Then
            destImagePath += "\"
        End If

        ' Move wins over CopySkip; with neither radio button checked, images are copied with
        ' overwrite.
        If frmMain.radMove.Checked Then
            CopyOrMoveImages = GlobalMethods.CopyOrMoveImage.Move
        ElseIf frmMain.radCopySkip.Checked Then
            CopyOrMoveImages = GlobalMethods.CopyOrMoveImage.CopySkip
        Else
            CopyOrMoveImages = GlobalMethods.CopyOrMoveImage.CopyOverwrite
        End If

        'Set the image folder path here for use in our loop in the SQL dataaccess
        strQuery = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'"
        cmdSQLInsert.CommandText = strQuery
        ' If no resource_path row exists, ExecuteScalar gives Nothing and the path is just
        ' "\Images\".
        resourceImagePath = cmdSQLInsert.ExecuteScalar() & "\Images\"

        'Build CMD query to bring back all the records from the source table.
        strQuery = "SELECT * FROM " & strSourceTable

        '' Set the command object to the SQL string.
        cmdSource.CommandText = strQuery

        ' Network-deployed runs, or an unchecked DataTable box, count with COUNT(*); otherwise the
        ' whole table is filled into memory and its rows counted.
        If System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed _
            Or Not frmMain.chkDataTable.Checked Then

            strQuery = "SELECT COUNT(*) FROM " & strSourceTable
            cmdCount.CommandText = strQuery
            ' Concatenating "" lets Val turn a Nothing result into 0.
            recordCount = Val(cmdCount.ExecuteScalar & "")

        Else
            daSource.SelectCommand = cmdSource
            ' A CommandTimeout of 0 lets the fill run with no time limit.
            daSource.SelectCommand.CommandTimeout = 0
            daSource.Fill(dtMilitaryDischarge)
            recordCount = dtMilitaryDischarge.Rows.Count
        End If
        conversionStatus = New Status(recordCount)

        '' Fire up the Reader Object to read all the records.
        drMilitaryDischarge = cmdSource.executeReader()
        ' And evaluates both sides, so Read advances the reader before the cancel flag is tested.
        While drMilitaryDischarge.Read() And Not frmMain.CheckBoxCancel.Checked

            conversionStatus.incrementCount()
            ProcessMilitary(drMilitaryDischarge, sqlDestConnection, _
                            cmdSQLInsert, conversionStatus, _
                            conversionLogList, _
                            destImagePath + militarySourceImageFolder, _
                            resourceImagePath, CopyOrMoveImages)

        End While

        ' clean up
        drMilitaryDischarge.Close()
        cmdSource.Dispose()
        cmdSQLInsert.Dispose()


    End Sub
End Module
