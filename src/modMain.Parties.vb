' Copies document, party and legal records from an ODBC source into the destination database
' through DataController. ConvertParties and ConvertLegals share one pattern: get a row count for
' the progress Status, then stream the source table with a reader and pass each row to a per-row
' routine. ProcessParties turns one source row into grantor and grantee Party records by splitting
' "!"-delimited name and title fields, validating each name and storing it. Conversion log entries
' for a party row go into a list shared across rows and are written out after each row.
Imports System.Data.Odbc
Imports ConversionStorage
Imports ConversionStorage.Domain

Partial Module modMain

#Region " ***Functions*** "

    ''' <summary>
    ''' Returns the new Documents record ID, or 0 when storing failed, so callers can tell a failed
    ''' insert from a real ID.
    ''' </summary>
    Public Function InsertDocRecord(ByVal con As SqlClient.SqlConnection, ByVal document As Document) As Integer
        ' ''******************************************************************************************
        ' ''Writes out each record to the database.  If an exception occurs during the call to store, then a row
        ' ''is added to the conversion log table and processing continues.
        ' ''******************************************************************************************
        Try
            DataController.Documents.StoreDocument(document)
            ' The ID is looked up separately on con after StoreDocument returns, so the result
            ' depends on GetNewRecordID seeing the row just written.
            Return GlobalMethods.GetNewRecordID(con, "Documents")
        Catch ex As Exception
            ' DocID is logged as 0 because no record ID exists for a failed insert; inner
            ' exception text is included only when one is present.
            GlobalMethods.WriteConversionLog(0, document.DocNumber, String.Empty, String.Empty, ex.Message, If(ex.InnerException IsNot Nothing, ex.InnerException.ToString(), String.Empty), "Exception occurred writing document record", GlobalMethods.ConversionSections.Documents.ToString, GlobalMethods.EventType.Exception.ToString)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Reads every row of partiesTable over conSrc and converts each one through ProcessParties,
    ''' stopping early when the cancel checkbox is ticked.
    ''' </summary>
    Public Sub ConvertParties(ByVal conSrc As Object, ByVal sqlDestConnection As SqlClient.SqlConnection)
        ' Declared As Object, so members such as Connection, ExecuteScalar and Fill are resolved
        ' late-bound at run time.
        Dim dataAdapter, SrcPartyCmd As Object
        Dim cmd As New SqlClient.SqlCommand
        Dim dataTable As New DataTable
        Dim partyCountCmd As Object
        Dim rstParty As OdbcDataReader
        ' One list is shared by every ProcessParties call for this run; ProcessParties empties it
        ' after each row.
        Dim logsList As List(Of ConversionLog)
        Dim SQLquery As String = String.Empty
        Dim Status As Status
        Dim numRecords As Integer = 0
        Dim tableName As String

        logsList = New List(Of ConversionLog)
        tableName = partiesTable
        SrcPartyCmd = New Odbc.OdbcCommand
        partyCountCmd = New Odbc.OdbcCommand
        dataAdapter = New Odbc.OdbcDataAdapter
        SrcPartyCmd.Connection = conSrc
        partyCountCmd.Connection = conSrc
        cmd.Connection = sqlDestConnection
        SQLquery = "SELECT * FROM " & tableName
        SrcPartyCmd.CommandText = SQLquery

        ' The row count drives only the progress display. A network-deployed build or an unticked
        ' data-table box runs a COUNT(*) query; otherwise the whole table is filled into memory
        ' just to count its rows before it is read again below. Appending "" makes a null scalar
        ' become "" so Val returns 0; a count of 1500 becomes 1500.
        If System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed Or frmMain.chkDataTable.Checked = False Then
            SQLquery = "SELECT COUNT(*) FROM " & tableName
            partyCountCmd.CommandText = SQLquery
            numRecords = Val(partyCountCmd.ExecuteScalar & "")
        Else
            dataAdapter.SelectCommand = SrcPartyCmd
            ' A timeout of 0 means the fill never times out; SelectCommand is SrcPartyCmd itself,
            ' so this setting also applies to the ExecuteReader call below.
            dataAdapter.SelectCommand.CommandTimeout = 0
            dataAdapter.Fill(dataTable)
            numRecords = dataTable.Rows.Count
        End If

        Status = New Status(numRecords)
        rstParty = SrcPartyCmd.executeReader
        ' Cancel is checked after each Read, so a row already read when the box is ticked is
        ' skipped rather than processed.
        While rstParty.Read() And Not frmMain.CheckBoxCancel.Checked
            Status.incrementCount()
            ProcessParties(rstParty, sqlDestConnection, Status, logsList)
        End While

        ' The reader is closed before its command is disposed.
        rstParty.Close()

        SrcPartyCmd.Dispose()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Converts one source row into grantor and grantee parties for the destination document whose
    ''' number is in sPartyDocKeyField.
    ''' </summary>
    Public Sub ProcessParties(ByVal dataReader As Object, ByVal sqlDestConnection As SqlClient.SqlConnection, ByVal status As Status, ByVal logsList As List(Of ConversionLog))
        Dim docNumber As String = String.Empty
        Dim docInstrCode As String
        Dim grantorArray() As String
        Dim grantorNames As String
        Dim grantorTitle As String
        Dim granteeArray() As String
        Dim granteeNames As String
        Dim granteeTitle As String
        Dim titleArray() As String
        Dim docID As Integer
        Dim namePos As Integer
        Dim party As String
        Dim partyValidator As PartiesValidator
        Dim newParty As Party
        Dim log As ConversionLog

        ' This template log carries the section and, once known, the document number; it is passed
        ' with logsList into the validator setters.
        log = New ConversionLog With {.ConversionSection = GlobalMethods.ConversionSections.Parties.ToString()}

        Try
            'Get DocNumber (Primary Index Number) and DocID
            docNumber = String.Empty
            ' With no key field configured, docID stays 0 and the row produces no parties.
            If Not String.IsNullOrEmpty(sPartyDocKeyField) Then
                docNumber = Trim(dataReader(sPartyDocKeyField))
                ' A docID of 0 or less means the document number has no destination record, and
                ' the row is skipped without any log entry.
                docID = GlobalMethods.GetKeyId(sqlDestConnection, docNumber)
                log.DocNumber = docNumber
            End If

            docInstrCode = GlobalMethods.GetDataField(dataReader, docInstCodeField)

            If docID > 0 Then
                status.UpdateStatus("Converting Parties for Doc#: " & docNumber, False)
                'Write Grantor Name
                grantorNames = GlobalMethods.GetDataField(dataReader, sGrantorNameField)

                If Not String.IsNullOrEmpty(grantorNames) Then
                    ' Names are separated by "!", so "SMITH JOHN!DOE JANE" gives two parties; an
                    ' empty segment still goes to the validator.
                    grantorArray = grantorNames.Split("!")

                    'Get the starting sort order
                    namePos = GlobalMethods.GetPartySort(sqlDestConnection, docID, PartiesValidator.PartyType.Grantor)

                    'Get Grantor Title
                    grantorTitle = GlobalMethods.GetDataField(dataReader, sGrantorTitleField)
                    ' Without titles, each trimmed name is stored as is. The sort number is
                    ' incremented before use, so a starting value of 2 from GetPartySort gives 3,
                    ' 4 and so on, continuing any parties already on the document.
                    If String.IsNullOrEmpty(grantorTitle) Then
                        For Each party In grantorArray
                            partyValidator = New PartiesValidator
                            partyValidator.setPartyName(party.Trim, logsList, log)
                            namePos = namePos + 1
                            partyValidator.setSortOrder(namePos, logsList, log)
                            partyValidator.setPartyType(PartiesValidator.PartyType.Grantor)
                            partyValidator.setDocID(docID)

                            newParty = New Party
                            ' The Party created above is replaced by Validate's result; Nothing
                            ' means the name was rejected and nothing is stored.
                            newParty = partyValidator.Validate

                            If Not newParty Is Nothing Then
                                DataController.Parties.StoreParty(newParty)
                            End If
                        Next
                    Else
                        ' Titles are split the same way and paired with names by position.
                        titleArray = grantorTitle.Split("!")

                        ' Pads the title list so titleArray(x) is valid for every name: three
                        ' names with title "TR" become "TR!!", which splits to "TR", "", "". Extra
                        ' titles beyond the name count are ignored.
                        If grantorArray.Length > titleArray.Length Then
                            While grantorArray.Length > titleArray.Length
                                grantorTitle &= "!"
                                titleArray = grantorTitle.Split("!")
                            End While
                        End If

                        For x As Integer = 0 To grantorArray.Length - 1
                            party = grantorArray(x)
                            ' A title is joined with "-" unless it is empty or the name already
                            ' ends with it: "SMITH JOHN" with "TR" becomes "SMITH JOHN-TR", while
                            ' "SMITH JOHN TR" stays unchanged.
                            If Not String.IsNullOrEmpty(titleArray(x)) And Not grantorArray(x).EndsWith(titleArray(x)) Then
                                party = grantorArray(x) & "-" & titleArray(x)
                            End If
                            partyValidator = New PartiesValidator
                            partyValidator.setPartyName(party.Trim, logsList, log)
                            namePos = namePos + 1
                            partyValidator.setSortOrder(namePos, logsList, log)
                            partyValidator.setPartyType(PartiesValidator.PartyType.Grantor)
                            partyValidator.setDocID(docID)
                            newParty = New Party
                            newParty = partyValidator.Validate
                            If Not newParty Is Nothing Then
                                DataController.Parties.StoreParty(newParty)
                            End If
                        Next
                    End If

                End If

                'Write Grantee Name
                granteeNames = GlobalMethods.GetDataField(dataReader, sGranteeNameField)

                ' Grantees follow the same steps as grantors but take their own starting sort
                ' number for the Grantee type.
                If Not String.IsNullOrEmpty(granteeNames) Then
                    granteeArray = granteeNames.Split("!")

                    'Get the starting sort order
                    namePos = GlobalMethods.GetPartySort(sqlDestConnection, docID, PartiesValidator.PartyType.Grantee)

                    'Get Grantee Title
                    granteeTitle = GlobalMethods.GetDataField(dataReader, sGranteeTitleField)
                    If String.IsNullOrEmpty(granteeTitle) Then
                        For Each party In granteeArray
                            partyValidator = New PartiesValidator
                            partyValidator.setPartyName(party.Trim, logsList, log)
                            namePos = namePos + 1
                            partyValidator.setSortOrder(namePos, logsList, log)
                            partyValidator.setPartyType(PartiesValidator.PartyType.Grantee)
                            partyValidator.setDocID(docID)

                            newParty = New Party
                            newParty = partyValidator.Validate

                            If Not newParty Is Nothing Then
                                DataController.Parties.StoreParty(newParty)
                            End If
                        Next
                    Else
                        titleArray = granteeTitle.Split("!")

                        ' Same padding as for grantors, so every grantee has a title slot,
                        ' possibly empty.
                        If granteeArray.Length > titleArray.Length Then
                            While granteeArray.Length > titleArray.Length
                                granteeTitle &= "!"
                                titleArray = granteeTitle.Split("!")
                            End While
                        End If

                        For x As Integer = 0 To granteeArray.Length - 1
                            party = granteeArray(x)
                            ' Same title joining rule as for grantors.
                            If Not String.IsNullOrEmpty(titleArray(x)) And Not granteeArray(x).EndsWith(titleArray(x)) Then
                                party = granteeArray(x) & "-" & titleArray(x)
                            End If
                            partyValidator = New PartiesValidator
                            partyValidator.setPartyName(party.Trim, logsList, log)
                            namePos = namePos + 1
                            partyValidator.setSortOrder(namePos, logsList, log)
                            partyValidator.setPartyType(PartiesValidator.PartyType.Grantee)
                            partyValidator.setDocID(docID)
                            newParty = New Party
                            newParty = partyValidator.Validate
                            If Not newParty Is Nothing Then
                                DataController.Parties.StoreParty(newParty)
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception ends processing of the rest of this row; parties already stored stay
            ' in place. The entry reuses the template's document number, which is empty if no key
            ' field is set.
            log = New ConversionLog With {.DocID = docID, .DocNumber = log.DocNumber, .OriginalValue = String.Empty, .NewValue = String.Empty, .Exception = ex.Message, .InnerException = String.Empty, .Comment = "Exception occurred writing party record", .ConversionSection = GlobalMethods.ConversionSections.Parties.ToString, .Type = GlobalMethods.EventType.Exception.ToString}
            logsList.Add(log)
        End Try
        ' Written after every row, so entries from the validators and from the catch block are
        ' stored together; clearing the list keeps the next row from storing them again.
        If logsList.Any Then
            DataController.ConversionLogProvider.StoreConversionLogs(logsList)
            logsList.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same count-then-stream pattern as ConvertParties over legalsTable, passing each row
    ''' to ProcessLegalRecords without a shared log list.
    ''' </summary>
    Public Sub ConvertLegals(ByVal conSrc As Object, ByVal sqlDestConnection As SqlClient.SqlConnection)
        Dim dataAdapter, srcLegalsCmd, legalsCountCmd As Object
        Dim cmd As New SqlClient.SqlCommand
        Dim dataTable As New DataTable
        Dim rstLegals As OdbcDataReader
        Dim SQLquery As String
        Dim tableName As String = String.Empty
        Dim Status As Status
        Dim numRecords As Integer = 0

        srcLegalsCmd = New Odbc.OdbcCommand
        legalsCountCmd = New Odbc.OdbcCommand
        dataAdapter = New Odbc.OdbcDataAdapter
        tableName = legalsTable
        srcLegalsCmd.Connection = conSrc
        legalsCountCmd.Connection = conSrc
        cmd.Connection = sqlDestConnection

        SQLquery = "SELECT * FROM " & tableName
        srcLegalsCmd.CommandText = SQLquery

        ' Same count selection as for parties: a COUNT(*) scalar, or a full in-memory fill when
        ' the data-table option is ticked on a non-network-deployed build.
        If System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed Or frmMain.chkDataTable.Checked = False Then
            SQLquery = "SELECT COUNT(*) FROM " & tableName
            legalsCountCmd.CommandText = SQLquery
            numRecords = Val(legalsCountCmd.ExecuteScalar & "")
        Else
            dataAdapter.SelectCommand = srcLegalsCmd
            dataAdapter.SelectCommand.CommandTimeout = 0
            dataAdapter.Fill(dataTable)
            numRecords = dataTable.Rows.Count
        End If

        Status = New Status(numRecords)
        rstLegals = srcLegalsCmd.executeReader
        ' Cancel is checked after each Read, so the current row is dropped once the box is ticked.
        While rstLegals.Read() And Not frmMain.CheckBoxCancel.Checked
            Status.incrementCount()
            ProcessLegalRecords(rstLegals, sqlDestConnection, Status)
        End While

        rstLegals.Close()

        srcLegalsCmd.Dispose()
        cmd.Dispose()
    End Sub

#End Region

End Module
