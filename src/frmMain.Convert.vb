' Runs a data conversion from delimited text files, read through the ODBC text driver, into a SQL
' Server database, and fills field-mapping variables for test runs. Convert reads its settings
' from the form's text boxes and opens the SQL Server connection. It creates the ConversionKey,
' ConversionLog and ConvReviewMissingDocsDB tables when they are absent, then opens the text logs
' and the ODBC source. It calls the modMain converter of each checked section in a fixed order,
' passing both connections, and marks each section's start and end in ConversionLog and the text
' log. SetTestVariableValues chooses between the OLE and ODBC mapping sets, and the OLE setters
' assign fixed table and column names to shared variables.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Data.Odbc
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Functions"

    ''' <summary>
    ''' Every setting is read from the text boxes once at the start, so edits made while a
    ''' conversion runs have no effect on it.
    ''' </summary>
    Public Sub Convert()
        Dim oOdbcConnection As OdbcConnection

        Dim sSourceServer As String
        Dim sSourceData As String
        Dim sDestSql As String
        Dim sDestDatabase As String
        Dim logFolder As String
        Dim sSourceFiles As String
        Dim sConnectString As String
        Dim oConnection As SqlConnection
        Dim sSql As String
        Dim oCommand As SqlCommand
        sSourceServer = txtSrcServer.Text
        sSourceData = txtSrcData.Text
        sDestSql = txtDestSql.Text
        sDestDatabase = txtDestDatabase.Text
        logFolder = txtLogFolder.Text
        sSourceFiles = txtSrcFiles.Text
        ' Built by token replacement with Windows authentication. With "SQL01" in txtDestSql and
        ' "Recorder" in txtDestDatabase this gives "Data Source=SQL01;Initial
        ' Catalog=Recorder;Integrated Security=SSPI;". The server name comes from txtDestSql, not
        ' from sSourceServer.
        sConnectString = Replace(Replace("Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;", "[database]", sDestDatabase), "[server]", sDestSql)

        ' The connection is opened before the Try. If Open throws, the Finally never runs, and at
        ' that point the cursor, form state and log files have not yet been changed.
        oConnection = New SqlConnection(sConnectString)
        oConnection.Open()
        Try
        'Set the server & database where the conversion data is stored.
        ConversionStorage.DataController.CreateConnectionString(sDestSql, sDestDatabase)

        If Not sSourceFiles.EndsWith("\") Then sSourceFiles = sSourceFiles & "\"
        ' The connection object is created inside the Try. If anything before this line throws,
        ' the variable is still Nothing, and the IsNothing check in the Finally depends on that.
        oOdbcConnection = New OdbcConnection()
        sSourceFiles = txtSrcFiles.Text
        oOdbcConnection.ConnectionString = "Driver={Microsoft Text-Treiber (*.txt; *.csv)};dbq=" & sSourceFiles

        'Building our ConversionKey Lookup table if it doesn't already exist.
        If GlobalMethods.HasConversionTable(oConnection, "ConversionKey") = False Then

            ' This block runs only when the check reports the table missing, so a rerun keeps the
            ' key rows already stored. DocID is an int, while DocumentID and AttachmentID are
            ' varchar(50).
            sSql = String.Empty
            oCommand = New SqlCommand
            oCommand.Connection = oConnection
            sSql = "CREATE TABLE ConversionKey ([DocID] int, [DocumentID] varchar(50), [Department] varchar(50), [AttachmentID] varchar(50))"
            oCommand.CommandText = sSql
            oCommand.ExecuteNonQuery()
            ' The index leads with DocumentID, so lookups on DocumentID alone can use it. The name
            ' idxID is reused on the other two tables, which SQL Server allows because index names
            ' are scoped to their table.
            sSql = "CREATE INDEX idxID ON ConversionKey (DocumentID, DocID)"
            oCommand.CommandText = sSql


            oCommand.ExecuteNonQuery()
        End If

        'Adding data logging.
        'Creating the ConversionLog table if it doesn't exist.
        If GlobalMethods.HasConversionTable(oConnection, "ConversionLog") = False Then
            Dim sSqlString As String
            sSqlString = String.Empty
            Dim oCommand1 As SqlCommand
            oCommand1 = New SqlCommand
            oCommand1.Connection = oConnection
            ' LogId is an IDENTITY clustered primary key, so rows are numbered and ordered as they
            ' are inserted. The varchar(MAX) columns hold original values, new values and
            ' exception text of any length.
            sSqlString = "CREATE TABLE ConversionLog ([DocNumber] varchar(50), [ConversionSection] varchar(50), [Type] varchar(50), [EventTime] DateTime, [ActionTaken] varchar(50), [Corrected] bit, " +
                "[Comment] varchar(255), [OriginalValue] varchar(MAX), [NewValue] varchar(MAX), [Exception] varchar(MAX), " +
                "[InnerException] varchar(MAX), [DocID] int,[LogId] int IDENTITY(1,1) NOT NULL,  CONSTRAINT [PK_ConversionLog] PRIMARY KEY CLUSTERED ([LogId] ASC))"

            oCommand1.CommandText = sSqlString
            oCommand1.ExecuteNonQuery()
            sSqlString = "CREATE INDEX idxID ON ConversionLog (DocID, DocNumber)"
            oCommand1.CommandText = sSqlString
            oCommand1.ExecuteNonQuery()
            ' The option is set only in the run that creates ConversionLog. Later runs find the
            ' table already present and skip this whole block.
            GlobalMethods.SetOption("conversion_data_enabled", "yes", oConnection, Nothing)
            oCommand1.Dispose()

        End If

        'Add a table which the reviewer's interface will use to find missing docs.
        If GlobalMethods.HasConversionTable(oConnection, "ConvReviewMissingDocsDB") = False Then
            Dim sSqlString As String
            sSqlString = String.Empty
            Dim oCMD As New SqlCommand
            oCMD.Connection = oConnection
            ' DocNumber and both next-number columns are varchar(20), narrower than the
            ' varchar(50) used for document numbers in ConversionLog. Longer values are rejected
            ' by SQL Server when they are inserted.
            sSqlString = "CREATE TABLE ConvReviewMissingDocsDB ([ID] int IDENTITY(1,1) NOT NULL, [DocNumber] varchar(20), " + _
                "[ExpectedNextDocNumber] varchar(20), [NextDocNumber] varchar(20), [Book] varchar(30), [Page] varchar(10), " + _
                "[VolCert] varchar(10), [DocID] int, [DepartmentID] int, [RecordingDate] datetime " + _
                "CONSTRAINT [PK_ConvReviewMissingDocsDB] PRIMARY KEY CLUSTERED([ID] ASC))"
            oCMD.CommandText = sSqlString
            oCMD.ExecuteNonQuery()
            ' The composite index begins with DocID, so searches by DocID, or by DocID and
            ' DocNumber, can use it.
            sSqlString = "CREATE INDEX idxID ON ConvReviewMissingDocsDB (DocID, DocNumber, RecordingDate)"
            oCMD.CommandText = sSqlString
            oCMD.ExecuteNonQuery()
            oCMD.Dispose()

        End If

        'set the mouse pointer
        Me.Cursor = Cursors.WaitCursor

        'set the form state
        SetFormState(False)

        'open the log file
        If Not logFolder.EndsWith("\") Then logFolder = logFolder & "\"
        ' FileMode.Create truncates an existing file, so each run replaces the previous log. For
        ' example, "C:\Logs" becomes "C:\Logs\ConversionLog.txt" once the backslash is added. The
        ' stream and writer are held in shared GlobalMethods fields rather than locals.
        GlobalMethods.mLogFileFileStream = New FileStream(logFolder & "ConversionLog.txt", FileMode.Create)
        GlobalMethods.mLogFileStreamWriter = New StreamWriter(GlobalMethods.mLogFileFileStream)

        'Creating a separate log file for documents.
        If chkDocs.Checked = True Then
            ' The document log is created only when Documents is checked. The close near the end
            ' tests chkDocs the same way, so the two conditions must stay in step.
            GlobalMethods.mDocumentLogFileFileStream = New FileStream(logFolder & "DocumentsConversionLog.txt", FileMode.Create)
            GlobalMethods.mDocumentLogFileStreamWriter = New StreamWriter(GlobalMethods.mDocumentLogFileFileStream)
        End If


        'Adding data logging.- Conversion Data
        GlobalMethods.WriteConversionLog(0, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, "Begin conversion", GlobalMethods.ConversionSections.Conversion.ToString(), GlobalMethods.EventType.Start_Conversion.ToString().Replace("_", " "))
        'write a line to the text log
        WriteLogEntry("Begin conversion [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")

        'open the ODBC connection

        Dim oComSrc As Object

        ' The converters take the source as Object. Every section receives this same ODBC
        ' connection, which is opened once below and closed only in the Finally.
        oComSrc = oOdbcConnection

        ' dbq names a folder. The text driver exposes each file in that folder as a table, so the
        ' converters can query the source files by file name.
        oOdbcConnection.ConnectionString = "Driver={Microsoft Text-Treiber (*.txt; *.csv)};dbq=" & sSourceFiles
        oOdbcConnection.Open()

        'convert instruments table
        If chkInst.Checked Then
            ' Every section follows the same pattern: a Start Section row, a text log line, the
            ' converter call, then an End Section row. Underscores in the enum name are replaced,
            ' so Start_Section is logged as "Start Section". An exception in the converter skips
            ' that section's end row.
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Converting Instruments", GlobalMethods.ConversionSections.Instruments.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))
            Me.WriteLogEntry("Converting instruments...")
            modMain.ConvertInstruments(oComSrc, oConnection)
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Instruments", GlobalMethods.ConversionSections.Instruments.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))


            Me.WriteLogEntry("Finished instruments")
        End If

        'convert subdivisions table
        If chkSubdiv.Checked Then
            ' Subdivisions and customers are both logged under the Lookups section, so only the
            ' Comment text separates their rows in ConversionLog.
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Converting Subdivisions", GlobalMethods.ConversionSections.Lookups.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))
            Me.WriteLogEntry("Converting subdivisions...")
            modMain.ConvertSubdivisions(oComSrc, oConnection)
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Subdivisions", GlobalMethods.ConversionSections.Lookups.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))

            Me.WriteLogEntry("Finished subdivisions")
        End If

        'convert customers table
        If chkCust.Checked Then
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Converting Customers", GlobalMethods.ConversionSections.Lookups.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))
            Me.WriteLogEntry("Converting Customers...")
            modMain.ConvertCustomers(oComSrc, oConnection)
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Customers", GlobalMethods.ConversionSections.Lookups.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))


            Me.WriteLogEntry("Finished Customers")
        End If

        'convert documents table
        If chkDocs.Checked Then
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Converting Documents", GlobalMethods.ConversionSections.Documents.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))
            Me.WriteLogEntry("Converting documents...")
            modMain.ConvertDocuments(oComSrc, oConnection)
            ' No "Finished" line goes to the text log for documents; the end of this section is
            ' recorded only as the End Section row.
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Documents", GlobalMethods.ConversionSections.Documents.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))
        End If

        'convert parties tables
        If chkNames.Checked Then
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Converting Parties", GlobalMethods.ConversionSections.Parties.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))
            Me.WriteLogEntry("Converting parties...")
            modMain.ConvertParties(oComSrc, oConnection)
            ' As with documents, the end of the parties section appears only in ConversionLog, not
            ' in the text log.
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Parties", GlobalMethods.ConversionSections.Parties.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))

        End If

        'convert legals
        If chkLegal.Checked Then
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Converting Legals", GlobalMethods.ConversionSections.Legals.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))
            WriteLogEntry("Converting legals...")
            modMain.ConvertLegals(oComSrc, oConnection)
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Legals", GlobalMethods.ConversionSections.Legals.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))

        End If

        'convert births and deaths
        If chkBirthDeath.Checked Then
            ' Births and deaths together, and births alone below, share the Birth section value.
            ' Only the Comment text tells their rows apart.
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Converting Births and Deaths", GlobalMethods.ConversionSections.Birth.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))

            WriteLogEntry("Converting births and deaths...")
            modMain.ConvertBirthAndDeaths(oComSrc, oConnection)
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Births and Deaths", GlobalMethods.ConversionSections.Birth.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))

        End If

        'convert births
        If chkBirth.Checked Then
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Converting Births", GlobalMethods.ConversionSections.Birth.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))
            WriteLogEntry("Converting births...")
            modMain.ConvertBirth(oComSrc, oConnection)
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Births", GlobalMethods.ConversionSections.Birth.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))

        End If

        'convert brands
        If chkBrands.Checked Then
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Converting Brands", GlobalMethods.ConversionSections.Brands.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))

            WriteLogEntry("Converting brands...")
            ' The Brands checkbox runs ConvertMarksNBrands, which is given the same two
            ' connections as the other sections.
            modMain.ConvertMarksNBrands(oComSrc, oConnection)
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Brands", GlobalMethods.ConversionSections.Brands.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))

        End If

        'convert Deaths
        If chkDeath.Checked Then
            ' Deaths alone log under the Death section, while the combined births-and-deaths run
            ' above logs under Birth.
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Converting Deaths", GlobalMethods.ConversionSections.Death.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))
            WriteLogEntry("Converting deaths...")

            modMain.ConvertDeath(oComSrc, oConnection)

            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Deaths", GlobalMethods.ConversionSections.Death.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))

        End If

        'convert Marriage Licenses
        If chkML.Checked Then
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Converting Marriage Licenses", GlobalMethods.ConversionSections.Marriage.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))

            WriteLogEntry("Converting marriage licenses...")
            modMain.ConvertMarriageLicenses(oComSrc, oConnection)
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Marriage Licenses", GlobalMethods.ConversionSections.Marriage.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))

        End If
        If chkConvMilitary.Checked Then
            ' Military discharges get their own Military section value and follow the same start,
            ' convert, end pattern.
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Converting Military Discharges", GlobalMethods.ConversionSections.Military.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))

            WriteLogEntry("Converting Military Discharges...")
            modMain.ConvertMilitary(oComSrc, oConnection)
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Military Discharges", GlobalMethods.ConversionSections.Military.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))

        End If
        'split images
        If chkSplitImages.Checked Then
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Splitting Images", GlobalMethods.ConversionSections.SplitImages.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))

            WriteLogEntry("Splitting images...")
            ' Image splitting takes neither connection and runs before image conversion whenever
            ' both boxes are checked.
            modMain.SplitImages()
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Splitting Images", GlobalMethods.ConversionSections.SplitImages.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))
        End If

        'convert images
        If chkImages.Checked Then
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Converting Images", GlobalMethods.ConversionSections.Images.ToString(), GlobalMethods.EventType.Start_Section.ToString().Replace("_", " "))

            WriteLogEntry("Converting images...")
            ' Images are converted last of all the sections, after every record section and after
            ' splitting.
            modMain.ConvertImages(oComSrc, oConnection)
            GlobalMethods.WriteConversionLog(0, "", "", "", "", "", "Finished Converting Images", GlobalMethods.ConversionSections.Images.ToString(), GlobalMethods.EventType.End_Section.ToString().Replace("_", " "))

        End If

        ' An exception from any section skips the end row and the completion message; the Finally
        ' below still closes the log writers, restores the cursor and form state and closes the
        ' connections.
        GlobalMethods.WriteConversionLog(0, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, "End conversion", GlobalMethods.ConversionSections.Conversion.ToString(), GlobalMethods.EventType.End_Conversion.ToString().Replace("_", " "))
        'close the log file
        Me.WriteLogEntry("End conversion [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]" & Environment.NewLine & Environment.NewLine)
        GlobalMethods.mLogFileStreamWriter.Flush()
        GlobalMethods.mLogFileStreamWriter.Close()
        ' The check uses chkDocs because the document writer is created only when that box was
        ' checked at the start.
        If chkDocs.Checked = True Then
            GlobalMethods.mDocumentLogFileStreamWriter.Flush()
            GlobalMethods.mDocumentLogFileStreamWriter.Close()
        End If

        'show the completion message
        Dim oStatus As Status = New Status(0)
        ' The completion message is shown only when every checked section returned without
        ' throwing.
        oStatus.UpdateMessage("Conversion complete!", True)

        Finally
        ' After a failure the writers of this run may still be open (Close flushes them; closing a
        ' closed one does nothing).
        If GlobalMethods.mLogFileStreamWriter IsNot Nothing Then GlobalMethods.mLogFileStreamWriter.Close()
        ' The field is shared, so it can still hold a writer from an earlier run with documents
        ' checked even when chkDocs is now off. Closing it again has no effect.
        If GlobalMethods.mDocumentLogFileStreamWriter IsNot Nothing Then GlobalMethods.mDocumentLogFileStreamWriter.Close()

        'release the mouse pointer
        Me.Cursor = Cursors.Default

        'reset the form state
        SetFormState(True)

        'release the connections to the database
        ' Only the ODBC source and the SQL Server connection are ever opened in this method, so
        ' only those two are closed here.
        If Not IsNothing(oOdbcConnection) Then
            ' The connection is Nothing only when an exception occurred before it was created.
            oOdbcConnection.Close()
            oOdbcConnection.Dispose()
        End If
        ' This connection is always assigned here, because the Try begins only after Open has
        ' succeeded.
        oConnection.Close()
        oConnection.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' When radDb is checked the OLE mapping set is applied; otherwise the ODBC set is. The message
    ''' box tells the user which set was applied.
    ''' </summary>
    Public Sub SetTestVariableValues()
        'Sets the test variables based on the connection choice.
        If radDb.Checked = True Then
            SetOLEVariables()
            MessageBox.Show("Conversion Variables set with testing values for OLE Connection.")
        Else
            SetODBCVariables()
            MessageBox.Show("Conversion Variables set with testing values for ODBC Connection.")
        End If

    End Sub

    ''' <summary>
    ''' Applies every OLE mapping group in a single call. SetTestVariableValues uses it when the
    ''' database option is selected.
    ''' </summary>
    Public Sub SetOLEVariables()
        'Calling each Sub to set conversion variables.
        SetOLELookupVariables()
        SetOLEDocumentVariables()
        SetOLEPartyVariables()
        SetOLELegalVariables()
        SetOLERelatedVariables()
        SetOLEImageVariables()
        SetOLEMarriageVariables()
        SetOLEBirthVariables()
        SetOLEDeathVariables()
        SetOLEBrandVariables()
        SetOLEOtherVariables()
    End Sub

    Public Sub SetOLELookupVariables()
        ' The square brackets quote the table name because it contains a hyphen, as SQL requires
        ' for such identifiers.
        instrumentsTable = "[Codes-Docs]"
        instrumentCodeField = "Code"
        instrumentNameField = "Description"

        'subdivision variables
        subdivisionsTable = ""
        subdivNameField = ""
        subdivCodeField = ""
        subdivDescField = ""

        customersTable = ""
    End Sub

    Public Sub SetOLEDocumentVariables()
        ' Documents are read from General. sBackupDocNumberField and sDocLinkKeyField both name
        ' the Key column, while sDocNumberField names Doc#. The return address is taken from
        ' Address1 to Address3, City, State and Zip.
        documentsTable = "General"
        docInstNameField = ""
        docInstCodeField = "Type"
        docBookField = "Book"
        docPageField = "Page"
        docVolField = ""
        sDocNumberField = "Doc#"
        sBackupDocNumberField = "Key"
        sDocLinkKeyField = "Key"
        recordDateField = "RecDate"
        recordTimeField = ""
        recordTimeAorP = ""
        documentDateField = "SignDate"
        pagesField = "Pages"
        createByField = ""
        createDateTimeField = ""
        modifiedDateTimeField = "LastModDate"

        feeField = "" 'Not being converted
        considerationField = ""
        mortgageAmountField = ""
        docCustomerIdField = ""
        receiveFromField = ""
        returnToField = ""
        returnAdd1Field = "Address1"
        returnAdd2Field = "Address2"
        returnAdd3Field = "Address3"
        returnCityField = "City"
        returnStateField = "State"
        returnZipField = "Zip"
        returnDateField = "ReturnDate"
        docNotesField = ""
        docNote1Field = ""
        docNote2Field = ""
        docNote3Field = ""
        uccDescField = ""
        fileNumberField = ""
        docTitleNumberField = ""
        releasedByField = ""
        expirationDateField = ""
        validatedDateField = ""
        voidField = ""
        eRecordedField = ""
    End Sub

    Public Sub SetOLEPartyVariables()

        ' All three party table variables name the same Parties table. The grantor and grantee
        ' name fields both point at its Name column, and sPartyTypeField names PT.
        grantorsTable = "Parties"
        granteesTable = "Parties"
        partiesTable = "Parties"
        sPartyDocKeyField = "Key"
        sPartyTypeField = "PT"
        sPartyNameField = "Name"
        sPartySortField = ""
        sGrantorType = "1"
        sGrantorNameField = "Name"
        sGrantorAddress1Field = ""
        sGrantorAddress2Field = ""
        sGrantorAddress3Field = ""
        sGrantorCityField = ""
        sGrantorStateField = ""
        sGrantorZipField = ""
        sGranteeType = "2"
        sGranteeNameField = "Name"
        sGranteeAddress1Field = ""
        sGranteeAddress2Field = ""
        sGranteeAddress3Field = ""
        sGranteeCityField = ""
        sGranteeStateField = ""
        sGranteeZipField = ""
    End Sub

    Public Sub SetOLELegalVariables()

        ' Legals link back through Key, the same column name used for the document, party and
        ' related-record links. The lot value comes from GovUnit and the abstract number from
        ' Parcel.
        legalsTable = "Properties"
        parcelsTable = ""
        legalDocKeyField = "Key"
        legalCityField = ""
        legalSubdivisionField = "Plat"
        legalBlockField = "Block"
        legalLotField = "GovUnit"
        legalTwpField = "Town"
        legalRgeField = "Range"
        legalSecField = "Section"
        legalNotesField = ""
        legal1Field = ""
        legal2Field = ""
        legal3Field = ""
        legalPageField = ""
        legalAbstractNumberField = "Parcel"
        legalSurveyNameField = ""
        legalSortOrderField = ""
    End Sub

    Public Sub SetOLERelatedVariables()

        ' Related records come from Referrals, matched on Key, with Book and Page as the first
        ' related book and page columns.
        relatedDocsTable = "Referrals"
        relatedDocKeyField = "Key"
        relatedDocNumField = ""
        relatedBook1Field = "Book"
        relatedPage1Field = "Page"
        relatedVolField = ""

    End Sub

    Public Sub SetOLEImageVariables()
        imagesTable = ""
        sImageDocumentNumField = ""
        sImageVolumeField = ""
        sImagePageField = ""
        sImagelocation1Field = ""
        sImageFileNameField = ""
        sImagePageNumberField = ""

        'variables used to set up the source image folders
        realPropertySourceImageFolder = "Real Property"
        birthSourceImageFolder = "Births Index"
        brandsSourceImageFolder = "Brands"
        deathSourceImageFolder = "Deaths Index"
        marriagesSourceImageFolder = "Marriages"
    End Sub


#End Region


End Class
