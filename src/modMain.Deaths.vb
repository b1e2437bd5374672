' Converts one death-certificate row from the source reader into destination records. Document
' fields (department, number, recording date, notes, book and page, return address, page count)
' are set on a DocumentsValidator. Death-specific fields are set on a BirthAndDeathValidator. The
' document is inserted first, and only when that insert reports affected rows do the conversion
' key, document instrument, event log, birth-and-death record and images follow, all tied to the
' new DocID. Problems are gathered in the caller's logsList, stamped with that DocID, stored, and
' the list is cleared so the next call starts empty.
Imports System.Data.SqlClient
Imports ConversionStorage
Imports ConversionStorage.Domain
Imports ConversionStorage.DataController
Imports Status

Partial Module modMain

    ''' <summary>
    ''' dataReader is untyped and read only through the GetDataField helpers. status is used only
    ''' for the progress message, while cmdDest, srcPath, destPath and copyMoveType are passed
    ''' straight through to ProcessImages.
    ''' </summary>
    Public Sub ProcessDeath(ByVal dataReader As Object, ByVal sqlDestConnection As SqlConnection,
                          ByVal cmdDest As SqlCommand,
                          ByVal status As Status, ByVal logsList As List(Of ConversionLog),
                          ByVal srcPath As String, ByVal destPath As String, ByVal copyMoveType As GlobalMethods.CopyOrMoveImage)

        Dim docValidator As New DocumentsValidator
        Dim validator As New BirthAndDeathValidator
        ' Stays 0 unless the document insert succeeds, so log entries from a failed insert or an
        ' early exception are stored with DocID 0.
        Dim DocID As Integer = 0
        Dim DeptID As Integer = 0
        Dim DocNumber As String
        Dim currentLog As ConversionLog = New ConversionLog
        ' Preset so that an exception thrown before the source number is read still logs under a
        ' recognisable document number.
        currentLog.DocNumber = "Unknown"
        currentLog.ConversionSection = GlobalMethods.ConversionSections.Death.ToString
        Try
            Dim imageFileName As String
            Dim IsBook As Boolean

            DeptID = GetDepartmentID(sqlDestConnection, DEATH_DEPT_NAME)
            docValidator.setDepartmentID(DeptID)
            DocNumber = GetDataField(dataReader, deathDocNumField)
            ' currentLog keeps the raw number while DocNumber gets the cleaned text. The
            ' conversion key and log calls below use the raw value, whereas the status text and
            ' ProcessImages use the cleaned one.
            currentLog.DocNumber = DocNumber
            DocNumber = Cleaner.cleanText(DocNumber, logsList, currentLog)
            docValidator.setDocNumber(DocNumber)
            status.UpdateStatus("Converting Death Certificate " & DocNumber, False)
            ' Nested Try so that a missing or unparsable filing date only affects the recording
            ' date and does not abandon the whole record.
            Try
                Dim filingDate As String = GetDataField(dataReader, deathRecDateField)
                If Not String.IsNullOrEmpty(filingDate) Then
                    Dim filedatevalue As Date = ParseDateTime(filingDate, "FilingDate", logsList, currentLog, "")
                    docValidator.setRecordingDateTime(filedatevalue, DEFAULT_DATE, logsList, currentLog)
                Else
                    frmMain.WriteLogEntry("Doc#: " & DocNumber & " Blank Filing Date using: " & DEFAULT_DATE)
                    docValidator.setRecordingDateTime(DEFAULT_DATE, DEFAULT_DATE, logsList, currentLog)
                End If
            Catch ex As Exception
                ' Any failure while reading or parsing the filing date ends up here, passing
                ' Nothing with DEFAULT_DATE as the fallback argument instead of a parsed value.
                docValidator.setRecordingDateTime(Nothing, DEFAULT_DATE, logsList, currentLog)
            End Try

            ' The certificate number is used twice: once as the file number and once as a note
            ' prefixed "CERT#: ".
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathCertNumField))) Then
                docValidator.setFileNumber(GetDataField(dataReader, deathCertNumField), logsList, currentLog)
                docValidator.setNotes("CERT#: " & GetDataField(dataReader, deathCertNumField), logsList, currentLog)
            End If

            ' The age note is built only when at least one of the four parts is present, so a bare
            ' "Age" is never stored. Example: years "45", months "3" and the rest empty gives "Age
            ' Years: 45 Months: 3".
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathYearsField)) Or Not String.IsNullOrEmpty(GetDataField(dataReader, deathMonthsField)) Or Not String.IsNullOrEmpty(GetDataField(dataReader, deathHrsField)) Or Not String.IsNullOrEmpty(GetDataField(dataReader, deathMinsField))) Then
                Dim years As String = GetDataField(dataReader, deathYearsField)
                Dim months As String = GetDataField(dataReader, deathMonthsField)
                Dim hours As String = GetDataField(dataReader, deathHrsField)
                Dim minutes As String = GetDataField(dataReader, deathMinsField)
                Dim age As String = "Age"
                If Not String.IsNullOrEmpty(years) Then
                    age = age & " Years: " & years
                End If
                If Not String.IsNullOrEmpty(months) Then
                    age = age & " Months: " & months
                End If
                If Not String.IsNullOrEmpty(hours) Then
                    age = age & " Hours: " & hours
                End If
                If Not String.IsNullOrEmpty(minutes) Then
                    age = age & " Minutes: " & minutes
                End If
                docValidator.setNotes(age, logsList, currentLog)
            End If

            ' Unlike the other notes, the comments field is passed with no emptiness check and no
            ' label prefix.
            docValidator.setNotes(GetDataField(dataReader, deathCommentsField), logsList, currentLog)
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathDocTypeField))) Then
                docValidator.setNotes("DOCUMENT: " & GetDataField(dataReader, deathDocTypeField), logsList, currentLog)
            End If
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathPlaceField))) Then
                ' Place of death, cemetery, plot and informant go to the birth-and-death
                ' validator, which holds them until its Validate call after the document exists.
                validator.setPlaceOfDeath(GetDataField(dataReader, deathPlaceField), logsList, currentLog)
            End If
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathCemeteryField))) Then
                validator.setCemetery(GetDataField(dataReader, deathCemeteryField), logsList, currentLog)
            End If
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathPlotField))) Then
                validator.setPlot(GetDataField(dataReader, deathPlotField), logsList, currentLog)
            End If
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathOccupationField))) Then
                docValidator.setNotes("Occupation: " & GetDataField(dataReader, deathOccupationField), logsList, currentLog)
            End If
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathAddressField))) Then
                docValidator.setNotes("Address: " & GetDataField(dataReader, deathAddressField), logsList, currentLog)
            End If
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathInformantField))) Then
                validator.setInformant(GetDataField(dataReader, deathInformantField), logsList, currentLog)
            End If
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathMaidenNameField))) Then
                docValidator.setNotes("Maiden Name: " & GetDataField(dataReader, deathMaidenNameField), logsList, currentLog)
            End If
            ' The instrument code is resolved against the destination connection using the death
            ' document type, before the document is validated.
            docValidator.setInstrumentCode(sqlDestConnection, deathVitalDocType, logsList, currentLog)
            IsBook = True
            ' All three values are read up front, but they are applied to the document only when
            ' the volume or page value is non-empty.
            Dim bData = CStr(GetDataField(dataReader, deathDocBookField))
            Dim pData = CStr(GetDataField(dataReader, deathDocPageField))
            Dim vData = CStr(GetDataField(dataReader, deathDocVolCertField))
            If IsBook Then
                If (Not String.IsNullOrEmpty(vData) Or Not String.IsNullOrEmpty(pData)) Then
                    docValidator.setBook(vData, logsList, currentLog)
                    docValidator.setPage(pData, logsList, currentLog)
                    docValidator.setVolume(bData, logsList, currentLog)
                End If
            Else
                docValidator.setBook(bData, logsList, currentLog)
                docValidator.setPage(pData, logsList, currentLog)
            End If

            ' The return date goes through GetDataFieldAsDate, which receives the log list and
            ' current log entry.
            docValidator.setDateReturned(GetDataFieldAsDate(dataReader, deathDocReturnDateField, logsList, currentLog), logsList, currentLog)
            docValidator.setReturnTo(GetDataField(dataReader, deathDocReturnToField), logsList, currentLog)
            docValidator.setReturnAdd1(GetDataField(dataReader, deathDocReturnAddress1Field), logsList, currentLog)
            docValidator.setReturnAdd2(GetDataField(dataReader, deathDocReturnAddress2Field), logsList, currentLog)
            docValidator.setReturnCity(GetDataField(dataReader, deathDocReturnCityField), logsList, currentLog)
            Dim dataStr As String = GetDataField(dataReader, deathDocReturnStateField)
            ' The source state text is translated through GetStateCode on the destination
            ' connection, and the resulting code is what gets stored.
            Dim state As String = GetStateCode(sqlDestConnection, dataStr)
            docValidator.setReturnState(state, logsList, currentLog)
            docValidator.setReturnZip(GetDataField(dataReader, deathDocReturnZipField), logsList, currentLog)
            docValidator.setPages(GetDataFieldAsInteger(dataReader, deathDocPagesField, logsList, currentLog), logsList, currentLog)

            'Name of town where the death occurred
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathCityField))) Then
                ' The death city and county are recorded twice: as labelled notes here, and as
                ' fields on the birth-and-death record further down.
                docValidator.setNotes("Death City: " & GetDataField(dataReader, deathCityField), logsList, currentLog)
            End If
            'Death County
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathCountyField))) Then
                docValidator.setNotes("Death County: " & GetDataField(dataReader, deathCountyField), logsList, currentLog)
            End If

            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathMaritalStatusField))) Then
                docValidator.setNotes("Marital Status: " & GetDataField(dataReader, deathMaritalStatusField), logsList, currentLog)
            End If
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathSpouseField))) Then
                docValidator.setNotes("Spouse: " & GetDataField(dataReader, deathSpouseField), logsList, currentLog)
            End If

            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathCityOfBirthField))) Then
                docValidator.setNotes("City Of Birth: " & GetDataField(dataReader, deathCityOfBirthField), logsList, currentLog)
            End If
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathStateOfBirthField))) Then
                docValidator.setNotes("State Of Birth: " & GetDataField(dataReader, deathStateOfBirthField), logsList, currentLog)
            End If
            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathCountyOfBirthField))) Then
                docValidator.setNotes("County Of Birth: " & GetDataField(dataReader, deathCountyOfBirthField), logsList, currentLog)
            End If

            If (Not String.IsNullOrEmpty(GetDataField(dataReader, deathRaceField))) Then
                docValidator.setNotes("Race: " & GetDataField(dataReader, deathRaceField), logsList, currentLog)
            End If

            ' Validate must follow every document setter, because it produces the Document that
            ' gets inserted, and it receives the log list.
            Dim document As ConversionStorage.Domain.Document = docValidator.Validate(logsList)
            ' The insert's row count gates everything that needs a DocID. A result of zero or less
            ' skips the dependent records and images and writes a single exception log entry
            ' instead.
            If (InsertDocRecord(sqlDestConnection, document)) > 0 Then
                'Get Document ID
                DocID = GetNewRecordID(sqlDestConnection, "Documents")
                Dim convKey As New ConversionKey
                convKey.DocID = DocID
                ' The conversion key stores the raw source number from currentLog, not the cleaned
                ' DocNumber.
                convKey.DocumentID = currentLog.DocNumber
                convKey.Department = "Death"
                convKey.AttachmentID = String.Empty
                ConversionKeyProvider.StoreConversionKey(convKey)

                ' The instrument can only be built here because it needs the DocID returned by the
                ' insert.
                Dim docInstrument As DocumentInstrument = docValidator.ValidateDocInstrument(DocID)
                DocumentInstruments.StoreDocumentInstrument(docInstrument)
                InsertEventLogs(sqlDestConnection, DocID, currentLog.DocNumber, 1, 0)
                ' The DocID has to be set before this validator's Validate call so the
                ' birth-and-death record links to the inserted document.
                validator.setDocID(DocID)
                'Set values for the death record and insert the record
                validator.setRecordType("Death", logsList, currentLog)

                validator.setLastName(GetDataField(dataReader, deathLastNameField), logsList, currentLog)
                validator.setFirstName(GetDataField(dataReader, deathFirstNameField), logsList, currentLog)
                validator.setMiddleName(GetDataField(dataReader, deathMiddleNameField), logsList, currentLog)

                'Father's name
                validator.setFatherName(GetDataField(dataReader, deathFatherNameField), logsList, currentLog)

                'Mother's name
                validator.setMotherName(GetDataField(dataReader, deathMotherNameField), logsList, currentLog)

                validator.setGender(GetDataField(dataReader, deathSexField), logsList, currentLog)
                validator.setSSN(GetDataField(dataReader, deathSSNField), logsList, currentLog)

                'dob
                validator.setBirthDate(GetDataFieldAsDate(dataReader, deathDOBField, logsList, currentLog), logsList, currentLog)

                'DOD
                validator.setDeathDate(GetDataFieldAsDate(dataReader, deathDODField, logsList, currentLog), logsList, currentLog)
                validator.setCity(GetDataField(dataReader, deathCityField), logsList, currentLog)
                validator.setCounty(GetDataField(dataReader, deathCountyField), logsList, currentLog)
                ' Unlike the document validator, this Validate call takes no log list.
                Dim birthDeathRecord As ConversionStorage.Domain.BirthAndDeath = validator.Validate()
                ConversionStorage.DataController.BirthAndDeath.StoreBirthAndDeath(birthDeathRecord)
                'Process image
                imageFileName = GetDataField(dataReader, deathImageFileNameField)

                ' Falls back to the second image-name column when the first is empty.
                ' ProcessImages is called even if both are empty.
                If (String.IsNullOrEmpty(imageFileName)) Then
                    imageFileName = GetDataField(dataReader, deathImageFileName2Field)
                End If
                ' ProcessImages receives the same logsList, so any entries it adds are included in
                ' the flush that follows.
                ProcessImages(DocID, DocNumber, dataReader, imageFileName, sqlDestConnection,
                               cmdDest, srcPath, destPath, copyMoveType, logsList)
            Else
                WriteConversionLog(0, currentLog.DocNumber, String.Empty, String.Empty, Nothing,
                                           "Error creating death document doc# " & DocNumber,
                                           "Death Document not created", GlobalMethods.ConversionSections.Death.ToString, GlobalMethods.EventType.Exception.ToString)
            End If

            ' Stamps every pending entry with the final DocID, including entries logged before the
            ' insert, stores them, and clears the list so they are not stored twice.
            If (logsList.Any) Then
                For Each log As ConversionLog In logsList
                    log.DocID = DocID
                Next
                ConversionLogProvider.StoreConversionLogs(logsList)
                logsList.Clear()
            End If
        Catch ex As Exception
            ' Errors after the document insert land here too, so the document may already be
            ' stored. Entries added to logsList before the exception are stored below.
            WriteConversionLog(0, currentLog.DocNumber, String.Empty, String.Empty, ex.Message, If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.ToString), _
                               "Exception occurred creating death record", GlobalMethods.ConversionSections.Death.ToString, GlobalMethods.EventType.Exception.ToString)
        End Try
        ' Stores entries left unsaved when an exception skipped the flush inside the Try block, so
        ' the next record does not store them under its own DocID.
        If (logsList.Any) Then
            ' Reached only when the Try block exited before its own flush. DocID here is 0 if the
            ' failure happened before the insert returned an ID.
            For Each log As ConversionLog In logsList
                log.DocID = DocID
            Next
            ConversionStorage.DataController.ConversionLogProvider.StoreConversionLogs(logsList)
            logsList.Clear()
        End If
    End Sub

End Module
