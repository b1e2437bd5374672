Imports System.Data.SqlClient
Imports System.IO
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain

Partial Module modMain

    ''' <summary>
    ''' Converts one marriage license row and returns its license ID as text. Any exception is
    ''' caught and logged rather than rethrown. The return value stays "0" when the step that sets
    ''' the ID is not reached.
    ''' </summary>
    Public Function ProcessMarriageLicense(ByVal dataReader As Object, _
                                         ByVal sqlDestConnection As SqlClient.SqlConnection, _
                                         ByVal cmdDest As SqlClient.SqlCommand, _
                                         ByVal status As Status, _
                                         ByVal logsList As List(Of ConversionLog), _
                                         ByVal srcPath As String, _
                                         ByVal destPath As String, _
                                         ByVal copyMoveType As GlobalMethods.CopyOrMoveImage) As String
        ' Start a new instance of a document validator
        Dim docsValidator As New DocumentsValidator
        Dim marriageValidator As New MarriageLicensesValidator

        ' DocID stays 0 when no document is found or inserted. The later steps, and the logs
        ' stamped with DocID, still run with 0.
        Dim DocID As Integer = 0

        Dim logEntry As ConversionLog = New ConversionLog With {.ConversionSection = GlobalMethods.ConversionSections.Marriage.ToString()}

        Dim docNumber As String = String.Empty
        ' This department ID is used for the document validator and for the document lookup in
        ' update mode.
        Dim departmentID As Integer = GlobalMethods.GetDepartmentID(sqlDestConnection, "MARRIAGE")

        ' Used for temporary holding of license number
        Dim licenseNumber As String = String.Empty

        Dim errorField As String = ""

        Dim MarriageLicenseID As Integer? = 0

        Dim updateMode As String = String.Empty

        Dim blnNoRecordedDate As Boolean

        ' This is the recorded docDate
        Dim recordedDate As DateTime

        Dim sourceDate As DateTime

        ' The mode text is compared as a literal string further down, so these values must match
        ' those comparisons exactly.
        If frmMain.radAddDocs.Checked Then
            updateMode = "Add Records"
        Else
            updateMode = "Update Records"
        End If
        Try
            docsValidator.setDepartmentID(departmentID)

            ' Get marriage license #
            ' This is the same as the docnum
            Dim tempLicenseNum As String
            tempLicenseNum = GlobalMethods.GetDataField(dataReader, marriageLicenseNumberField)

            tempLicenseNum = Cleaner.cleanText(tempLicenseNum, logsList, logEntry)

            Dim tmpDocNumber As String = tempLicenseNum

            marriageValidator.setLicenseNumber(tempLicenseNum)

            ' Setting up the doc number and Instrumentnumber
            logEntry.DocNumber = tempLicenseNum
            docsValidator.setDocNumber(tempLicenseNum)
            docNumber = tempLicenseNum

            status.UpdateStatus("Converting Marriage License " & tempLicenseNum, False)

            licenseNumber = tempLicenseNum

            ' errorField names the step now running. The catch block puts it in the exception log,
            ' so set it before each new step.
            errorField = "recDate"
            blnNoRecordedDate = True
            recordedDate = DEFAULT_DATE_TIME
            sourceDate = DEFAULT_DATE

            ' blnNoRecordedDate is cleared before the date conversion runs. If only the conversion
            ' fails, the flag is False while the date still holds the default.
            Try
                ' Handle recording document date
                Dim tempRecordedDate As String = GlobalMethods.GetDataField(dataReader, marriageRecordedDateField)
                If Not String.IsNullOrEmpty(tempRecordedDate) Then
                    blnNoRecordedDate = False
                    recordedDate = GlobalMethods.GetDataFieldAsDateTime(dataReader, marriageRecordedDateField, logsList, logEntry)
                End If
            Catch ex As Exception

            End Try

            ' Handle recording document date
            docsValidator.setRecordingDateTime(recordedDate, DEFAULT_DATE_TIME, logsList, logEntry)

            ' Handle marriage date now as document date
            ' and filing date as recorded date. This is done internally
            ' by the MarriageValidator.

            docsValidator.setDocumentDate(GlobalMethods.GetDataFieldAsDate(dataReader, marriageDateField, logsList, logEntry), logsList, logEntry)

            ' Set the instrument code.
            docsValidator.setInstrumentCode(sqlDestConnection, marriageVitalDocType, logsList, logEntry)

            ' Registration of marriage certificate # as the file number
            docsValidator.setFileNumber(GlobalMethods.GetDataField(dataReader, marriageCertificateNumberField), logsList, logEntry)

            ' Desc -> Note in DOCS table
            docsValidator.setNotes(GlobalMethods.GetDataField(dataReader, marriageDescField), logsList, logEntry)

            ' Reason -> Note in DOCS table
            Dim tempValue As String
            tempValue = GlobalMethods.GetDataField(dataReader, marriageHowReasonField)
            ' A labelled note is added only when the field has a value.
            If Not String.IsNullOrEmpty(tempValue) Then
                docsValidator.setNotes("Reason: " & tempValue, logsList, logEntry)
            End If


            ' Bringing the VITAL TABLE notes.

            docsValidator.setNotes(GlobalMethods.GetDataField(dataReader, "ImageDetails"), logsList, logEntry)

            ' Bringing Absent reason into the notes.

            tempValue = GlobalMethods.GetDataField(dataReader, marriagePartyAbsentReasonField)
            If Not String.IsNullOrEmpty(tempValue) Then
                ' The label and the value go to setNotes as two separate calls.
                docsValidator.setNotes("Party1 Absent Reason:", logsList, logEntry)
                docsValidator.setNotes(tempValue, logsList, logEntry)
            End If


            ' Bringing Absent reason into the notes.

            tempValue = GlobalMethods.GetDataField(dataReader, marriageParty2AbsentReasonField)
            If Not String.IsNullOrEmpty(tempValue) Then
                docsValidator.setNotes("Party2 Absent Reason:", logsList, logEntry)
                docsValidator.setNotes(tempValue, logsList, logEntry)
            End If


            tempValue = GlobalMethods.GetDataField(dataReader, marriagePartyProofDescriptionField)
            If Not String.IsNullOrEmpty(tempValue) Then
                docsValidator.setNotes("Party1 ID: " & tempValue, logsList, logEntry)
            End If

            tempValue = GlobalMethods.GetDataField(dataReader, marriageParty2ProofDescriptionField)
            If Not String.IsNullOrEmpty(tempValue) Then
                docsValidator.setNotes("Party2 ID: " & tempValue, logsList, logEntry)
            End If

            Dim blnImportMarriageDocuments As Boolean = True


            errorField = "Book/Vol/Page"

            ' A blank value for the volume
            Dim strBlank As String = ""

            Dim strPageField As String
            strPageField = GlobalMethods.GetDataField(dataReader, marriageDocPageField)
            Dim tempVolCert As String = GlobalMethods.GetDataField(dataReader, marriageDocVolField)

            ' blnImportMarriageDocuments is set to True just above, so the first branch is the one
            ' taken.
            If blnImportMarriageDocuments Then
                ' Book and page are set only when one of the two fields has a value. The volume
                ' field goes to Book and the page field to Page, while the volume is set to blank.
                If (Not String.IsNullOrEmpty(tempVolCert)) Or (Not String.IsNullOrEmpty(strPageField)) Then
                    docsValidator.setBook(tempVolCert, logsList, logEntry)
                    docsValidator.setPage(strPageField, logsList, logEntry)
                    docsValidator.setVolume(strBlank, logsList, logEntry)
                End If
            Else
                docsValidator.setBook(strBlank, logsList, logEntry)
                docsValidator.setPage(strPageField, logsList, logEntry)
            End If


            ' Bringing the date returned.
            docsValidator.setDateReturned(GlobalMethods.GetDataFieldAsDate(dataReader, marriageReturnedDateField, logsList, logEntry), logsList, logEntry)

            ' Bringing the Return To Party.
            docsValidator.setReturnTo(GlobalMethods.GetDataField(dataReader, marriageDocReturnToField), logsList, logEntry)

            docsValidator.setReturnAdd1(GlobalMethods.GetDataField(dataReader, marriageMailtoAddress1Field), logsList, logEntry)
            docsValidator.setReturnAdd2(GlobalMethods.GetDataField(dataReader, marriageMailtoAddress2Field), logsList, logEntry)

            ' Set the City.
            docsValidator.setReturnCity(GlobalMethods.GetDataField(dataReader, marriageMailToCityField), logsList, logEntry)

            ' Set the State.
            Dim stateCode As String = GlobalMethods.GetStateCode(sqlDestConnection, GlobalMethods.GetDataField(dataReader, marriageMailToStateCountryField))
            docsValidator.setReturnState(stateCode, logsList, logEntry)

            ' Set the Zipcode.
            docsValidator.setReturnZip(GlobalMethods.GetDataField(dataReader, marriageMailToZipField), logsList, logEntry)

            ' Set the number of pages.
            docsValidator.setPages(GlobalMethods.GetDataFieldAsInteger(dataReader, marriageDocPagesField, logsList, logEntry), logsList, logEntry)

            ' Validate runs before the insert or update, so its problems are in logsList when the
            ' list is stamped with DocID and stored.
            Dim currentDoc As Document = docsValidator.Validate(logsList)

            ' execute the doc insert or update and any associated functions ---------------------------------------
            If updateMode = "Update Records" Then  ' UPDATE******************
                errorField = "Updating Doc"
                status.UpdateStatus("Updating existing doc " & licenseNumber, False)

                'get document
                DocID = GlobalMethods.GetDocID(sqlDestConnection, licenseNumber, departmentID)

                ' If no document matches this number in the marriage department, nothing is
                ' updated here and DocID remains 0 for the later steps.
                If DocID > 0 Then

                    Dim docInstrumentID As Integer
                    Dim existingDoc As Document
                    docInstrumentID = GlobalMethods.GetDocInstrumentID(sqlDestConnection, DocID)

                    ' The existing document is read by number and department, not by DocID.
                    existingDoc = ConversionStorage.DataController.Documents.GetDocument(licenseNumber, departmentID)

                    ' populate doc fields/subfields
                    existingDoc = GlobalMethods.UpdateExistingDocFields(existingDoc, currentDoc)

                    ConversionStorage.DataController.Documents.UpdateDocument(existingDoc)

                    ' create new doc instrument object
                    Dim docInstrument As DocumentInstrument = docsValidator.ValidateDocInstrument(DocID)

                    ' These instrument values come from the doc book, page and volume fields, not
                    ' from the marriage fields used for the document.
                    docInstrument.Book = GlobalMethods.GetDataField(dataReader, docBookField)
                    docInstrument.Page = GlobalMethods.GetDataField(dataReader, docPageField)
                    docInstrument.VolCert = GlobalMethods.GetDataField(dataReader, docVolField)

                    Dim updatedDocInstrument As DocumentInstrument

                    'get document instrument
                    updatedDocInstrument = ConversionStorage.DataController.DocumentInstruments.GetDocInstrument(docInstrumentID)

                    ' populate fields
                    updatedDocInstrument = GlobalMethods.UpdateExistingDocInstrumentFields(updatedDocInstrument, docInstrument)

                    ' update doc instrument
                    ConversionStorage.DataController.DocumentInstruments.UpdateDocumentInstrument(updatedDocInstrument)

                End If
            Else  ' INSERT**************************
                errorField = "Inserting Doc"

                DocID = InsertDocRecord(sqlDestConnection, currentDoc)

                ' The instrument and event log are written only when the insert returns a positive
                ' ID.
                If DocID > 0 Then
                    ' build a DocInstrument object from imported data
                    Dim newDocInstrument As DocumentInstrument = docsValidator.ValidateDocInstrument(DocID)

                    ' insert docInstrument object into database
                    ConversionStorage.DataController.DocumentInstruments.StoreDocumentInstrument(newDocInstrument)

                    ' Insert a record into the REM tables to signify that the record has returned.
                    Call GlobalMethods.InsertEventLogs(sqlDestConnection, DocID, docNumber, GlobalMethods.EventLogsType.Add_Document, 0)
                End If
            End If

            errorField = "Main Marriage Validator"
            ' Whatever this returns replaces marriageValidator, so the recorded date is set on the
            ' returned one, whether or not the field was empty.
            marriageValidator = ProcessMainMarriageValidator(dataReader, DocID, sqlDestConnection, logEntry, logsList)
            marriageValidator.setRecordedDate(GlobalMethods.GetDataFieldAsDate(dataReader, marriageRecordedDateField, logsList, logEntry), logsList, logEntry)

            ' Made updates in the Document object if the recorded date flag gets called.
            ' That is, there is a date given to the function.
            ' That date is then set into the recording date time field.
            If blnNoRecordedDate Then
                ' The validate() function has a condition in it.
                ' The condition is if the RecordingDateTime field has a value
                ' then use the recording book/page. If the validate function
                ' and the RecordingDateTimeField = nothing then use the
                ' regular Doc book and page. Doc_Type = 'M' for regular imports.
                marriageValidator.setDocID(DocID)
            Else
                ' Moving the book page to the recording book/page
                ' Setting the DocID field here.
                marriageValidator.setRecordedDocID(DocID)
            End If

            ' Logs collected so far are stamped with DocID only now, because DocID is known only
            ' after the insert or lookup. The list is cleared so these entries are not stored
            ' again at the end.
            If logsList.Any = True Then
                ' Updating the DocID
                For Each logitem As ConversionLog In logsList
                    logitem.DocID = DocID
                Next

                ' Synchronously insert the logs into the db
                ConversionStorage.DataController.ConversionLogProvider.StoreConversionLogs(logsList)

                ' Clearing the logs
                logsList.Clear()
            End If


            ' Start processing the marriage license records.
            Dim ValidatedMarriageRecord As New ConversionStorage.Domain.MarriageLicense

            ' Validate the record and move it into the holding tables.
            ValidatedMarriageRecord = marriageValidator.Validate()

            ' Updating the marriage license record back up into the marriage license table.

            errorField = "Process MarriageLicense Record"
            If updateMode = "Update Records" Then
                ' The license is looked up by license number, which is the same value as the
                ' document number.
                Dim MLicense As ConversionStorage.Domain.MarriageLicense = ConversionStorage.DataController.MarriageLicense.GetLicense(tempLicenseNum)
                MLicense = GlobalMethods.UpdateExistingMarriageLicenseFields(MLicense, ValidatedMarriageRecord)

                ConversionStorage.DataController.MarriageLicense.UpdateLicense(MLicense)
                MarriageLicenseID = MLicense.ID

            Else
                ConversionStorage.DataController.MarriageLicense.StoreLicense(ValidatedMarriageRecord)
                ' The new row's ID is read back from the MarriageLicenses table after the store.
                ' It is passed to the party step.
                MarriageLicenseID = GlobalMethods.GetNewRecordID(sqlDestConnection, "MarriageLicenses")
            End If

            ' Process the images for the released documents.
            errorField = "Processing Images"

            ' Image processing that used to be up here was moved to a function so it could be called
            ' in the recorded document code.

            ' Map File #1
            Dim sImageFile1 As String
            Dim sImageFile2 As String

            ' The two image names are joined with "!". For example, "A.tif" and "B.tif" give
            ' "A.tif!B.tif", and with only the second file the result is "B.tif".
            sImageFile1 = GlobalMethods.GetDataField(dataReader, sImageFileNameField)
            ' Map File #2
            sImageFile2 = GlobalMethods.GetDataField(dataReader, sImageFileName2Field)
            ' Append file #2 to file #1 if appropriate
            If Not String.IsNullOrEmpty(sImageFile2) Then
                If String.IsNullOrEmpty(sImageFile1) Then
                    sImageFile1 = sImageFile2
                Else
                    sImageFile1 = sImageFile1 & "!" & sImageFile2
                End If
            End If

            ' Images are processed with the DocID from above, which may be 0.
            Call ProcessImages(DocID, licenseNumber, dataReader, sImageFile1, sqlDestConnection, cmdDest, srcPath, destPath, copyMoveType, logsList)


            errorField = "Processing Parties"
            ' Parties get the license ID and the mode, so they follow the same insert or update
            ' path as the license.
            ProcessMarriagePartiesFromMainData(dataReader, _
                                               sqlDestConnection, _
                                               DocID, _
                                               docNumber, _
                                               logEntry, _
                                               logsList, _
                                               MarriageLicenseID, _
                                               updateMode)

        Catch ex As Exception
            ' An exception here skips every remaining step, such as images and parties. DocID and
            ' docNumber hold whatever was set before the failure.
            Dim conversionLogItem As ConversionLog = New ConversionLog With {
                .DocID = DocID,
                .DocNumber = docNumber,
                .OriginalValue = String.Empty,
                .NewValue = String.Empty,
                .Exception = ex.Message,
                .InnerException = String.Empty,
                .Comment = "Exception occurred doing " & errorField & " in marriage license record",
                .ConversionSection = GlobalMethods.ConversionSections.Marriage.ToString(),
                .Type = GlobalMethods.EventType.Exception.ToString
            }
            logsList.Add(conversionLogItem)
        End Try

        ' Insert the remaining logs into the db
        If logsList.Any = True Then
            ' Whatever is left in the list is stored here, including the exception entry, and the
            ' list is cleared for the next record.
            ConversionStorage.DataController.ConversionLogProvider.StoreConversionLogs(logsList)

            ' Clearing the logs
            logsList.Clear()
        End If

        ' Returns "0" when the license step was not reached.
        ProcessMarriageLicense = CStr(MarriageLicenseID)

    End Function

End Module
