' Converts one source row, read through a data reader, into a destination document record and the
' records that hang off it. Source fields go one by one into a DocumentsValidator, whose setters
' add problems to the shared log list; Validate then builds a Document. Depending on the form's
' mode, the row either updates an existing document, its instrument and its converted payment
' rows, or inserts a receipt when something was paid, then the document, a conversion key, an
' instrument, an event log and fees. Birth and marriage instrument codes also store vital records.
' Pending log entries get the document ID, are stored and are cleared at the end of each row,
' including when it fails.
Imports System.Data.SqlClient
Imports ConversionStorage
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain
Imports Microsoft.VisualBasic.FileIO

Partial Module modMain


    ''' <summary>
    ''' Handles one source row per call. instMap translates source instrument codes that the
    ''' destination does not know into destination codes. logsList is shared across calls, and both
    ''' the normal path and the exception path empty it before returning.
    ''' </summary>
    Public Sub ProcessDocumentRecords(ByVal dataReader As Object, ByVal secondDocDesc As String, ByVal sqlDestConnection As SqlConnection,
                                      ByVal cmdDest As SqlCommand, ByVal status As Status, ByVal logsList As List(Of ConversionLog),
                                      ByVal instMap As Dictionary(Of String, String))

        ' Stays 0 unless an existing document is found or a new one is inserted; vital records and
        ' log entries are stamped with whatever it holds at the end.
        Dim docID As Integer
        Dim docValidator As New DocumentsValidator
        Dim departmentId As Integer
        ' Template passed to every setter and log call so each entry carries the row's doc number
        ' and section; it starts as "Unknown" so early failures are still labelled.
        Dim conversionLog As New ConversionLog With {.DocNumber = "Unknown", .ConversionSection = GlobalMethods.ConversionSections.Documents.ToString}
        Dim docValidation As Document
        Dim docDescription As String = String.Empty
        Dim docInstCode As String = String.Empty
        Dim docInstID As Integer = 0
        ' Set before each section so the exception handler can report which field group the row
        ' failed in.
        Dim fieldId As String = String.Empty
        Dim saveType As String = String.Empty
        ' Taken from the validated document's Paid value; above zero it triggers receipt, fee and
        ' payment-row work.
        Dim totalPaid As Decimal

        Dim pages As String
        Dim notes As String

        ' The mode is read from the form once. The literals here must match the later comparisons
        ' on saveType, which choose between insert and update.
        If frmMain.radAddDocs.Checked Then
            saveType = "Add Records"
        Else
            saveType = "Update Records"
        End If

        Try
            ' Stays "Unknown" when no number field is configured, and in that case the validator
            ' is never given a doc number.
            Dim DocNumber = "Unknown"
            fieldId = "DocNum"
            If Not String.IsNullOrEmpty(sDocNumberField) Then
                DocNumber = GlobalMethods.GetDataField(dataReader, sDocNumberField)
                If String.IsNullOrEmpty(DocNumber) Then
                    ' Falls back to the backup field only when the primary field is blank.
                    DocNumber = GlobalMethods.GetDataField(dataReader, sBackupDocNumberField)
                End If
                If String.IsNullOrEmpty(DocNumber) Then
                    DocNumber = "Unknown"
                End If
                ' The log keeps the raw number so entries show the source value, while the cleaned
                ' number is what reaches the validator.
                conversionLog.DocNumber = DocNumber
                DocNumber = Cleaner.cleanText(DocNumber, logsList, conversionLog)
                docValidator.setDocNumber(DocNumber)
            End If

            status.UpdateStatus("Processing doc " & DocNumber, StatusMode:=False)
            ' Throwing sends the row straight to the outer handler with fieldId "DocNum", so
            ' nothing is saved for a number that still has spaces after cleaning.
            If DocNumber.Contains(" ") Then
                Throw New GlobalMethods.DataFormatException("Document Number has spaces in it so we know we need to fix them")
            End If
            fieldId = "DocType"
            docInstCode = GlobalMethods.GetDataField(dataReader, docInstCodeField).Trim
            ' A blank type is replaced by the default land type, and the substitution is written
            ' both to the form log and to logsList.
            If String.IsNullOrEmpty(docInstCode) Then
                frmMain.WriteDocumentLogEntry("Doc#: " & DocNumber & " DocType: " & docInstCode & " Blank Doc Type using: " & defaultLandDocType)
                logsList.Add(ConversionLogWriter.CreateLogEntry(conversionLog, "Blank Doc Type", NewValue:=defaultLandDocType, OriginalValue:=docInstCode, Type:=GlobalMethods.EventType.Invalid_DocType))
                docInstCode = defaultLandDocType
            End If
            docDescription = Cleaner.cleanText(GlobalMethods.GetDataField(dataReader, docInstNameField), logsList, conversionLog)

            ' Instrument resolution tries the code as given first. If it is unknown, the code is
            ' translated through instMap when a non-empty mapping exists and looked up again, and
            ' if it is still unknown the default type is used. Example: unknown code "WD" with
            ' instMap("WD") = "WARD", where "WARD" exists, leaves docInstCode as "WARD".
            docInstID = GlobalMethods.GetInstIDByCode(sqlDestConnection, docInstCode)
            If docInstID > 0 Then
                docValidator.setInstrumentCode(sqlDestConnection, docInstCode, logsList, conversionLog)
            Else
                If instMap.ContainsKey(docInstCode) Then
                    Dim translatedDocCode As String = instMap.Item(docInstCode)
                    If Not String.IsNullOrEmpty(translatedDocCode) Then
                        frmMain.WriteDocumentLogEntry("Doc#: " & DocNumber & " DocType Translated from: " & docInstCode & " to " & translatedDocCode)
                        docInstCode = translatedDocCode
                    End If
                Else
                    frmMain.WriteDocumentLogEntry("Doc#: " & DocNumber & " Invalid DocType with no translation value: " & docInstCode)
                End If
                ' Second lookup with the translated code, or with the same code when there was no
                ' usable translation.
                docInstID = GlobalMethods.GetInstIDByCode(sqlDestConnection, docInstCode)
                If docInstID > 0 Then
                    docValidator.setInstrumentCode(sqlDestConnection, docInstCode, logsList, conversionLog)
                Else
                    logsList.Add(ConversionLogWriter.CreateLogEntry(conversionLog, "Invalid Doc Type", NewValue:=defaultLandDocType, OriginalValue:=docInstCode, Type:=GlobalMethods.EventType.Invalid_DocType))
                    docInstCode = defaultLandDocType
                    docValidator.setInstrumentCode(sqlDestConnection, defaultLandDocType, logsList, conversionLog)
                End If
            End If
            ' The department comes from the resolved instrument. A result of 0 means none, and the
            ' department registered under the code "OPR" replaces it.
            departmentId = GlobalMethods.GetDepartmentIDFromInstrument(sqlDestConnection, docInstID)
            If departmentId = 0 Then
                departmentId = 1
                If Not String.IsNullOrEmpty("OPR") Then
                    departmentId = GlobalMethods.GetDepartmentID(sqlDestConnection, "OPR")
                End If
            End If

            ' The same departmentId is later used to find the existing document on update and to
            ' write fees on insert.
            docValidator.setDepartmentID(departmentId)

            'Filed Date and time
            fieldId = "RecDate"
            ' Declared outside the Try because the marriage license reuses it as its recorded
            ' date. It keeps Date's default value when the filing fields are blank or parsing
            ' throws.
            Dim dtRecordingTmpD As Date = Nothing
            Try
                Dim sRecDate As String = GlobalMethods.GetDataField(dataReader, recordDateField)
                Dim sRecTime As String = GlobalMethods.GetDataField(dataReader, recordTimeField)
                ' Date and time are joined with a space and trimmed, so a blank time leaves only
                ' the date to parse, and two blanks give an empty string.
                Dim sFiledDateTime As String = (sRecDate & " " & sRecTime).Trim
                If Not String.IsNullOrEmpty(sFiledDateTime) Then
                    dtRecordingTmpD = GlobalMethods.ParseDateTime(sFiledDateTime, "FilingDate", logsList, conversionLog)
                    docValidator.setRecordingDateTime(dtRecordingTmpD, DEFAULT_DATE, logsList, conversionLog)
                Else
                    frmMain.WriteLogEntry("Doc#: " & DocNumber & " DocType: " & docInstCode & " Blank Filing Date using: " & DEFAULT_DATE)
                    docValidator.setRecordingDateTime(DEFAULT_DATE, DEFAULT_DATE, logsList, conversionLog)
                End If
            Catch ex As Exception
                ' Any parse failure is absorbed here by passing Date.MinValue, so the row
                ' continues instead of reaching the outer handler.
                docValidator.setRecordingDateTime(Date.MinValue, DEFAULT_DATE, logsList, conversionLog)
            End Try

            'DocDate
            fieldId = "DocDate"
            ' Only the document date is read with the explicit DATE_FORMAT; the other date fields
            ' use the reader's default handling.
            docValidator.setDocumentDate(GlobalMethods.GetDataFieldAsDate(dataReader, documentDateField, logsList, conversionLog, DATE_FORMAT), logsList, conversionLog)
            docValidator.setValidatedDate(GlobalMethods.GetDataFieldAsDate(dataReader, validatedDateField, logsList, conversionLog), logsList, conversionLog)
            'Received from
            docValidator.setReceivedFrom(GlobalMethods.GetDataField(dataReader, receiveFromField), logsList, conversionLog)
            'Return date
            fieldId = "ReturnDate"
            docValidator.setDateReturned(GlobalMethods.GetDataFieldAsDate(dataReader, returnDateField, logsList, conversionLog), logsList, conversionLog)
            fieldId = "ReturnTo"
            'Return To section
            Dim returnTo As String = GlobalMethods.GetDataField(dataReader, returnToField)
            Dim returnAdd1 As String = GlobalMethods.GetDataField(dataReader, returnAdd1Field)
            Dim returnAdd2 As String = ""
            If returnTo.Length > 50 Then
                returnAdd2 = returnAdd1
                If returnTo.Contains(",") And returnTo.IndexOf(",") < 50 Then

                    returnAdd1 = returnTo.Substring(returnTo.IndexOf(",") + 1).Trim
                    returnTo = returnTo.Substring(0, returnTo.IndexOf(",")).Trim
                Else
                    ' With no early comma, the cut is at the last space in the first 50
                    ' characters. If there is no space there, LastIndexOf gives -1, Substring
                    ' throws and the row fails with fieldId "ReturnTo".
                    Dim addrbreak As String = returnTo.Substring(0, 50)
                    Dim lastSpace0 As Integer = addrbreak.LastIndexOf(" ")
                    returnAdd1 = returnTo.Substring(lastSpace0 + 1).Trim
                    returnTo = returnTo.Substring(0, lastSpace0).Trim
                End If
            ElseIf returnAdd1.Length > 50 Then
                If returnAdd1.Contains("ATTN") And returnAdd1.IndexOf("ATTN") > 5 Then
                    returnAdd2 = returnAdd1.Substring(returnAdd1.IndexOf("ATTN")).Trim
                    returnAdd1 = returnAdd1.Substring(0, returnAdd1.IndexOf("ATTN") - 1).Trim
                ElseIf returnAdd1.Contains("SUITE") And returnAdd1.IndexOf("SUITE") > 5 Then
                    returnAdd2 = returnAdd1.Substring(returnAdd1.IndexOf("SUITE")).Trim
                    returnAdd1 = returnAdd1.Substring(0, returnAdd1.IndexOf("SUITE") - 1).Trim
                ElseIf returnAdd1.Contains(",") And returnAdd1.IndexOf(",") < 50 Then
                    returnAdd2 = returnAdd1.Substring(returnAdd1.IndexOf(",") + 1).Trim
                    returnAdd1 = returnAdd1.Substring(0, returnAdd1.IndexOf(",")).Trim
                Else
                    Dim addrbreak As String = returnAdd1.Substring(0, 50)
                    Dim lastSpace1 As Integer = addrbreak.LastIndexOf(" ")
                    returnAdd2 = returnAdd1.Substring(lastSpace1 + 1).Trim
                    returnAdd1 = returnAdd1.Substring(0, lastSpace1).Trim
                End If
            End If
            docValidator.setReturnTo(returnTo, logsList, conversionLog)
            docValidator.setReturnAdd1(returnAdd1, logsList, conversionLog)
            docValidator.setReturnAdd2(returnAdd2, logsList, conversionLog)
            docValidator.setReturnCity(GlobalMethods.GetDataField(dataReader, returnCityField), logsList, conversionLog)
            ' The state code is resolved against the destination and kept in a variable because
            ' the marriage branch needs it again.
            Dim returnState As String = GlobalMethods.GetStateCode(sqlDestConnection, GlobalMethods.GetDataField(dataReader, returnStateField))
            docValidator.setReturnState(returnState, logsList, conversionLog)
            docValidator.setReturnZip(GlobalMethods.GetDataField(dataReader, returnZipField), logsList, conversionLog)
            fieldId = "NumPages"
            pages = GlobalMethods.GetDataField(dataReader, pagesField)
            ' Pages are set only when the raw text is numeric; otherwise the validator receives no
            ' page count.
            If IsNumeric(pages) Then
                docValidator.setPages(GlobalMethods.GetDataFieldAsInteger(dataReader, pagesField, logsList, conversionLog), logsList, conversionLog)
            End If
            docValidator.setFilingFee(GlobalMethods.GetDataFieldAsDecimal(dataReader, feeField, logsList, conversionLog), logsList, conversionLog)
            docValidator.setConsideration(GlobalMethods.GetDataFieldAsDecimal(dataReader, considerationField, logsList, conversionLog), logsList, conversionLog)
            fieldId = "CreateDate"
            ' Creation time is set only when adding. With no source field it is today's date
            ' without a time part.
            If saveType = "Add Records" Then
                If Not String.IsNullOrEmpty(createDateTimeField) Then
                    docValidator.setCreateDateTime(GlobalMethods.GetDataFieldAsDateTime(dataReader, createDateTimeField, logsList, conversionLog), logsList, conversionLog)
                Else
                    docValidator.setCreateDateTime(Date.Now.Date, logsList, conversionLog)
                End If
            End If
            ' Last-modified time is set in both modes, with the same today fallback.
            fieldId = "LastModDate"
            If Not String.IsNullOrEmpty(modifiedDateTimeField) Then
                docValidator.setLastModDateTime(GlobalMethods.GetDataFieldAsDateTime(dataReader, modifiedDateTimeField, logsList, conversionLog), logsList, conversionLog)
            Else
                docValidator.setLastModDateTime(Date.Now.Date, logsList, conversionLog)
            End If

            Dim hasVolume As Boolean = True
            fieldId = "BookVolPage"

            Dim book As String = GlobalMethods.GetDataField(dataReader, docBookField)
            Dim page As String = GlobalMethods.GetDataField(dataReader, docPageField)
            Dim volume As String = GlobalMethods.GetDataField(dataReader, docVolField)

            If Not String.IsNullOrEmpty(volume) Or Not String.IsNullOrEmpty(volume) Or Not String.IsNullOrEmpty(page) Then
                ' If any of the three values starts with "0", all three lose their leading zeros.
                ' Example: book "0012" and page "7" become "12" and "7"; a value made only of
                ' zeros becomes empty.
                If book.StartsWith("0") Or volume.StartsWith("0") Or page.StartsWith("0") Then
                    book = book.TrimStart("0")
                    volume = volume.TrimStart("0")
                    page = page.TrimStart("0")
                End If

                If hasVolume Then
                    ' The three values go to the validator only when volume or page has a value,
                    ' so a book number alone is not stored.
                    If Not String.IsNullOrEmpty(volume) Or Not String.IsNullOrEmpty(page) Then
                        docValidator.setVolume(volume, logsList, conversionLog)
                        docValidator.setBook(book, logsList, conversionLog)
                        docValidator.setPage(page, logsList, conversionLog)
                    End If
                Else
                    docValidator.setBook(book, logsList, conversionLog)
                    docValidator.setPage(page, logsList, conversionLog)
                End If
            End If
            fieldId = "Notes"
            notes = (GlobalMethods.GetDataField(dataReader, docNotesField))
            If Not String.IsNullOrEmpty(notes) Then
                ' Source notes are split on "!" and each piece is added separately. Example: "A!B"
                ' makes two calls, and "A!!B" also passes an empty piece.
                Dim splitNotes As String() = notes.Split("!")
                For Each aNote As String In splitNotes
                    docValidator.setNotes(aNote, logsList, conversionLog)
                Next
            End If
            docValidator.setCustomerID(GlobalMethods.GetDataField(dataReader, docCustomerIdField), sqlDestConnection, logsList, conversionLog)
            ' The document type description is added as a note after the source notes.
            docValidator.setNotes(docDescription, logsList, conversionLog)
            docValidator.setFileNumber(GlobalMethods.GetDataField(dataReader, fileNumberField), logsList, conversionLog)
            docValidator.setReleasedBy(GlobalMethods.GetDataField(dataReader, releasedByField), logsList, conversionLog)
            docValidator.setExpirationDate(GlobalMethods.GetDataFieldAsDate(dataReader, expirationDateField, logsList, conversionLog), logsList, conversionLog)

            fieldId = "MtgAmt"
            docValidator.setMortgageAmount(GlobalMethods.GetDataFieldAsDecimal(dataReader, mortgageAmountField, logsList, conversionLog), logsList, conversionLog)
            docValidator.seteRecorded(GlobalMethods.GetDataFieldAsBoolean(dataReader, eRecordedField, logsList, conversionLog), logsList, conversionLog)

            'if this is an update run, retrieve the current doc record, update changed fields, and then call the DataController UpdateDocument method


            docValidation = docValidator.Validate(logsList)
            ' Validate assembles the Document from everything set above; its Paid total decides
            ' whether any payment records are touched.
            totalPaid = docValidation.Paid

            'Use the validator to verify the doc record data.
            If saveType = "Update Records" Then
                status.UpdateStatus("Updating existing doc " & DocNumber, StatusMode:=False)
                ' The existing document is matched on both number and department, so a department
                ' change in the source finds no match.
                docID = GlobalMethods.GetDocID(sqlDestConnection, DocNumber, departmentId)
                If docID > 0 Then
                    Dim docInstrumentID = GlobalMethods.GetDocInstrumentID(sqlDestConnection, docID)
                    ' The stored record is reloaded, and only the fields UpdateExistingDocFields
                    ' copies from the validated document replace its values.
                    Dim existingDoc As Document = Documents.GetDocument(DocNumber, departmentId)
                    existingDoc = GlobalMethods.UpdateExistingDocFields(existingDoc, docValidation)
                    Documents.UpdateDocument(existingDoc)


                    Dim docInstrumentValidation = docValidator.ValidateDocInstrument(docID)

                    ' On update, book, page and volume are taken raw from the source, without the
                    ' leading-zero trimming applied to the validator's copies.
                    docInstrumentValidation.Book = GlobalMethods.GetDataField(dataReader, docBookField)
                    docInstrumentValidation.Page = GlobalMethods.GetDataField(dataReader, docPageField)
                    docInstrumentValidation.VolCert = GlobalMethods.GetDataField(dataReader, docVolField)

                    Dim docInstrument = DocumentInstruments.GetDocInstrument(docInstrumentID)
                    docInstrument = GlobalMethods.UpdateExistingDocInstrumentFields(docInstrument, docInstrumentValidation)
                    DocumentInstruments.UpdateDocumentInstrument(docInstrument)
                    ' Payment rows are updated only when something was paid, and they reuse the
                    ' existing document's receipt.
                    If totalPaid > 0 Then
                        GlobalMethods.UpdateConvertedReceiptItems(sqlDestConnection, docID, existingDoc.ReceiptID, docInstrumentValidation.InstrumentId, totalPaid)
                        GlobalMethods.UpdateConvertedTransactions(sqlDestConnection, docID, existingDoc.ReceiptID, totalPaid)
                    End If
                Else
                    ' When no match is found, the row is logged directly with ID 0, nothing is
                    ' written, and docID stays 0 for the vital-record step.
                    GlobalMethods.WriteConversionLog(0, conversionLog.DocNumber, docDescription, docInstCode, "Unable to find existing docId", "No DocID found", "Unable to find document docId to do update", GlobalMethods.ConversionSections.Documents.ToString, GlobalMethods.EventType.Invalid_Entry.ToString)
                End If
            Else
                status.UpdateStatus("Inserting new doc " & DocNumber, StatusMode:=False)
                Dim receiptId As Integer = 0
                Dim receiptNumber As String = String.Empty
                If totalPaid > 0 Then
                    ' Receipt numbers come from the current count plus one, padded to six digits.
                    ' Example: 41 existing receipts give "CO000042".
                    Dim receiptCount As Integer = GlobalMethods.GetReceiptCount(sqlDestConnection) + 1
                    receiptNumber = "CO" & receiptCount.ToString.PadLeft(6, "0")
                    Dim receiptItem As New ConversionStorage.Domain.Receipt With
                        {
                            .ReceiptNumber = receiptNumber,
                            .ReceiptDateTime = docValidation.RecordDateTime,
                            .CreateDateTime = Now,
                            .Amount = totalPaid
                        }
                    ConversionStorage.DataController.receipt.StoreReceipt(receiptItem)
                    ' Read immediately after the store so that it returns this receipt's ID; the
                    ' document must be inserted after this so it can carry the ID.
                    receiptId = GlobalMethods.GetNewRecordID(sqlDestConnection, "Receipts")
                    docValidation.ReceiptID = receiptId

                End If
                ' Only a positive result from the insert leads to the conversion key, instrument,
                ' event log and fees; otherwise docID stays 0.
                If InsertDocRecord(sqlDestConnection, docValidation) > 0 Then
                    docID = GlobalMethods.GetNewRecordID(sqlDestConnection, "Documents")
                    Dim gfiFileNumber As String = GlobalMethods.GetDataField(dataReader, sDocLinkKeyField)
                    ' Links the new destination ID to the source link-key value so later steps can
                    ' find this document.
                    Dim convKey As New ConversionKey With {.DocID = docID, .DocumentID = gfiFileNumber, .Department = String.Empty, .AttachmentID = String.Empty}
                    ConversionKeyProvider.StoreConversionKey(convKey)

                    Dim docInstrumentValidation = docValidator.ValidateDocInstrument(docID)
                    Dim docInstrumentInsert As DocumentInstrument = docInstrumentValidation
                    DocumentInstruments.StoreDocumentInstrument(docInstrumentInsert)

                    GlobalMethods.InsertEventLogs(sqlDestConnection, docID, conversionLog.DocNumber, GlobalMethods.EventLogsType.Add_Document, 0)
                    If totalPaid > 0 Then
                        ' Fees reference the receipt created above and the stored instrument's ID.
                        GlobalMethods.InsertFees(sqlDestConnection, receiptId, docID, docInstrumentInsert.InstrumentId, departmentId, totalPaid)
                    End If
                End If
            End If

            ' Vital records run in both modes, after the document step, using whatever docID that
            ' step produced.
            If docInstCode.Equals(birthDocType) Then
                Dim BAValidator As New BirthAndDeathValidator
                BAValidator.setDocID(docID)
                BAValidator.setRecordType("Birth", logsList, conversionLog)
                ' A birth record takes the grantor name fields, and its birth date is the document
                ' date.
                BAValidator.setLastName(GlobalMethods.GetDataField(dataReader, sGrantorLastNameField), logsList, conversionLog)
                BAValidator.setFirstName(GlobalMethods.GetDataField(dataReader, sGrantorFirstNameField), logsList, conversionLog)
                BAValidator.setMiddleName(GlobalMethods.GetDataField(dataReader, sGrantorMiddleNameField), logsList, conversionLog)
                BAValidator.setBirthDate(GlobalMethods.GetDataFieldAsDate(dataReader, documentDateField, logsList, conversionLog), logsList, conversionLog)
                Dim BA = BAValidator.Validate()
                ConversionStorage.DataController.BirthAndDeath.StoreBirthAndDeath(BA)
            ElseIf docInstCode.Equals(marriageVitalDocType) Then
                Dim mLicValidator As New MarriageLicensesValidator
                ' The license number is the cleaned doc number, and the recorded date is the
                ' filing date parsed earlier.
                mLicValidator.setLicenseNumber(DocNumber)
                mLicValidator.setRecordedDocID(docID)
                mLicValidator.setRecordedDate(dtRecordingTmpD, logsList, conversionLog)
                mLicValidator.setMarriageDate(GlobalMethods.GetDataFieldAsDate(dataReader, documentDateField, logsList, conversionLog), DEFAULT_DATE, logsList, conversionLog)
                ' The mailing street is the address line left after the return-address splitting
                ' above.
                mLicValidator.setMailToStreet(returnAdd1, logsList, conversionLog)
                mLicValidator.setMailToCity(GlobalMethods.GetDataField(dataReader, returnCityField), logsList, conversionLog)
                ' The state ID is looked up only when a state code was resolved; otherwise no
                ' state is set.
                If Not String.IsNullOrEmpty(returnState) Then
                    Dim stateID = GlobalMethods.GetStateID(sqlDestConnection, returnState)
                    mLicValidator.setMailToState(stateID, sqlDestConnection, logsList, conversionLog)
                End If
                mLicValidator.setMailToZip(GlobalMethods.GetDataField(dataReader, returnZipField), logsList, conversionLog)
                mLicValidator.setReturnedDate(GlobalMethods.GetDataFieldAsDate(dataReader, returnDateField, logsList, conversionLog), logsList, conversionLog)

                Dim license As New ConversionStorage.Domain.MarriageLicense
                license = mLicValidator.Validate()
                ConversionStorage.DataController.MarriageLicense.StoreLicense(license)

                ' Fetched right after storing the license so both parties link to it.
                Dim licID As Integer = GlobalMethods.GetNewRecordID(sqlDestConnection, "MarriageLicenses")

                Dim groomValidator As New MarriagePartiesValidator
                groomValidator.setLicenseID(licID)
                groomValidator.setType(MarriagePartiesValidator.Type.Groom)
                ' The groom comes from the grantee name fields, and the bride further down from
                ' the grantor fields.
                groomValidator.setFirstName(GlobalMethods.GetDataField(dataReader, sGranteeFirstNameField), logsList, conversionLog)
                groomValidator.setMiddleName(GlobalMethods.GetDataField(dataReader, sGranteeMiddleNameField), logsList, conversionLog)
                groomValidator.setLastName(GlobalMethods.GetDataField(dataReader, sGranteeLastNameField), logsList, conversionLog)

                Dim groom As New ConversionStorage.Domain.MarriageParty
                groom = groomValidator.Validate()
                ConversionStorage.DataController.MarriageParty.StoreMarriageParty(groom)

                Dim brideValidator As New MarriagePartiesValidator
                brideValidator.setLicenseID(licID)
                brideValidator.setType(MarriagePartiesValidator.Type.Bride)

                brideValidator.setFirstName(GlobalMethods.GetDataField(dataReader, sGrantorFirstNameField), logsList, conversionLog)
                brideValidator.setMiddleName(GlobalMethods.GetDataField(dataReader, sGrantorMiddleNameField), logsList, conversionLog)
                brideValidator.setLastName(GlobalMethods.GetDataField(dataReader, sGrantorLastNameField), logsList, conversionLog)

                Dim bride As New ConversionStorage.Domain.MarriageParty
                bride = brideValidator.Validate()
                ConversionStorage.DataController.MarriageParty.StoreMarriageParty(bride)

            End If

            ' Each pending entry is stamped with the row's document ID before the batch is stored
            ' and the list cleared.
            If logsList.Any Then
                For Each log In logsList
                    log.DocID = docID
                Next
                ConversionLogProvider.StoreConversionLogs(logsList)
                logsList.Clear()
            End If
        Catch ex As Exception
            ' Exceptions are written directly with doc ID 0 and the failing field. Entries already
            ' in logsList are stored as they are and cleared, so the next row does not take them.
            GlobalMethods.WriteConversionLog(0, conversionLog.DocNumber, docDescription, docInstCode, ex.Message, If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.ToString), "Exception occurred processing field: " & fieldId, GlobalMethods.ConversionSections.Documents.ToString, GlobalMethods.EventType.Exception.ToString)
            ConversionLogProvider.StoreConversionLogs(logsList)
            logsList.Clear()
        End Try

    End Sub

End Module
