Imports Conversions
Imports System.Data.SqlClient

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the shared brand-record mapping for an ODBC source: the BrandData.TXT table, its column
    ''' names and the Brands image subfolder. The document number and the id both map to the same
    ''' DocNumber column, and the rest, such as book, page and the custom field names, are set to
    ''' empty strings.
    ''' </summary>
    Public Sub setODBCBrandVariables()
        brandsTable = "BrandData.TXT"
        brandsDocNumField = "DocNumber"
        brandsIdField = "DocNumber"
        brandsInstrumentTypeName = "DocType"
        brandsSourceFolder = "Brands"
        brandsFileDateField = "RecordDate"
        brandsBookField = ""
        brandsPageField = ""
        brandsVolCertField = ""
        brandsPagesField = "NumPages"
        brandsDocumentDateField = ""
        brandsValidationDateField = ""
        brandsOwnerNameField = "Owner"
        brandsReturnToField = "ReturnName"
        brandsReturnAdd1Field = "ReturnAddr1"
        brandsReturnAdd2Field = "ReturnAddr2"
        brandsReturnAdd3Field = ""
        brandsReturnCityField = "ReturnCity"
        brandsReturnStateField = "ReturnState"
        brandsReturnZipField = "ReturnZip"
        brandsReturnDateField = ""
        brandsFeeField = ""
        brandsPhoneField = ""
        brandsEmailField = ""
        brandsAgentNameField = ""
        brandsCommentsField = "Remarks"
        brandsCustomFieldGroupName = ""
        brandsBrandNameField = ""
        brandsNameCustomFieldName = ""
        brandsLetterFieldName = ""
        brandsLetterCustomFieldName = ""
        brandsNumbersFieldName = ""
        brandsNumberCustomFieldName = ""
        brandsCharacterFieldName = ""
        brandsCharacterCustomFieldName = ""
        brandsRanchFieldName = ""
        brandsRanchCustomFieldName = ""
        brandsTransferredToFieldName = ""
        brandsTransferredToCustomFieldName = ""
        brandsTransferredFromFieldName = ""
        brandsTransferredFromCustomFieldName = ""
        brandsFileDateCustomFieldName = ""

        ' The transfer, animal, ear-mark, side and location mappings are all set to empty strings
        ' in the same way.
        brandsTransferDateField = ""
        brandsTransferDateCustomField = ""
        brandsAnimalTypeField = ""
        brandsAnimalTypeCustomField = ""
        brandsAnimalSexField = ""
        brandsAnimalSexCustomField = ""
        brandsEarMarkField = ""
        brandsEarMarkCustomField = ""
        brandsSide1Field = ""
        brandsSide1CustomField = ""
        brandsSide2Field = ""
        brandsSide2CustomField = ""
        brandsLocation1FieldName = ""
        brandsLocation1CustomFieldName = ""
        brandsLocation2FieldName = ""
        brandsLocation2CustomFieldName = ""

    End Sub
    ''' <summary>
    ''' Sets the military discharge, titles and historical index table names, and the historical
    ''' index column mappings, to empty strings.
    ''' </summary>
    Public Sub setODBCOtherVariables()

        militaryDischargeTable = ""

        titlesTable = ""

        historicalIndexTable = ""
        sHIListingNameFromField = ""
        sHIListingNameToField = ""
        sHIImagePathField = ""
        sHIFileNameField = ""
        sHIPageNumberField = ""
        sHIParentField = ""

    End Sub

    Private Sub txtDestDatabase_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDestDatabase.Leave
        Try
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The source image folder is filled only when the dialog is confirmed; cancelling keeps the
    ''' current text.
    ''' </summary>
    Private Sub btnImageBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImageBrowse.Click
        If dlgFolder.ShowDialog() = DialogResult.OK Then
            txtSrcImages.Text = dlgFolder.SelectedPath
        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Opens a destination connection, writes the document-count report to the log folder, and
    ''' closes the connection.
    ''' </summary>
    Public Sub CreateDocCountReport()

        Dim con As New SqlConnection
        Dim database$, sqlserv$, constr$, logFolder$

        sqlserv = txtDestSql.Text
        database = txtDestDatabase.Text
        logFolder = txtLogFolder.Text

        ' The placeholders are replaced with the text box values, database first and then server:
        ' server "SQL01" and database "Records" give "Data Source=SQL01;Initial
        ' Catalog=Records;Integrated Security=SSPI;", which logs in as the current Windows
        ' account.
        constr = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        constr = Replace(Replace(constr, "[database]", database), "[server]", sqlserv)

        con.ConnectionString = constr
        ' Open runs before the wait cursor is set, so a failed connection throws back to the menu
        ' handler with the cursor unchanged.
        con.Open()

        Try
        Cursor = Cursors.WaitCursor
        ' The report runs on the UI thread, so the form does not respond until it returns.
        DoDocCountsReport(con, logFolder)
        Finally
        Cursor = Cursors.Default

        con.Close()
        con.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Same open, run and close sequence as CreateDocCountReport, for the marriage license balance
    ''' report.
    ''' </summary>
    Public Sub CreateMarriageLicenseReport()
        Dim con As New SqlConnection
        Dim database$, sqlserv$, constr$, logFolder$

        sqlserv = txtDestSql.Text
        database = txtDestDatabase.Text
        logFolder = txtLogFolder.Text

        constr = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        constr = Replace(Replace(constr, "[database]", database), "[server]", sqlserv)

        con.ConnectionString = constr
        con.Open()

        Try
        Cursor = Cursors.WaitCursor
        DoMarriageLicenseBalanceReport(con, logFolder)
        Finally
        Cursor = Cursors.Default

        con.Close()
        con.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence, for the titles balancing report.
    ''' </summary>
    Public Sub CreateTitlesReport()

        Dim con As New SqlConnection
        Dim database$, sqlserv$, constr$, logFolder$

        sqlserv = txtDestSql.Text
        database = txtDestDatabase.Text
        logFolder = txtLogFolder.Text

        constr = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        constr = Replace(Replace(constr, "[database]", database), "[server]", sqlserv)

        con.ConnectionString = constr
        con.Open()

        Try
        Cursor = Cursors.WaitCursor
        DoTitlesBalancingReport(con, logFolder)
        Finally
        Cursor = Cursors.Default

        con.Close()
        con.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence, for the conversion balancing report, which also receives a new Status object
    ''' created for this run.
    ''' </summary>
    Public Sub CreateConversionReport()

        Dim con As New SqlConnection
        Dim database$, sqlserv$, constr$, logFolder$

        sqlserv = txtDestSql.Text
        database = txtDestDatabase.Text
        logFolder = txtLogFolder.Text

        constr = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        constr = Replace(Replace(constr, "[database]", database), "[server]", sqlserv)

        con.ConnectionString = constr
        con.Open()

        Try
        Cursor = Cursors.WaitCursor
        DoConversionReport(con, logFolder, New Status(0))
        Finally
        Cursor = Cursors.Default

        con.Close()
        con.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Runs the search for documents without images against the destination database; unlike the
    ''' reports, it is given no log folder.
    ''' </summary>
    Public Sub FindDocsWithoutImages()

        Dim con As New SqlConnection
        Dim database$, sqlserv$, constr$

        sqlserv = txtDestSql.Text
        database = txtDestDatabase.Text

        constr = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        constr = Replace(Replace(constr, "[database]", database), "[server]", sqlserv)

        con.ConnectionString = constr
        con.Open()

        ' The storage layer gets its own connection string built from the same server and
        ' database, so the search and that layer work on the same database.
        ConversionStorage.DataController.CreateConnectionString(sqlserv, database)

        Try
        Cursor = Cursors.WaitCursor
        FindDocumentsWithoutImages(con, New Status(0))
        Finally
        Cursor = Cursors.Default

        con.Close()
        con.Dispose()
        End Try
    End Sub

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Both Save Server Settings menu items call the same SaveSettings.
    ''' </summary>
    Private Sub SaveServerSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveServerSettingsToolStripMenuItem.Click
        SaveSettings()
    End Sub

    ''' <summary>
    ''' Tests the source database by opening an OLE DB connection through the SQLOLEDB provider with
    ''' Windows authentication and closing it at once; any exception from Open or Close counts as
    ''' failure, and the result is reported only in a message box.
    ''' </summary>
    Private Sub CheckSourceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckSourceToolStripMenuItem.Click

        ' Starts as False, so the success message appears only when nothing threw.
        Dim err As Boolean
        Dim server$, database$, constr$
        Dim con As OleDb.OleDbConnection

        server = txtSrcServer.Text
        database = txtSrcData.Text

        constr = "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;Initial Catalog=[database];Data Source=[server];"
        constr = Replace(Replace(constr, "[database]", database), "[server]", server)

        con = New OleDb.OleDbConnection
        con.ConnectionString = constr
        Try
            con.Open()
            con.Close()
        Catch ex As Exception
            err = True
        End Try

        If err Then
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Same test for the destination, using SqlClient and the destination text boxes.
    ''' </summary>
    Private Sub CheckDestinationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckDestinationToolStripMenuItem.Click
        Dim err As Boolean
        Dim server$, database$, constr$
        Dim con As SqlConnection

        server = txtDestSql.Text
        database = txtDestDatabase.Text

        constr = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        constr = Replace(Replace(constr, "[database]", database), "[server]", server)

        con = New SqlConnection
        con.ConnectionString = constr
        Try
            con.Open()
            con.Close()
        Catch ex As Exception
            err = True
        End Try

        If err Then
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Both this item and the Balancing Report item run the conversion balancing report.
    ''' </summary>
    Private Sub ReportsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportsToolStripMenuItem.Click
        CreateConversionReport()
    End Sub

    Private Sub radSrc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Opens the log viewer modally for the destination server and database; Using disposes the
    ''' form once the dialog closes.
    ''' </summary>
    Private Sub ViewConversionLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewConversionLogToolStripMenuItem.Click
        Using f As New Conversions.frmLog
            f.ServerName = txtDestSql.Text
            f.DatabaseName = txtDestDatabase.Text
            f.ShowDialog()
        End Using
    End Sub

    Private Sub txtDate_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDate.Leave
        txtDate.Text = AutoFormatDate(txtDate.Text)
    End Sub

    Private Sub txtDate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDate.TextChanged

    End Sub

    ''' <summary>
    ''' Unlike the other log menu item, this one also hands the viewer
    ''' GlobalMethods.SharedConnection.
    ''' </summary>
    Private Sub ViewConversionLogToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewConversionLogToolStripMenuItem1.Click
        Using f As New Conversions.frmLog
        f.ServerName = txtDestSql.Text
        f.DatabaseName = txtDestDatabase.Text
        f.con = GlobalMethods.SharedConnection
        f.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Same source connection test as CheckSourceToolStripMenuItem_Click, for a second menu item.
    ''' </summary>
    Private Sub CheckSourceToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckSourceToolStripMenuItem1.Click
        Dim err As Boolean
        Dim server$, database$, constr$
        Dim con As OleDb.OleDbConnection

        server = txtSrcServer.Text
        database = txtSrcData.Text

        constr = "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;Initial Catalog=[database];Data Source=[server];"
        constr = Replace(Replace(constr, "[database]", database), "[server]", server)

        con = New OleDb.OleDbConnection
        con.ConnectionString = constr
        Try
            con.Open()
            con.Close()
        Catch ex As Exception
            err = True
        End Try

        If err Then
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Same destination connection test as CheckDestinationToolStripMenuItem_Click, for a second
    ''' menu item.
    ''' </summary>
    Private Sub CheckDestinationToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckDestinationToolStripMenuItem1.Click
        Dim err As Boolean
        Dim server$, database$, constr$
        Dim con As SqlConnection

        server = txtDestSql.Text
        database = txtDestDatabase.Text

        constr = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        constr = Replace(Replace(constr, "[database]", database), "[server]", server)

        con = New SqlConnection
        con.ConnectionString = constr
        Try
            con.Open()
            con.Close()
        Catch ex As Exception
            err = True
        End Try

        If err Then
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    Private Sub SaveServerSettingsToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveServerSettingsToolStripMenuItem1.Click
        SaveSettings()
    End Sub

    Private Sub BalancingReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BalancingReportToolStripMenuItem.Click
        CreateConversionReport()
    End Sub

    Private Sub ExitToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem1.Click
        Me.Close()
    End Sub

    Private Sub btnFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFile.Click
        If dlgFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' SafeFileName drops the folder, so txtDataFile receives only the name and extension.
            txtDataFile.Text = dlgFile.SafeFileName
        End If
    End Sub

    ''' <summary>
    ''' Sets the folder that the reports are written to.
    ''' </summary>
    Private Sub btnLog_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLog.Click
        If dlgFolder.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtLogFolder.Text = dlgFolder.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Sets the destination image folder; cancelling leaves the current value.
    ''' </summary>
    Private Sub btnDestImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDestImage.Click
        If dlgFolder.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtDestImages.Text = dlgFolder.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Each report menu item calls a Create method that opens and closes its own destination
    ''' connection.
    ''' </summary>
    Private Sub DocCountReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocCountReportToolStripMenuItem.Click
        CreateDocCountReport()
    End Sub

    Private Sub MarriageLicenseReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarriageLicenseReportToolStripMenuItem.Click
        CreateMarriageLicenseReport()
    End Sub

    Private Sub TitlesReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TitlesReportToolStripMenuItem.Click
        CreateTitlesReport()
    End Sub

    ''' <summary>
    ''' Lists the destination documents that have no images.
    ''' </summary>
    Private Sub miDocsWithoutImages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDocsWithoutImages.Click
        FindDocsWithoutImages()
    End Sub

    Private Sub grpDest_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TabPage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage2.Click

    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click

    End Sub


    Private Sub chkSearch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSearch.CheckedChanged

    End Sub
End Class
