' Converts source document records read over ODBC into destination records, including the parties
' of military documents. ConvertDocuments first builds an old-to-new document type map with
' loadInstrumentsMappingFile. It then counts the source rows to size a Status tracker and streams
' each row to ProcessDocumentRecords, along with the shared destination SqlCommand and log list.
' CreateMilitaryParties turns one military record into at most two parties, the veteran as grantee
' and the branch as grantor, each validated before it is stored. Both reading loops stop once the
' form's cancel checkbox is ticked.
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain
Imports System.Deployment.Application

Imports System.Data.SqlClient
Partial Module modMain


    ''' <summary>
    ''' Both parties share one ConversionLog, so validator messages for either carry the same
    ''' section, DocID and document number. A party is stored only when Validate returns an object.
    ''' sqlDestConnection and status are not used here.
    ''' </summary>
    Public Sub CreateMilitaryParties(ByVal iDocId As Integer, ByVal dataReader As Object, ByVal sqlDestConnection As SqlConnection, ByVal status As Status, ByVal logsList As List(Of ConversionStorage.Domain.ConversionLog))

        Dim strMilitaryBranch As String
        Dim vetFullName As String
        Dim vetFirst As String
        Dim vetMiddle As String
        Dim vetLast As String
        Dim oConLog As New ConversionStorage.Domain.ConversionLog
        With oConLog
            .ConversionSection = ConversionSections.Parties.ToString
            .DocID = iDocId
            .DocNumber = GetDataField(dataReader, militaryDocNumField)
            vetLast = GetDataField(dataReader, militaryVeteranLastNameField)
            vetFirst = GetDataField(dataReader, militaryVeteranFirstNameField)
            vetMiddle = GetDataField(dataReader, militaryVeteranMiddleNameField)
            ' The name is joined last, first, middle, and the trim removes the padding spaces. For
            ' example, "SMITH", "JOHN" and "" give "SMITH JOHN", while three empty fields give an
            ' empty string, so no grantee is added.
            vetFullName = vetLast & " " & vetFirst & " " & vetMiddle
            vetFullName = vetFullName.Trim
            If Not String.IsNullOrEmpty(vetFullName) Then
                'Add the grantee
                Dim granteeValidator As New PartiesValidator
                granteeValidator.setPartyName(vetFullName, logsList, oConLog)
                ' Each party is the only one of its type on the document, so both use sort order
                ' 1.
                granteeValidator.setSortOrder(1, logsList, oConLog)
                granteeValidator.setPartyType(PartiesValidator.PartyType.Grantee)
                granteeValidator.setDocID(iDocId)
                Dim objParty As New ConversionStorage.Domain.Party
                objParty = granteeValidator.Validate

                If Not objParty Is Nothing Then

                    ConversionStorage.DataController.Parties.StoreParty(objParty)
                End If

            Else
                'skip party creation
            End If

            strMilitaryBranch = GetDataField(dataReader, militaryBranchField)


            If Not String.IsNullOrEmpty(strMilitaryBranch) Then
                'Add the grantor
                Select Case strMilitaryBranch
                    ' Only these five codes are expanded; any other non-empty branch value falls
                    ' through unchanged and is stored as the grantor name as written.
                    Case "USA"
                        strMilitaryBranch = "US ARMY"
                    Case "USAF"
                        strMilitaryBranch = "US AIR FORCE"
                    Case "USMC"
                        strMilitaryBranch = "US MARINES"
                    Case "USN"
                        strMilitaryBranch = "US NAVY"
                    Case "USCG"
                        strMilitaryBranch = "US COAST GUARD"
                End Select
                Dim grantorValidator As New PartiesValidator
                grantorValidator.setPartyName(strMilitaryBranch, logsList, oConLog)
                grantorValidator.setSortOrder(1, logsList, oConLog)
                grantorValidator.setPartyType(PartiesValidator.PartyType.Grantor)
                grantorValidator.setDocID(iDocId)

                Dim objParty As New ConversionStorage.Domain.Party
                objParty = grantorValidator.Validate

                If Not objParty Is Nothing Then

                    ConversionStorage.DataController.Parties.StoreParty(objParty)
                End If

            Else
                'skip party creation
            End If
        End With

    End Sub

    ''' <summary>
    ''' Reads every row of the documents table and hands each one to ProcessDocumentRecords in
    ''' reader order.
    ''' </summary>
    Public Sub ConvertDocuments(ByVal conSrc As Object, ByVal sqlDestConnection As SqlConnection)

        Dim sqlCmd As SqlCommand
        Dim data As New DataTable
        Dim odbcCmd As Object
        Dim cmd As Object
        Dim adp As Object

        Dim ImportFileType As String
        Dim dictImportDocInstruments As Dictionary(Of String, String)
        Dim rowsProcessed As New List(Of ConversionStorage.Domain.ConversionLog)
        Dim logEntry As New ConversionStorage.Domain.ConversionLog
        Dim readerDocs As Odbc.OdbcDataReader
        Dim strDocumentsTable As String = String.Empty
        Dim strSQL As String
        Dim status As Status
        Dim iCount As Integer = 0
        odbcCmd = New Odbc.OdbcCommand
        cmd = New Odbc.OdbcCommand
        adp = New Odbc.OdbcDataAdapter
        strDocumentsTable = documentsTable

        'Set the odbc data source and SQL server db
        odbcCmd.Connection = conSrc
        cmd.Connection = conSrc
        sqlCmd = New SqlCommand
        sqlCmd.Connection = sqlDestConnection

        ImportFileType = ""


        ' The type map is loaded before the documents reader opens, so every record is processed
        ' with the complete map.
        dictImportDocInstruments = loadInstrumentsMappingFile(conSrc)

        strSQL = "SELECT * FROM " & strDocumentsTable
        odbcCmd.CommandText = strSQL
        ' When network-deployed or when the data table box is unchecked, the total comes from a
        ' COUNT(*) query. Otherwise the whole table is filled into a DataTable only to count its
        ' rows. Appending "" before Val turns a null scalar into 0.
        If Deployment.Application.ApplicationDeployment.IsNetworkDeployed Or frmMain.chkDataTable.Checked = False Then

            strSQL = "SELECT COUNT(*) FROM " & strDocumentsTable
            cmd.CommandText = strSQL
            iCount = Val(cmd.ExecuteScalar & "")
        Else

            adp.SelectCommand = odbcCmd
            ' A timeout of 0 lets the fill of a large table run without a time limit.
            adp.SelectCommand.CommandTimeout = 0
            adp.Fill(data)
            iCount = data.Rows.Count
        End If


        ' Status is sized with the total before reading, so progress can be measured against it.
        status = New Status(iCount)

        readerDocs = odbcCmd.executeReader


        Do While readerDocs.Read And frmMain.CheckBoxCancel.Checked = False
            ' The count is incremented before the row is processed, so it counts rows started, not
            ' rows finished.
            status.incrementCount()
            ' ImportFileType is still the empty string set earlier.
            ProcessDocumentRecords(readerDocs, ImportFileType, sqlDestConnection, sqlCmd, status, rowsProcessed, dictImportDocInstruments)
        Loop

        'Dispose of the objects.
        readerDocs.Close()
        sqlCmd.Dispose()
        odbcCmd.Dispose()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Rows with a blank old type are logged with their row number. Rows with a blank new type, or
    ''' a new type equal to the old one (e.g. "DEED" to "DEED"), are skipped, so those types get no
    ''' entry in the map. A repeated old type makes Dictionary.Add throw.
    ''' </summary>
    Public Function loadInstrumentsMappingFile(ByVal conSrc As Object) As Dictionary(Of String, String)
        Dim dict As New Dictionary(Of String, String)
        ' The brackets quote the name so the dot is read as part of the table identifier.
        Dim strDocTranslationTable As String = "[PelrinorDocTranslations.txt]"
        Dim strSrcSQL As String
        Dim cmdOdbc As Object
        Dim adp As Object
        Dim readerDocInstruments As Odbc.OdbcDataReader
        Dim newDocType As String
        Dim oldDocType As String
        Dim intCount As Integer
        cmdOdbc = New Odbc.OdbcCommand
        adp = New Odbc.OdbcDataAdapter

        'get the instrument and name conversion instructions
        cmdOdbc.Connection = conSrc

        strSrcSQL = "SELECT * FROM " & strDocTranslationTable
        cmdOdbc.CommandText = strSrcSQL
        readerDocInstruments = cmdOdbc.executeReader
        intCount = 0
        Do While readerDocInstruments.Read And frmMain.CheckBoxCancel.Checked = False
            ' intCount is the 1-based row number quoted in the blank-type log message.
            intCount += 1
            oldDocType = GetDataField(readerDocInstruments, "OldDocType").Trim
            newDocType = GetDataField(readerDocInstruments, "NewDocType").Trim
            If Not String.IsNullOrEmpty(oldDocType) Then
                If Not String.IsNullOrEmpty(newDocType) Then
                    If Not newDocType.Equals(oldDocType) Then
                        dict.Add(oldDocType, newDocType)
                    End If
                End If

            Else
                frmMain.WriteDocumentLogEntry("Line " & intCount & " Blank Source Doc Type Old: " & oldDocType & " New: " & newDocType)
            End If

        Loop
        readerDocInstruments.Close()
        Return dict
    End Function


End Module
