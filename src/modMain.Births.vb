' Converts one birth-certificate source row into destination records: a document row, a conversion
' key, a document instrument, event logs, a birth/death detail row and its images. ProcessBirth
' reads each source field with the GetDataField helpers and passes it, with logsList and
' currentLog, to a validator setter; it then calls Validate and inserts the document. The
' dependent records are written only when InsertDocRecord returns a count above zero, and they are
' keyed by the ID read back after that insert. Collected logs are stamped with that ID, stored,
' and cleared from the caller's shared list.
Imports ConversionStorage
Imports ConversionStorage.Domain
Imports ConversionStorage.DataController
Imports DocuProSecUtil
Imports System.Data.SqlClient
Imports System.Windows.Forms.DialogResult
Imports System.IO
Imports System.Drawing.Image


Partial Module modMain
    Public Sub ProcessBirth(ByVal dataReader As Object, ByVal sqlDestConnection As SqlConnection, ByVal cmdDest As SqlCommand, ByVal status As Status, ByVal logsList As List(Of ConversionLog), ByVal srcPath As String, ByVal destPath As String, ByVal copyMoveType As CopyOrMoveImage)
        Dim docValidator As DocumentsValidator = New DocumentsValidator
        Dim birthDeathValidator As BirthAndDeathValidator = New BirthAndDeathValidator()
        Dim docID As Integer = 0
        Dim docIDToImport As String
        Dim currentLog As New ConversionLog
        ' DocNumber starts as "Unknown" so that a failure before the number is read, for example
        ' in GetDepartmentID, still produces an identifiable log entry in the Catch.
        currentLog.DocNumber = "Unknown"
        currentLog.ConversionSection = ConversionSections.Birth.ToString
        Dim deptID As Integer = 0
        Dim docInstCode As String = String.Empty
        Dim countyFIPS As String = String.Empty
        Dim volNumber As Decimal = Nothing

        Try
            ''get department id and add to documentsvalidator object
            deptID = GetDepartmentID(sqlDestConnection, BIRTH_DEPT_NAME)
            docValidator.setDepartmentID(deptID)
            ''get document number and add to documentsvalidator & validate
            Dim docNumber As String = CStr(GetDataField(dataReader, birthKeyField))
            ' The cleaned number is used everywhere after this point: as docIDToImport, the log
            ' key, the validator value, the status text and the ProcessImages argument.
            docNumber = Cleaner.cleanText(docNumber, logsList, currentLog)
            docIDToImport = docNumber
            currentLog.DocNumber = docNumber
            docValidator.setDocNumber(docNumber)
            status.UpdateStatus("Converting Birth Cerificate " & docNumber, False)
            ' Any exception while parsing or setting the filing date is caught here, so a bad date
            ' does not abort the record. The Catch passes Nothing with DEFAULT_DATE as the
            ' fallback argument.
            Try
                Dim filingDate As String = CStr(GetDataField(dataReader, birthDateEnteredField))
                If Not String.IsNullOrEmpty(filingDate) Then
                    Dim dtRecordingDateTime As DateTime = ParseDateTime(filingDate, "FilingDate", logsList, currentLog, "")
                    docValidator.setRecordingDateTime(dtRecordingDateTime, DEFAULT_DATE, logsList, currentLog)
                Else
                    ' A blank filing date is written to the form's log and DEFAULT_DATE is passed
                    ' as both the value and the fallback.
                    frmMain.WriteLogEntry("Doc#: " & docNumber & " Blank Filing Date using: " & DEFAULT_DATE)
                    docValidator.setRecordingDateTime(DEFAULT_DATE, DEFAULT_DATE, logsList, currentLog)
                End If
            Catch ex As Exception
                docValidator.setRecordingDateTime(Nothing, DEFAULT_DATE, logsList, currentLog)
            End Try
            ''get document file number and add to documentsvalidator & validate
            If Not String.IsNullOrEmpty(CStr(GetDataField(dataReader, birthRecNumField))) Then
                ' The record number feeds two places: the file number, and a note labelled "Rec
                ' #:". It is read from the reader three times in total.
                Dim docFileNumber As String = CStr(GetDataField(dataReader, birthRecNumField))
                docValidator.setFileNumber(docFileNumber, logsList, currentLog)
                docValidator.setNotes("Rec #: " & GetDataField(dataReader, birthRecNumField), logsList, currentLog)
            End If

            If Not String.IsNullOrEmpty(CStr(GetDataField(dataReader, birthCertNumField))) Then
                docValidator.setNotes("CERT #: " & GetDataField(dataReader, birthCertNumField), logsList, currentLog)
            End If

            docValidator.setExempt(False, logsList, currentLog)
            docValidator.setCharged(False, logsList, currentLog)
            ' Unlike the labelled notes, comments and notes are passed without an emptiness check,
            ' and the setter receives whatever the reader returned.
            docValidator.setNotes(CStr(GetDataField(dataReader, birthDocCommentsField)), logsList, currentLog)
            docValidator.setNotes(CStr(GetDataField(dataReader, birthDocNotesField)), logsList, currentLog)
            docValidator.setNotes("DOCUMENT: " & GetDataField(dataReader, birthDocDescField), logsList, currentLog)

            ''get document instrument code and add to documentsvalidator & validate
            docValidator.setInstrumentCode(sqlDestConnection, birthDocType, logsList, currentLog)

            Dim book, page, volume As String
            ' The flag is fixed at True, so the Else branch never runs. In the branch that does
            ' run, book comes from birthDocVolCertField and volume comes from birthDocBookField.
            Dim blnBooksAndPages As Boolean = True
            volume = CStr(GetDataField(dataReader, birthDocBookField))
            page = CStr(GetDataField(dataReader, birthDocPageField))
            book = CStr(GetDataField(dataReader, birthDocVolCertField))
            If blnBooksAndPages Then
                ' All three values are set when either book or page is non-empty. For example,
                ' book "" with page "12" still calls setVolume, even with an empty volume.
                If Not String.IsNullOrEmpty(book) Or Not String.IsNullOrEmpty(page) Then
                    docValidator.setBook(book, logsList, currentLog)
                    docValidator.setPage(page, logsList, currentLog)
                    docValidator.setVolume(volume, logsList, currentLog)
                End If
            Else
                docValidator.setBook(volume, logsList, currentLog)
                docValidator.setPage(page, logsList, currentLog)
            End If

            docValidator.setDateReturned(GetDataFieldAsDate(dataReader, birthDocReturnDateField, logsList, currentLog), logsList, currentLog)
            docValidator.setReturnTo(CStr(GetDataField(dataReader, birthDocReturnToField)), logsList, currentLog)
            docValidator.setReturnAdd1(CStr(GetDataField(dataReader, birthDocReturnAddress1Field)), logsList, currentLog)
            docValidator.setReturnAdd2(CStr(GetDataField(dataReader, birthDocReturnAddress2Field)), logsList, currentLog)
            docValidator.setReturnCity(CStr(GetDataField(dataReader, birthDocReturnCityField)), logsList, currentLog)
            ' The source state text goes through GetStateCode on the destination connection before
            ' it reaches the validator.
            docValidator.setReturnState(GetStateCode(sqlDestConnection, CStr(GetDataField(dataReader, birthDocReturnStateField))), logsList, currentLog)
            docValidator.setReturnZip(CStr(GetDataField(dataReader, birthDocReturnZipField)), logsList, currentLog)
            docValidator.setPages(CInt(GetDataFieldAsInteger(dataReader, birthDocPagesField, logsList, currentLog)), logsList, currentLog)

            ' Alert message, race and hospital are optional. Each becomes a labelled note only
            ' when its field is non-empty.
            If Not String.IsNullOrEmpty(CStr(GetDataField(dataReader, birthAlertMsgField))) Then
                docValidator.setNotes("AlertMsg: " & GetDataField(dataReader, birthAlertMsgField), logsList, currentLog)
            End If
            If Not String.IsNullOrEmpty(CStr(GetDataField(dataReader, birthRaceField))) Then
                docValidator.setNotes("Race: " & GetDataField(dataReader, birthRaceField), logsList, currentLog)
            End If
            If Not String.IsNullOrEmpty(CStr(GetDataField(dataReader, birthHospitalField))) Then
                docValidator.setNotes("Hospital: " & GetDataField(dataReader, birthHospitalField), logsList, currentLog)
            End If

            ''get document object
            Dim document As Document = docValidator.Validate(logsList)

            ''insert document record and return Doc ID
            If InsertDocRecord(sqlDestConnection, document) > 0 Then
                ' The new ID is read from "Documents" on the same connection directly after the
                ' insert. Every dependent record below is keyed by this value.
                docID = GetNewRecordID(sqlDestConnection, "Documents")
                ' The conversion key ties the new DocID to the cleaned source document number,
                ' under department "Birth" with an empty attachment ID.
                Dim ck As New ConversionStorage.Domain.ConversionKey
                ck.DocID = docID
                ck.DocumentID = currentLog.DocNumber
                ck.Department = "Birth"
                ck.AttachmentID = String.Empty
                ConversionStorage.DataController.ConversionKeyProvider.StoreConversionKey(ck)

                ' The instrument is built from the validator's state, so it reflects the
                ' instrument code set earlier for birthDocType.
                Dim docInstrument As ConversionStorage.Domain.DocumentInstrument = docValidator.ValidateDocInstrument(docID)
                ConversionStorage.DataController.DocumentInstruments.StoreDocumentInstrument(docInstrument)
                InsertEventLogs(sqlDestConnection, docID, currentLog.DocNumber, 1, 0)
                ' The birth/death detail is filled only after docID exists. Its setters take the
                ' same logsList and currentLog as the document setters.
                birthDeathValidator.setDocID(docID)

                birthDeathValidator.setRecordType("Birth", logsList, currentLog)
                birthDeathValidator.setLastName(CStr(GetDataField(dataReader, birthLastNameField)), logsList, currentLog)
                birthDeathValidator.setFirstName(CStr(GetDataField(dataReader, birthFirstNameField)), logsList, currentLog)
                birthDeathValidator.setMiddleName(CStr(GetDataField(dataReader, birthMiddleNameField)), logsList, currentLog)
                birthDeathValidator.setFatherName(CStr(GetDataField(dataReader, birthFatherNameField)), logsList, currentLog)
                birthDeathValidator.setMotherName(CStr(GetDataField(dataReader, birthMotherNameField)), logsList, currentLog)
                birthDeathValidator.setGender(CStr(GetDataField(dataReader, birthSexField)), logsList, currentLog)
                ' The date of birth comes through GetDataFieldAsDate and is then converted with
                ' CDate before being passed to setBirthDate.
                birthDeathValidator.setBirthDate(CDate(GetDataFieldAsDate(dataReader, birthDOBField, logsList, currentLog)), logsList, currentLog)
                birthDeathValidator.setCity(CStr(GetDataField(dataReader, birthCityField)), logsList, currentLog)
                birthDeathValidator.setCounty(CStr(GetDataField(dataReader, birthCountyField)), logsList, currentLog)
                Dim birthDeath As ConversionStorage.Domain.BirthAndDeath = birthDeathValidator.Validate
                ConversionStorage.DataController.BirthAndDeath.StoreBirthAndDeath(birthDeath)

                ''INSERT ORIGINAL IMAGE INFO
                Dim imageFileName As String = CStr(GetDataField(dataReader, birthImageFileNameField))
                ' Images are processed last, after every database row for this document has been
                ' stored, and they use the same docID and cleaned docNumber.
                ProcessImages(docID, docNumber, dataReader, imageFileName, sqlDestConnection, cmdDest, srcPath, destPath, copyMoveType, logsList)
            End If
            ' Every pending log gets this document's ID. If InsertDocRecord returned zero, docID
            ' is still 0 and the logs are stored with 0.
            If logsList.Any Then
                For Each cLog As ConversionLog In logsList
                    cLog.DocID = docID
                Next
                ConversionStorage.DataController.ConversionLogProvider.StoreConversionLogs(logsList)
                ' Clearing matters because logsList is the caller's list. Without it the next row
                ' would store these entries again.
                logsList.Clear()
            End If
        Catch ex As Exception
            ' The exception is logged with doc ID 0 and whatever document number was known when it
            ' was thrown. The inner exception text is added when one exists.
            WriteConversionLog(0, currentLog.DocNumber, String.Empty, String.Empty, ex.Message, If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.ToString()), "Exception occurred creating birth record", ConversionSections.Birth.ToString, EventType.Exception.ToString)
        End Try
        ' This block runs whether or not the Try failed. Logs collected before an exception are
        ' still stored, with docID set to the new ID if the failure came after the insert, or 0
        ' otherwise.
        If logsList.Any Then
            For Each cLog As ConversionLog In logsList
                cLog.DocID = docID
            Next
            ConversionStorage.DataController.ConversionLogProvider.StoreConversionLogs(logsList)
            logsList.Clear()
        End If
    End Sub

End Module
