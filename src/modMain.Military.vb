' Converts one military discharge row from the source reader into a document record in the
' destination SQL database, then adds its parties and images. ProcessMilitary passes each source
' field through a DocumentsValidator and builds the document with Validate. It then inserts the
' document, fetches the new ID, and stores the instrument link and an event log.
' CreateMilitaryParties and ProcessImages then run with that ID. Conversion log entries gathered
' in the caller's logsList are stamped with the document ID, stored and cleared, so they do not
' carry over to the next record.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain

Imports DocuProSecUtil


Partial Module modMain

#Region "Military Records"


    ''' <summary>
    ''' Process military records
    ''' </summary>
    Public Sub ProcessMilitary(ByVal dataReader As Object, ByVal sqlDestConnection As SqlConnection, _
                           ByVal cmdDest As SqlCommand, ByVal status As Status, ByVal logsList As List(Of ConversionLog), _
                        ByVal srcPath As String, ByVal destPath As String, _
                        ByVal copyMoveType As GlobalMethods.CopyOrMoveImage)

        Dim docValidator As DocumentsValidator = New DocumentsValidator()
        Dim birthAndDeathValidator As BirthAndDeathValidator = New BirthAndDeathValidator()

        Dim docKeyID As Decimal
        Dim deptID As Integer
        ' Stays 0 if the insert fails or an exception comes before the new ID is read, and that 0
        ' is what gets stamped on the stored log entries.
        Dim docID As Integer = 0
        Dim docNumber As String
        ' Starts as "Unknown" so an exception raised before the document number is read is still
        ' logged under a label.
        Dim logEntry As ConversionStorage.Domain.ConversionLog = New ConversionStorage.Domain.ConversionLog With {.DocNumber = "Unknown", .ConversionSection = GlobalMethods.ConversionSections.Military.ToString}
        deptID = 0

        Dim fileDate As String = String.Empty
        Dim dischargeDate As String = String.Empty
        docKeyID = 0
        Try
            ' The department is looked up by name in the destination database and passed to the
            ' validator before any other field.
            deptID = GlobalMethods.GetDepartmentID(sqlDestConnection, MILITARY_DISCH_DEPT_NAME)

            docValidator.setDepartmentID(deptID)

            docNumber = GetDataField(dataReader, militaryDocNumField)
            ' The log entry keeps the raw number as read; only the cleaned number goes to the
            ' validator and the status text.
            logEntry.DocNumber = docNumber
            docNumber = Cleaner.cleanText(docNumber, logsList, logEntry)
            docValidator.setDocNumber(docNumber)
            status.UpdateStatus("Converting Military Discharge " & docNumber, False)

            ' Any failure reading or parsing the filing date is caught here, so the validator gets
            ' Nothing with DEFAULT_DATE as fallback and the record continues. A blank date instead
            ' logs a message and uses DEFAULT_DATE for both arguments.
            Try
                Dim filingDate As String = GetDataField(dataReader, militaryFileDateField)
                If Not String.IsNullOrEmpty(filingDate) Then
                    Dim parsedFilingDate As Date = GlobalMethods.ParseDateTime(filingDate, "FilingDate", logsList, logEntry, String.Empty)
                    docValidator.setRecordingDateTime(parsedFilingDate, DEFAULT_DATE, logsList, logEntry)
                Else
                    frmMain.WriteLogEntry("Doc#: " & docNumber & " Blank Filing Date using: " & DEFAULT_DATE)
                    docValidator.setRecordingDateTime(DEFAULT_DATE, DEFAULT_DATE, logsList, logEntry)
                End If
            Catch ex As Exception
                docValidator.setRecordingDateTime(Nothing, DEFAULT_DATE, logsList, logEntry)
            End Try

            ' The discharge date is read with DATE_FORMAT and becomes the document date.
            docValidator.setDocumentDate(GetDataFieldAsDate(dataReader, militaryDischargeDateField, logsList, logEntry, DATE_FORMAT), logsList, logEntry)
            ' Notes are passed in a fixed order: service number, comments, discharge type, birth
            ' date, then SSN. Each one except comments gets a label prefix and is sent only when
            ' its field is not empty.
            If Not String.IsNullOrEmpty(GetDataField(dataReader, militaryServiceNumberField)) Then
                docValidator.setNotes("Service#: " & GetDataField(dataReader, militaryServiceNumberField), logsList, logEntry)
            End If
            docValidator.setNotes(GetDataField(dataReader, militaryCommentsField), logsList, logEntry)
            If Not String.IsNullOrEmpty(GetDataField(dataReader, militaryDischargeTypeField)) Then
                Dim dischargeType As String = GetDataField(dataReader, militaryDischargeTypeField)
                ' Equals is case-sensitive and the match is exact, so "H" becomes "HONORABLE". An
                ' unlisted code such as "X" or "h" passes through unchanged, giving
                ' "DischargeType: X".
                If dischargeType.Equals("H") Then
                    dischargeType = "HONORABLE"
                ElseIf dischargeType.Equals("G") Then
                    dischargeType = "GENERAL"
                ElseIf dischargeType.Equals("M") Then
                    dischargeType = "MEDICAL"
                ElseIf dischargeType.Equals("DB") Then
                    dischargeType = "DISABILITY"
                ElseIf dischargeType.Equals("HS") Then
                    dischargeType = "HARDSHIP"
                ElseIf dischargeType.Equals("O") Then
                    dischargeType = "ORDINARY"
                ElseIf dischargeType.Equals("UN") Then
                    dischargeType = "UNKNOWN"
                End If
                docValidator.setNotes(("DischargeType: " & dischargeType), logsList, logEntry)
            End If
            If Not String.IsNullOrEmpty(GetDataField(dataReader, militaryDateOfBirthField)) Then
                docValidator.setNotes("DOB: " & GetDataField(dataReader, militaryDateOfBirthField), logsList, logEntry)
            End If
            If Not String.IsNullOrEmpty(GetDataField(dataReader, militarySSNField)) Then
                docValidator.setNotes("SSN: " & GetDataField(dataReader, militarySSNField), logsList, logEntry)
            End If
            docValidator.setInstrumentCode(sqlDestConnection, militaryInstrumentTypeCode, logsList, logEntry)

            Dim isVol As Boolean = True

            Dim volNum As String = GetDataField(dataReader, militaryBookField)
            Dim pageNum As String = GetDataField(dataReader, militaryPageField)
            Dim certNum As String = GetDataField(dataReader, militaryVolCertField)

            If isVol Then
                ' Book, page and volume are set only when the certificate or page field has a
                ' value. The certificate field goes to book and the book field to volume. If both
                ' are blank, nothing is set even when the book field is filled.
                If (Not String.IsNullOrEmpty(certNum)) Or (Not String.IsNullOrEmpty(pageNum)) Then
                    docValidator.setBook(certNum, logsList, logEntry)
                    docValidator.setPage(pageNum, logsList, logEntry)
                    docValidator.setVolume(volNum, logsList, logEntry)
                End If
            Else
                docValidator.setBook(volNum, logsList, logEntry)
                docValidator.setPage(pageNum, logsList, logEntry)
            End If

            docValidator.setDateReturned(GetDataFieldAsDate(dataReader, militaryReturnDateField, logsList, logEntry), logsList, logEntry)
            docValidator.setReturnTo(GetDataField(dataReader, militaryReturnToField), logsList, logEntry)
            docValidator.setReturnAdd1(GetDataField(dataReader, militaryReturnAdd1Field), logsList, logEntry)
            docValidator.setReturnAdd2(GetDataField(dataReader, militaryReturnAdd2Field), logsList, logEntry)
            Dim retCity As String = GetDataField(dataReader, militaryReturnCityField)
            ' The source state text is turned into a state code through a destination database
            ' lookup before it reaches the validator.
            Dim retState As String = GlobalMethods.GetStateCode(sqlDestConnection, GetDataField(dataReader, militaryReturnStateField))
            docValidator.setReturnState(retState, logsList, logEntry)
            docValidator.setReturnCity(retCity, logsList, logEntry)
            docValidator.setReturnZip(GetDataField(dataReader, militaryReturnZipField), logsList, logEntry)
            docValidator.setPages(GetDataFieldAsInteger(dataReader, militaryPagesField, logsList, logEntry), logsList, logEntry)

            ' Validate builds the document from every value set above, so all setters must run
            ' before this call.
            Dim doc As Document = docValidator.Validate(logsList)
            ' A result above zero counts as a successful insert. The new ID is then read from the
            ' same connection and must exist before the instrument link, event log, parties and
            ' images, which all key on it.
            If InsertDocRecord(sqlDestConnection, doc) > 0 Then
                docID = GetNewRecordID(sqlDestConnection, "Documents")
                Dim docInst As DocumentInstrument = docValidator.ValidateDocInstrument(docID)
                DocumentInstruments.StoreDocumentInstrument(docInst)

                InsertEventLogs(sqlDestConnection, docID, logEntry.DocNumber, EventLogsType.Add_Document, EventLogsSection.ProcessMLMilitary)

                '/* BEGIN PARTIES ************************************************************
                CreateMilitaryParties(docID, dataReader, sqlDestConnection, status, logsList)

                '/* BEGIN IMAGES ************************************************

                Dim imgFile As String = GetDataField(dataReader, militaryImageKeyField)

                ProcessImages(docID, docNumber, dataReader, imgFile, sqlDestConnection, cmdDest, srcPath, destPath, copyMoveType, logsList)

            Else
                ' On a failed insert docID is still 0, and parties and images are skipped.
                WriteConversionLog(docID, logEntry.DocNumber, String.Empty, String.Empty, Nothing, "Error creating military document doc# " & docNumber, _
                                 "Military Document not created", GlobalMethods.ConversionSections.Military.ToString, GlobalMethods.EventType.Exception.ToString)
            End If

            ' Every pending entry takes this record's docID before it is stored, and clearing the
            ' list keeps the entries from being stored twice.
            If logsList.Any Then
                For Each log As ConversionLog In logsList
                    log.DocID = docID
                Next
                ConversionStorage.DataController.ConversionLogProvider.StoreConversionLogs(logsList)
                logsList.Clear()
            End If
        Catch ex As Exception
            ' Records the exception message and, when present, the full inner exception text,
            ' under whatever docID was reached.
            WriteConversionLog(docID, logEntry.DocNumber, String.Empty, String.Empty, ex.Message, If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.ToString), _
                                 "Exception occurred creating military record", GlobalMethods.ConversionSections.Military.ToString, GlobalMethods.EventType.Exception.ToString)
        End Try
        ' Stores entries left unsaved when an exception skipped the flush inside the Try block, so
        ' the next record does not store them under its own docID.
        If logsList.Any Then
            For Each log As ConversionLog In logsList
                log.DocID = docID
            Next
            ConversionStorage.DataController.ConversionLogProvider.StoreConversionLogs(logsList)
            logsList.Clear()
        End If

    End Sub

#End Region

End Module
