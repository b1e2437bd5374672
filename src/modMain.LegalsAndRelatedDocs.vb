' Moves legal descriptions and related-document links from a source database into the destination
' SQL Server database, and drives the marriage license conversion. ConvertRelatedDocs and
' ConvertMarriageLicenses each open a reader over a whole source table, size a Status from the row
' count and pass each row to a per-row routine until the rows run out or the cancel box is ticked.
' ProcessLegalRecords and ProcessRelatedDocs handle one row each: they resolve the destination
' document, build domain objects through validators and hand them to DataController for storage.
' The per-row routines collect ConversionLog entries in a list and store them once at the end,
' even after a caught exception.
Imports ConversionStorage
Imports ConversionStorage.Domain
Imports Domain = ConversionStorage.Domain
Imports System.Math
Imports System.Security.Cryptography

Partial Module modMain


    ''' <summary>
    ''' Handles one source row. It resolves the destination document from the key field, then stores
    ''' one Legal for every non-empty comma piece of every "!" segment in the legal notes.
    ''' Subdivisions that are not found are created first. Any exception stops the rest of the row,
    ''' but legals already stored stay stored.
    ''' </summary>
    Public Sub ProcessLegalRecords(ByVal dataReader As Object, ByVal sqlDestConnection As SqlClient.SqlConnection, ByVal status As Status)

        Dim docID As Integer = 0
        Dim logWriter As New ConversionLogWriter(GlobalMethods.ConversionSections.Documents)
        Dim conversionLogs As New List(Of ConversionStorage.Domain.ConversionLog)
        ' Template log entry passed to the validators. Its DocID and DocNumber are filled in only
        ' after the document is resolved, so entries from the subdivision validator carry the
        ' document.
        Dim clog As New ConversionStorage.Domain.ConversionLog With {.ConversionSection = GlobalMethods.ConversionSections.Legals.ToString}

        Dim docNum As String = String.Empty
        Dim legalNote As String

        Try

            'Here is a sample of what the data looks like for the legal notes field
            'LOT 1 OAK HEIGHTS LTS 22-23 UNIT 1!LOT 1 OAK HEIGHTS LTS 22-23 UNIT 1, LOT 1, A-145!PORTION OF N 37A OF LTS 26 AND 37

            docNum = GlobalMethods.GetDataField(dataReader, legalDocKeyField)
            status.UpdateStatus("Converting legals for doc# " & docNum, False)
            docID = GlobalMethods.GetDocID(sqlDestConnection, docNum)

            ' A docID of 0 means no destination document matched the key, and the row is skipped
            ' without storing anything.
            If docID > 0 Then
                clog.DocID = docID
                clog.DocNumber = docNum

                legalNote = GlobalMethods.GetDataField(dataReader, legalNotesField)

                If Not String.IsNullOrEmpty(legalNote) Then
                    ' The sort counter starts from the value getLegalSort returns and is
                    ' incremented before each store. For example, if it returns 2, the first two
                    ' new pieces get sorts 3 and 4.
                    Dim i As Integer = GlobalMethods.getLegalSort(sqlDestConnection, docID)
                    ' With the sample above, the split on "!" gives three segments, and the split
                    ' on "," gives 1 + 3 + 1 pieces, so five legals are stored.
                    Dim legalStrings() As String = legalNote.Split("!")

                    Dim subd As String = ""
                    Dim block As String = ""
                    Dim lot As String = ""
                    Dim twp As String = ""
                    Dim range As String = ""
                    Dim section As String = ""
                    Dim abstract As String = ""
                    Dim survey As String = ""
                    Dim custom1 As String = ""
                    Dim custom2 As String = ""
                    Dim custom3 As String = ""
                    Dim customtemp As String = ""
                    For Each legalNote In legalStrings
                        Dim legals() As String = legalNote.Split(",")
                        For Each legalItem In legals
                            ' The emptiness test runs on the untrimmed piece, so a piece of only
                            ' spaces passes and is trimmed to an empty string.
                            If Not String.IsNullOrEmpty(legalItem) Then
                                legalItem = legalItem.Trim
                                ' Every field is cleared before parsing, so a value from the
                                ' previous piece cannot carry into a field the parser leaves
                                ' unset.
                                subd = ""
                                block = ""
                                lot = ""
                                twp = ""
                                range = ""
                                section = ""
                                abstract = ""
                                survey = ""
                                custom1 = ""
                                custom2 = ""
                                custom3 = ""
                                customtemp = ""
                                ' The arguments are positional and lot comes before block, so keep
                                ' this order if the parser's signature changes.
                                GlobalMethods.ParseLegalRemark(legalItem, subd, lot, block, custom2, customtemp, survey, abstract, section, twp, range, custom1, custom3)
                                Dim leg As New LegalsValidator
                                leg.setDocID(docID)
                                i += 1
                                leg.setLegalSort(i)
                                leg.setNotes(legalItem)
                                If Not String.IsNullOrEmpty(subd) Then
                                    ' An ID of 0 means the subdivision is not in the destination
                                    ' yet. It is validated and inserted, and then looked up again
                                    ' to get its new ID.
                                    Dim subID As Integer = GlobalMethods.GetSubID(sqlDestConnection, subd)
                                    If subID = 0 Then
                                        Dim sub1 As Domain.Subdivision
                                        Dim subVal As New SubdivisionsValidator
                                        subVal.setSubdivisionName(subd, True, conversionLogs, clog)
                                        sub1 = subVal.Validate()
                                        InsertSubdivision(sub1)
                                        subID = GlobalMethods.GetSubID(sqlDestConnection, subd)
                                    End If
                                    leg.setSubdivisionID(subID)
                                End If

                                ' Blocks are cut to their first four characters, with a form log
                                ' entry, so "12345" is stored as "1234".
                                If block.Length > 4 Then
                                    frmMain.WriteLogEntry("Doc#: " & docNum & " Block Longer than 4 Characters: " & block)
                                    block = block.Substring(0, 4)
                                End If

                                leg.setBlock(block, conversionLogs, clog)
                                ' A second lot value from the parser is joined to the first with a
                                ' comma. For example, lot "1" and customtemp "2" become "1,2", and
                                ' an empty lot simply takes "2".
                                If customtemp <> "" Then
                                    If lot = "" Then
                                        lot = customtemp
                                    Else
                                        lot += "," & customtemp
                                    End If
                                End If
                                leg.setLot(lot, conversionLogs, clog)
                                leg.setTwp(twp, conversionLogs, clog)
                                leg.setRange(range, conversionLogs, clog)

                                ' Sections are cut to two characters in the same way, so "123"
                                ' becomes "12".
                                If section.Length > 2 Then
                                    frmMain.WriteLogEntry("Doc#: " & docNum & " Section Longer than 2 Characters: " & section)
                                    section = section.Substring(0, 2)
                                End If

                                leg.setSection(section, conversionLogs, clog)

                                leg.setCustom1(section, conversionLogs, clog)
                                leg.setCustom2(custom2, conversionLogs, clog)
                                leg.setCustom3(custom3, conversionLogs, clog)

                                ' The abstract number is set only when the text is numeric.
                                ' Otherwise the value is only written to the form log, and the
                                ' legal is still stored without it.
                                If Not String.IsNullOrEmpty(abstract) Then
                                    If IsNumeric(abstract) Then
                                        leg.setAbstractNumber(CInt(abstract))
                                    Else
                                        frmMain.WriteLogEntry("Doc#: " & docNum & " Invalid Abstract not numeric: " & abstract)
                                    End If
                                End If
                                leg.setSurveyName(survey, conversionLogs, clog)
                                ' Validate turns the collected setter values into the Legal entity
                                ' that is stored.
                                Dim l As Legal = leg.Validate()
                                DataController.legals.StoreLegal(l)
                            End If
                        Next
                    Next
                End If
            End If
        Catch ex As Exception
            ' The exception is written straight away through LogException. The conversionLogs
            ' gathered so far are still flushed below.
            ConversionLogWriter.LogException(docID, docNum, GlobalMethods.ConversionSections.Legals, "Exception occurred while writing legal record", ex, GlobalMethods.EventType.Exception)
        End Try

        ' Runs after the Try block, so validator logs from pieces handled before a failure are
        ' still saved.
        If conversionLogs.Any() Then
            DataController.ConversionLogProvider.StoreConversionLogs(conversionLogs)
            conversionLogs.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Reads the related-docs table through OleDb when radDb is checked and through ODBC otherwise.
    ''' The rows are filled into a DataTable only to count them, and then the same command is run
    ''' again as a reader.
    ''' </summary>
    Public Sub ConvertRelatedDocs(ByVal conSrc As Object, ByVal sqlDestConnection As SqlClient.SqlConnection)
        Dim srcCommand As Object

        Dim da As Object
        Dim dt As New DataTable
        Dim sqlDestCommand As New SqlClient.SqlCommand

        Dim SQL As String
        Dim tableName As String = String.Empty
        Dim status As Status
        Dim recCount As Integer

        If frmMain.radDb.Checked Then
            srcCommand = New OleDb.OleDbCommand
            da = New OleDb.OleDbDataAdapter
        Else
            srcCommand = New Odbc.OdbcCommand
            da = New Odbc.OdbcDataAdapter
        End If

        tableName = relatedDocsTable

        ' srcCommand and da are declared As Object, so these property sets and the later
        ' executeReader calls are late bound and work for either provider.
        srcCommand.Connection = conSrc

        sqlDestCommand.Connection = sqlDestConnection

        SQL = "SELECT * FROM " & tableName
        srcCommand.CommandText = SQL
        da.SelectCommand = srcCommand
        da.Fill(dt)
        recCount = dt.Rows.Count

        ' Status is sized from the DataTable row count, which is what incrementCount progresses
        ' against.
        status = New Status(recCount)
        If frmMain.radDb.Checked Then
            Dim dataReader As OleDb.OleDbDataReader = srcCommand.executeReader()

            ' Because And does not short-circuit, Read is called on each pass before the cancel
            ' flag is tested.
            While dataReader.Read() And Not frmMain.CheckBoxCancel.Checked
                status.incrementCount()

                ProcessRelatedDocs(dataReader, sqlDestConnection, status)
            End While

            dataReader.Close()
        Else
            Dim dataReader As Odbc.OdbcDataReader = srcCommand.executeReader()

            While dataReader.Read() And Not frmMain.CheckBoxCancel.Checked
                status.incrementCount()

                ProcessRelatedDocs(dataReader, sqlDestConnection, status)
            End While

            dataReader.Close()
        End If


        sqlDestCommand.Dispose()
        srcCommand.Dispose()

    End Sub

    ''' <summary>
    ''' Builds one related-document link for a source row. It sets a related number, a book/page
    ''' pair, or both, and stores the link only when at least one was present.
    ''' </summary>
    Public Sub ProcessRelatedDocs(ByVal dataReader As Object, ByVal sqlDestconnection As SqlClient.SqlConnection, ByVal status As Status)
        Dim conversionLogs As New List(Of ConversionStorage.Domain.ConversionLog)
        Dim docID As Integer = 0
        Dim docKey As String = String.Empty
        Dim relatedDocID As Integer = 0

        Dim relatedDocValidator As New RelatedDocsValidator
        Dim relHasData As Boolean = False

        Try
            docKey = GlobalMethods.GetDataField(dataReader, relatedDocKeyField)
            status.UpdateStatus("Converting related documents for doc key " & docKey, False)
            ' The source key is resolved to a destination document ID through GetKeyId.
            docID = GlobalMethods.GetKeyId(sqlDestconnection, docKey)

            Dim book As String
            Dim page As String
            Dim year As String
            Dim num As String

            relatedDocValidator.setDocID(docID)
            relatedDocValidator.setDocID(docID)
            num = GlobalMethods.GetDataField(dataReader, relatedDocNumField)
            year = GlobalMethods.GetDataField(dataReader, relatedDocYearField)
            ' When a year is present it is put before the number. For example, year "1998" and
            ' number "123" become "1998123". Without a year, the number alone is used if it is not
            ' blank.
            If Not String.IsNullOrWhiteSpace(year) Then
                relatedDocValidator.setRelatedDocNumber(year & num, True, conversionLogs, Nothing)
                relHasData = True
            Else
                If Not String.IsNullOrWhiteSpace(num) Then
                    relatedDocValidator.setRelatedDocNumber(num, True, conversionLogs, Nothing)
                    relHasData = True
                End If
            End If

            book = GlobalMethods.GetDataField(dataReader, relatedBook1Field)
            page = GlobalMethods.GetDataField(dataReader, relatedPage1Field)
            ' Book and page are set together when either one is non-blank, so a lone page still
            ' marks the row as having data.
            If Not String.IsNullOrWhiteSpace(book) Or Not String.IsNullOrWhiteSpace(page) Then
                relatedDocValidator.setRelatedBook(book)
                relatedDocValidator.setRelatedPage(page)
                relHasData = True
            End If

            If relHasData Then
                Dim relDoc As New Domain.RelatedDocument
                relDoc = relatedDocValidator.Validate()
                ' If the related number already exists in the destination, the link is stored by
                ' ID and the number, book and page are blanked, so only the ID reference remains.
                relatedDocID = GlobalMethods.GetKeyId(sqlDestconnection, relDoc.RelatedDocNumber)
                If relatedDocID > 0 Then
                    relDoc.RelatedDocID = relatedDocID
                    relDoc.RelatedDocNumber = String.Empty
                    relDoc.RelatedBook = String.Empty
                    relDoc.RelatedPage = String.Empty
                End If

                DataController.relatedDocs.StoreRelatedDoc(relDoc)
            End If

        Catch ex As Exception
            ' The exception is recorded as a log entry in the same list with only the message, so
            ' it is stored by the flush below. DocNumber is fixed to "Unknown" because the entry
            ' has only the ID.
            Dim errLog As New ConversionLog

            errLog.DocID = docID
            errLog.DocNumber = "Unknown"
            errLog.OriginalValue = String.Empty
            errLog.NewValue = String.Empty
            errLog.Exception = ex.Message
            errLog.InnerException = String.Empty
            errLog.Comment = "Exception occurred writing related record"
            errLog.ConversionSection = GlobalMethods.ConversionSections.Related.ToString
            errLog.Type = GlobalMethods.EventType.Exception.ToString

            conversionLogs.Add(errLog)

        End Try

        ' Runs whether or not an exception occurred, so validator logs and the error entry are
        ' saved together.
        If conversionLogs.Any Then
            DataController.ConversionLogProvider.StoreConversionLogs(conversionLogs)
            conversionLogs.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Always reads the marriage license table over ODBC, regardless of radDb. It works out the
    ''' image folders and the copy/move mode once, then passes them to ProcessMarriageLicense for
    ''' every row.
    ''' </summary>
    Public Sub ConvertMarriageLicenses(ByVal conSrc As Object, ByVal sqlDestConnection As SqlClient.SqlConnection)
        Dim dataReader As Odbc.OdbcDataReader
        Dim srcCommand As Object
        Dim countCmd As Object
        Dim da As Object
        Dim dt As New DataTable
        Dim tableName As String = String.Empty
        Dim sqlDestCommand As New SqlClient.SqlCommand
        Dim marriagesImageRoot As String
        Dim imageAction As GlobalMethods.CopyOrMoveImage
        Dim status As Status
        Dim recCount As Integer = 0
        Dim SQL As String

        srcCommand = New Odbc.OdbcCommand
        countCmd = New Odbc.OdbcCommand
        da = New Odbc.OdbcDataAdapter
        tableName = marriageLicensesTable
        Dim conversionLogs As New List(Of ConversionStorage.Domain.ConversionLog)

        srcCommand.Connection = conSrc
        countCmd.Connection = conSrc
        sqlDestCommand.Connection = sqlDestConnection

        marriagesImageRoot = frmMain.txtDestImages.Text & ""
        ' Makes sure the destination root ends in a backslash. An empty text box gives just "\".
        If String.IsNullOrEmpty(marriagesImageRoot) OrElse Not marriagesImageRoot.EndsWith("\") Then marriagesImageRoot += "\"

        ' Move takes priority, then copy-with-skip, and any other radio state falls back to
        ' copy-with-overwrite.
        If frmMain.radMove.Checked Then
            imageAction = GlobalMethods.CopyOrMoveImage.Move
        ElseIf frmMain.radCopySkip.Checked Then
            imageAction = GlobalMethods.CopyOrMoveImage.CopySkip
        Else
            imageAction = GlobalMethods.CopyOrMoveImage.CopyOverwrite
        End If

        SQL = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'"
        sqlDestCommand.CommandText = SQL
        ' The source image root is the destination's resource_path option plus "\Images\". A
        ' missing option row yields only "\Images\".
        Dim sourceRootFolder As String = sqlDestCommand.ExecuteScalar() & "\Images\"

        SQL = "SELECT * FROM " & tableName
        srcCommand.CommandText = SQL

        ' A COUNT(*) query is used when the application is network deployed or the data-table box
        ' is unchecked. Otherwise the whole table is filled with CommandTimeout 0, which removes
        ' the time limit. Val of the concatenated result turns a null count into 0.
        If System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed Or Not frmMain.chkDataTable.Checked Then
            SQL = "SELECT COUNT(*) FROM " & tableName
            countCmd.CommandText = SQL
            recCount = Val(countCmd.ExecuteScalar & "")
        Else
            da.SelectCommand = srcCommand
            da.SelectCommand.CommandTimeout = 0

            da.Fill(dt)
            recCount = dt.Rows.Count()
        End If

        status = New Status(recCount)

        dataReader = srcCommand.executeReader()

        While dataReader.Read() And Not frmMain.CheckBoxCancel.Checked
            status.incrementCount()

            ' conversionLogs is created once and shared by every row's call. The image source
            ' folder is marriagesSourceImageFolder under the destination root.
            ProcessMarriageLicense(dataReader, sqlDestConnection, sqlDestCommand, status, conversionLogs, marriagesImageRoot & marriagesSourceImageFolder, sourceRootFolder, imageAction)
        End While

        ' The reader is closed before the command is disposed, including after a cancel stops the
        ' loop early.
        dataReader.Close()

        srcCommand.Dispose()

        sqlDestCommand.Dispose()

    End Sub
End Module
