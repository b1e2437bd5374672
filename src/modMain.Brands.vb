Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.IO
Imports ConversionStorage.Domain
Imports BrilaLio.GlobalMethods
Partial Module modMain

#Region "Process Main Records"

	''' <summary>
	''' Converts one legacy brand record, read from the current row of dataReader, into the
	''' destination database. It loads a DocumentsValidator with the row's fields and builds a
	''' Document. It then either updates an already converted document or inserts a new one with
	''' receipt, conversion key and instrument. Finally it stores one custom field value per
	''' non-blank brand column. dataReader is typed Object and indexed late-bound by column name, so
	''' it must already sit on a row. Any exception is logged and not rethrown, so one bad record
	''' never stops the caller.
	''' </summary>
	Public Sub ProcessMarksNBrands(ByVal dataReader As Object, ByVal sqlDestConnection As System.Data.SqlClient.SqlConnection, ByVal status As Status, ByVal logsList As List(Of ConversionStorage.Domain.ConversionLog))
		' One validator per record. Every set call below feeds it, and Validate and
		' ValidateDocInstrument build their results from what was set, so all setters must run
		' before those two calls.
		Dim modelValidator As New DocumentsValidator
		Dim newDocument As ConversionStorage.Domain.Document
		Dim newDocInstrument As ConversionStorage.Domain.DocumentInstrument
		Dim addedDocInstrument As ConversionStorage.Domain.DocumentInstrument
		Dim currentDoc As ConversionStorage.Domain.Document
		Dim currentDocInstrument As ConversionStorage.Domain.DocumentInstrument
		Dim sqlCommand As SqlCommand
		Dim saveType As String = String.Empty
		' Destination document ID that every custom field value below is stored against. It is set
		' by GetDocID in update mode and by GetNewRecordID after a successful insert.
		Dim docID As Integer
		Dim docInstrumentID As Integer
		Dim departmentID As Integer = 0
		' Receives the paid amount of the validated document. A value above zero is what triggers
		' receipt creation on insert and receipt item and transaction updates on update.
		Dim tempDecimal As Decimal = 0
		Dim tempNumber As Integer
		Dim tempDate As DateTime
		Dim tempFile As String
		Dim tempYN As Boolean
		Dim tempBook As String
		Dim tempPage As String
		Dim tempText As String
		Dim docNumber As String
		Dim brandID As String
		Dim receiptNumber As String
		Dim receiptID As Integer
		Dim tempState As String
		Dim tempString As String
		Dim customFieldName As String = String.Empty
		Dim customFieldValue As String = String.Empty
		''Custom Field Values
		''All use the following variables
		Dim customFieldGroupID As Integer
		Dim customFieldID As Integer
		''AKA or Brand Name
		Dim currentValue1 As String
		Dim newCustomFieldValue1 As ConversionStorage.Domain.CustomFieldValue
		''Letter
		Dim currentValue2 As String
		Dim newCustomFieldValue2 As ConversionStorage.Domain.CustomFieldValue
		''Numbers
		Dim currentValue3 As String
		Dim newCustomFieldValue3 As ConversionStorage.Domain.CustomFieldValue
		''Mark or Character
		Dim currentValue4 As String
		Dim newCustomFieldValue4 As ConversionStorage.Domain.CustomFieldValue
		''Ranch
		Dim currentValue5 As String
		Dim newCustomFieldValue5 As ConversionStorage.Domain.CustomFieldValue
		'Transferred To
		Dim currentValue6 As String
		Dim newCustomFieldValue6 As ConversionStorage.Domain.CustomFieldValue
		'Transferred From
		Dim currentValue7 As String
		Dim newCustomFieldValue7 As ConversionStorage.Domain.CustomFieldValue
		'File Date
		Dim currentValue8 As String
		Dim currentDate As DateTime
		Dim newCustomFieldValue8 As ConversionStorage.Domain.CustomFieldValue
		Dim currentValue9 As String
		Dim currentDate2 As DateTime
		Dim newCustomFieldValue9 As ConversionStorage.Domain.CustomFieldValue
		'Animal Type and Sex
		Dim currentValue10 As String
		Dim newCustomFieldValue10 As ConversionStorage.Domain.CustomFieldValue
		Dim currentValue11 As String
		Dim newCustomFieldValue11 As ConversionStorage.Domain.CustomFieldValue
		'Ear Mark or Side 1 and Side 2
		Dim currentValue12 As String
		Dim newCustomFieldValue12 As ConversionStorage.Domain.CustomFieldValue
		Dim currentValue13 As String
		Dim newCustomFieldValue13 As ConversionStorage.Domain.CustomFieldValue
		Dim currentValue14 As String
		Dim newCustomFieldValue14 As ConversionStorage.Domain.CustomFieldValue
		'location
		Dim currentValue15 As String
		Dim newCustomFieldValue15 As ConversionStorage.Domain.CustomFieldValue
		Dim currentValue16 As String
		Dim newCustomFieldValue16 As ConversionStorage.Domain.CustomFieldValue

		' currentLog and newLog are the same object. The setters and the cleaner receive it so
		' their entries carry this record's doc number, which reads "Unknown" until the number is
		' taken from the row.
		Dim newLog As New ConversionStorage.Domain.ConversionLog
		newLog.DocNumber = "Unknown"
		newLog.ConversionSection = ConversionSections.Documents.ToString
		Dim currentLog As ConversionStorage.Domain.ConversionLog = newLog

		' The add or update mode is read from the form's radio button on every call, so changing
		' it during a run changes how every later record is saved.
		If frmMain.radAddDocs.Checked Then
			saveType = "Add Records"
		Else
			saveType = "Update Records"
		End If

		Try
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
			' Resolved from the brands department name for every record. The same ID scopes the
			' validator and the later GetDocID and GetDocument lookups, so existing documents are
			' matched only within this department.
			departmentID = GetDepartmentID(sqlDestConnection, BRANDS_DEPT_NAME)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
			modelValidator.setDepartmentID(departmentID)

			brandID = GetDataField(dataReader, brandsIdField)
			docNumber = GetDataField(dataReader, brandsDocNumField)
			' The raw number is put on the log before cleaning, so any entry Cleaner writes names
			' the record as it appeared in the legacy data; docNumber then holds the cleaned value
			' used for lookups and status text.
			currentLog.DocNumber = docNumber
			docNumber = Cleaner.cleanText(docNumber, logsList, currentLog)
			modelValidator.setDocNumber(docNumber)
			status.UpdateStatus("Converting Brands Doc " & docNumber, False)

			Try
				' The recording date is set on every path. A blank filing date is written to the
				' form log and replaced with DEFAULT_DATE. If anything in this block throws, the
				' Catch passes Nothing with DEFAULT_DATE as the fallback argument.
				tempText = GetDataField(dataReader, brandsFileDateField)
				If Not String.IsNullOrEmpty(tempText) Then
					tempDate = ParseDateTime(tempText, "FilingDate", logsList, currentLog, "")
					modelValidator.setRecordingDateTime(tempDate, DEFAULT_DATE, logsList, currentLog)
				Else
					frmMain.WriteLogEntry("Doc#: " & docNumber & " Blank Filing Date using: " & DEFAULT_DATE)
					modelValidator.setRecordingDateTime(DEFAULT_DATE, DEFAULT_DATE, logsList, currentLog)
				End If
			Catch ex As Exception
				modelValidator.setRecordingDateTime(Nothing, DEFAULT_DATE, logsList, currentLog)
			End Try

			tempYN = False
			tempFile = GetDataField(dataReader, brandsBookField)
			tempPage = GetDataField(dataReader, brandsPageField)
			tempBook = GetDataField(dataReader, brandsVolCertField)
			If tempYN = True Then
				''This must be a new record. The file is not a new file.
				If Not String.IsNullOrEmpty(tempBook) Or Not String.IsNullOrEmpty(tempPage) Then
					modelValidator.setBook(tempBook, logsList, currentLog)
					modelValidator.setPage(tempPage, logsList, currentLog)
					modelValidator.setVolume(tempFile, logsList, currentLog)
				End If
			Else
				modelValidator.setBook(tempFile, logsList, currentLog)
				modelValidator.setPage(tempPage, logsList, currentLog)
			End If
			' Date columns go through GetDataFieldAsDate, which receives the log list and current
			' log so an unreadable date is reported against this record rather than stopping it.
			modelValidator.setDocumentDate(GetDataFieldAsDate(dataReader, brandsDocumentDateField, logsList, currentLog), logsList, currentLog)
			modelValidator.setValidatedDate(GetDataFieldAsDate(dataReader, brandsValidationDateField, logsList, currentLog), logsList, currentLog)

			' The owner name is what becomes the document's received-from party; the return-to
			' block after it copies the mailing fields one by one.
			modelValidator.setReceivedFrom(GetDataField(dataReader, brandsOwnerNameField), logsList, currentLog)
			modelValidator.setDateReturned(GetDataFieldAsDate(dataReader, brandsReturnDateField, logsList, currentLog), logsList, currentLog)
			modelValidator.setReturnTo(GetDataField(dataReader, brandsReturnToField), logsList, currentLog)
			modelValidator.setReturnAdd1(GetDataField(dataReader, brandsReturnAdd1Field), logsList, currentLog)
			modelValidator.setReturnAdd2(GetDataField(dataReader, brandsReturnAdd2Field), logsList, currentLog)
			modelValidator.setReturnCity(GetDataField(dataReader, brandsReturnCityField), logsList, currentLog)
			' The legacy state text is looked up through the destination connection, and only the
			' code returned by GetStateCode reaches the validator.
			tempState = GetStateCode(sqlDestConnection, GetDataField(dataReader, brandsReturnStateField))
			modelValidator.setReturnState(tempState, logsList, currentLog)

			modelValidator.setReturnZip(GetDataField(dataReader, brandsReturnZipField), logsList, currentLog)
			modelValidator.setPages(GetDataFieldAsInteger(dataReader, brandsPagesField, logsList, currentLog), logsList, currentLog)
			modelValidator.setFilingFee(GetDataFieldAsDecimal(dataReader, brandsFeeField, logsList, currentLog), logsList, currentLog)
			' Phone, email, agent name and comments have no dedicated document fields. Each
			' non-blank one goes to setNotes with its own label prefix, in that order, and a blank
			' column is skipped so no empty label is sent.
			tempString = GetDataField(dataReader, brandsPhoneField)
			If Not String.IsNullOrEmpty(tempString) Then
				modelValidator.setNotes("PHONE: " + tempString, logsList, currentLog)
			End If
			tempString = GetDataField(dataReader, brandsEmailField)
			If Not String.IsNullOrEmpty(tempString) Then
				modelValidator.setNotes("Email: " + tempString, logsList, currentLog)
			End If
			tempString = GetDataField(dataReader, brandsAgentNameField)
			If Not String.IsNullOrEmpty(tempString) Then
				modelValidator.setNotes("AGENT NAME: " + tempString, logsList, currentLog)
			End If
			tempString = GetDataField(dataReader, brandsCommentsField)
			If Not String.IsNullOrEmpty(tempString) Then
				modelValidator.setNotes("COMMENTS: " + tempString, logsList, currentLog)
			End If

			' The instrument type is resolved by name through the destination connection and is
			' the last value set before Validate runs.
			modelValidator.setInstrumentName(sqlDestConnection, brandsInstrumentTypeName, logsList, currentLog)

			' Validate turns everything set above into the one Document used by both save paths;
			' it is called once per record.
			newDocument = modelValidator.Validate(logsList)
			tempDecimal = newDocument.Paid

			If saveType = "Update Records" Then
				''Updating In DocTrac
				''This section will attempt to find the existing record in the previously converted data and import current information
				status.UpdateStatus("Updating existing doc" + " " + docNumber, False)
				' A docID of zero or less means no converted document with this cleaned number
				' exists in the department. In that case nothing is updated and the else branch
				' logs an invalid entry.
				docID = GetDocID(sqlDestConnection, docNumber, departmentID)
				If docID > 0 Then
					docInstrumentID = GetDocInstrumentID(sqlDestConnection, docID)
					' The stored document is loaded as a domain object and merged with the freshly
					' validated one, so only the fields UpdateExistingDocFields copies over are
					' changed before it is written back.
					currentDoc = ConversionStorage.DataController.Documents.GetDocument(docNumber, departmentID)
					currentDoc = UpdateExistingDocFields(currentDoc, newDocument)
					ConversionStorage.DataController.Documents.UpdateDocument(currentDoc)
					'New tables with Document Property Values
					'This data should be added earlier in the PARCEL Conversion and will be updated now
					''Document Display and its related Objects will need to be updated as data is added to DocTrac
					newDocInstrument = modelValidator.ValidateDocInstrument(docID)
					newDocInstrument.Book = GetDataField(dataReader, docBookField)
					newDocInstrument.Page = GetDataField(dataReader, docPageField)
					newDocInstrument.VolCert = GetDataField(dataReader, docVolField)
					' The stored instrument, found through docInstrumentID, is merged with the
					' rebuilt instrument and written back the same way the document was above.
					currentDocInstrument = ConversionStorage.DataController.DocumentInstruments.GetDocInstrument(docInstrumentID)
					currentDocInstrument = UpdateExistingDocInstrumentFields(currentDocInstrument, newDocInstrument)
					ConversionStorage.DataController.DocumentInstruments.UpdateDocumentInstrument(currentDocInstrument)
					' Receipt items and transactions are updated only when the new data carries a
					' payment, and they are tied to the receipt already linked to the stored
					' document; no new receipt is created on this path.
					If tempDecimal > 0 Then
						UpdateConvertedReceiptItems(sqlDestConnection, docID, currentDoc.ReceiptID, newDocInstrument.InstrumentId, tempDecimal)
						UpdateConvertedTransactions(sqlDestConnection, docID, currentDoc.ReceiptID, tempDecimal)
					End If
				Else
					' The failed lookup is recorded under the Documents section with the legacy
					' doc number from currentLog.
					WriteConversionLog(0, currentLog.DocNumber, customFieldName, customFieldValue, "Unable to find existing docId", "No DocID found", "Unable to find document docId to do update", ConversionSections.Documents.ToString, EventType.Invalid_Entry.ToString)
				End If
			Else
				''Insert New Records into DocTrac
				''This section will import data into new documents
				status.UpdateStatus("Inserting new doc" + " " + docNumber, False)

				' Zero and empty mean no receipt. A record with no payment is inserted without
				' one, and newDocument.ReceiptID keeps whatever Validate gave it.
				receiptID = 0
				receiptNumber = String.Empty
				If tempDecimal > 0 Then
					' Receipt numbers follow the count of existing receipts. With 41 receipts
					' stored, tempNumber is 42 and the number becomes "CO000042". PadLeft only
					' pads, so past 999999 the number grows to seven digits instead of being cut.
					tempNumber = GetReceiptCount(sqlDestConnection) + 1
					receiptNumber = "CO" + tempNumber.ToString.PadLeft(6, "0"c)
					Dim newReceipt As New ConversionStorage.Domain.Receipt
					newReceipt.ReceiptNumber = receiptNumber
					' The receipt takes the document's recording date and paid amount, so its date
					' and total match the filing being inserted.
					newReceipt.ReceiptDateTime = newDocument.RecordDateTime
					newReceipt.Amount = tempDecimal
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.receipt.StoreReceipt(newReceipt)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					' The ID is fetched right after StoreReceipt so that it belongs to this
					' receipt. It is set on the document before InsertDocRecord so the inserted
					' document row carries the link.
					receiptID = GetNewRecordID(sqlDestConnection, "Receipts")
					newDocument.ReceiptID = receiptID
				End If

				' The conversion key, instrument and event log are created only when the insert
				' reports affected rows. The new docID is read immediately afterwards, for the
				' same reason as the receipt ID.
				If InsertDocRecord(sqlDestConnection, newDocument) > 0 Then
					docID = GetNewRecordID(sqlDestConnection, "Documents")
					' iLastDocID is module-level state and is left holding the ID of the most
					' recently inserted document.
					iLastDocID = docID
					''Add Instrument
					Dim newKey As New ConversionStorage.Domain.ConversionKey
					newKey.DocID = docID
					newKey.DocumentID = currentLog.DocNumber
					newKey.Department = "Brands"
					newKey.AttachmentID = String.Empty
					ConversionStorage.DataController.ConversionKeyProvider.StoreConversionKey(newKey)

					' The instrument can only be validated once docID exists, so it is built and
					' stored after the document insert and before the event log entry.
					addedDocInstrument = modelValidator.ValidateDocInstrument(docID)
					ConversionStorage.DataController.DocumentInstruments.StoreDocumentInstrument(addedDocInstrument)
					InsertEventLogs(sqlDestConnection, docID, currentLog.DocNumber, EventLogsType.Add_Document, 0)
				End If

			End If

			' Without a document (none found to update, or the insert stored nothing) there is nothing
			' to hang custom field values on, so the record ends here.
			If docID = 0 Then Exit Try
			sqlCommand = New SqlCommand
			sqlCommand.Connection = sqlDestConnection

			''Get Custome Field Group
			customFieldGroupID = GetCustomFieldGroupID(sqlDestConnection, brandsCustomFieldGroupName)

			'Name
			customFieldID = 0
			' Every custom field block follows this pattern: skip on DBNull, resolve the field ID,
			' read the value, skip again if it is empty, then store one value row for docID. A
			' missing or blank column writes nothing, and customFieldID is reassigned in each
			' block before use, so one block's ID never carries into the next.
			If Not IsDBNull(dataReader(brandsBrandNameField)) Then
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsNameCustomFieldName)
				currentValue1 = GetDataField(dataReader, brandsBrandNameField)
				If Not String.IsNullOrEmpty(currentValue1) Then
					newCustomFieldValue1 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue1.FieldID = customFieldID
					newCustomFieldValue1.DocID = docID
					newCustomFieldValue1.FieldValue = currentValue1
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue1)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If

			'Letter
			If Not IsDBNull(dataReader(brandsLetterFieldName)) Then
				' The letter portion of the brand is stored as its own custom field, separate from
				' the numbers and the mark.
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsLetterCustomFieldName)
				currentValue2 = GetDataField(dataReader, brandsLetterFieldName)
				If Not String.IsNullOrEmpty(currentValue2) Then
					newCustomFieldValue2 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue2.FieldID = customFieldID
					newCustomFieldValue2.DocID = docID
					newCustomFieldValue2.FieldValue = currentValue2
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue2)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'Numbers
			If Not IsDBNull(dataReader(brandsNumbersFieldName)) Then
				' Numbers are stored as the text GetDataField returns; no numeric conversion
				' happens in this block.
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsNumberCustomFieldName)
				currentValue3 = GetDataField(dataReader, brandsNumbersFieldName)
				If Not String.IsNullOrEmpty(currentValue3) Then
					newCustomFieldValue3 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue3.FieldID = customFieldID
					newCustomFieldValue3.DocID = docID
					newCustomFieldValue3.FieldValue = currentValue3
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue3)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'Mark or Char
			If Not IsDBNull(dataReader(brandsCharacterFieldName)) Then
				' The mark or character column gets its own field, so a brand can carry letters,
				' numbers and a mark side by side.
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsCharacterCustomFieldName)
				currentValue4 = GetDataField(dataReader, brandsCharacterFieldName)
				If Not String.IsNullOrEmpty(currentValue4) Then
					newCustomFieldValue4 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue4.FieldID = customFieldID
					newCustomFieldValue4.DocID = docID
					newCustomFieldValue4.FieldValue = currentValue4
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue4)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'Ranch
			If Not IsDBNull(dataReader(brandsRanchFieldName)) Then
				' The ranch name is stored against the same docID as the brand fields above it.
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsRanchCustomFieldName)
				currentValue5 = GetDataField(dataReader, brandsRanchFieldName)
				If Not String.IsNullOrEmpty(currentValue5) Then
					newCustomFieldValue5 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue5.FieldID = customFieldID
					newCustomFieldValue5.DocID = docID
					newCustomFieldValue5.FieldValue = currentValue5
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue5)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'Transferred To
			If Not IsDBNull(dataReader(brandsTransferredToFieldName)) Then
				' Transferred To and Transferred From are separate checks, so a record may store
				' either, both or neither.
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsTransferredToCustomFieldName)
				currentValue6 = GetDataField(dataReader, brandsTransferredToFieldName)
				If Not String.IsNullOrEmpty(currentValue6) Then
					newCustomFieldValue6 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue6.FieldID = customFieldID
					newCustomFieldValue6.DocID = docID
					newCustomFieldValue6.FieldValue = currentValue6
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue6)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'Transferred From
			If Not IsDBNull(dataReader(brandsTransferredFromFieldName)) Then
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsTransferredFromCustomFieldName)
				currentValue7 = GetDataField(dataReader, brandsTransferredFromFieldName)
				If Not String.IsNullOrEmpty(currentValue7) Then
					newCustomFieldValue7 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue7.FieldID = customFieldID
					newCustomFieldValue7.DocID = docID
					newCustomFieldValue7.FieldValue = currentValue7
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue7)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'FileDate
			If Not IsDBNull(dataReader(brandsFileDateField)) Then
				' The file date also goes into a custom field, in addition to the recording date
				' set earlier from the same column. This block does not go through ParseDateTime.
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsFileDateCustomFieldName)
				currentValue8 = GetDataField(dataReader, brandsFileDateField)
				If Not String.IsNullOrEmpty(currentValue8) Then
					' Assigning the string to a DateTime uses Visual Basic's implicit conversion
					' with the current culture, so "03/15/1998" becomes 15 March 1998 under en-US.
					' Text that is not a date is not converted and is stored as it was read.
					If IsDate(currentValue8) Then currentDate = currentValue8
					newCustomFieldValue8 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue8.FieldID = customFieldID
					newCustomFieldValue8.DocID = docID
					' FieldValue receives the converted DateTime rather than the raw text, so
					' every stored file date takes the same form whatever the legacy spelling was.
					newCustomFieldValue8.FieldValue = If(IsDate(currentValue8), CStr(currentDate), currentValue8)
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue8)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'transfer date
			If Not IsDBNull(dataReader(brandsTransferDateField)) Then
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsTransferDateCustomField)
				currentValue9 = GetDataField(dataReader, brandsTransferDateField)
				If Not String.IsNullOrEmpty(currentValue9) Then
					' The transfer date goes through the same implicit conversion as the file date,
					' and text that is not a date is likewise stored as it was read.
					If IsDate(currentValue9) Then currentDate2 = currentValue9
					newCustomFieldValue9 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue9.FieldID = customFieldID
					newCustomFieldValue9.DocID = docID
					newCustomFieldValue9.FieldValue = If(IsDate(currentValue9), CStr(currentDate2), currentValue9)
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue9)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'AnimalType
			If Not IsDBNull(dataReader(brandsAnimalTypeField)) Then
				' Animal type and animal sex are read from separate columns and stored as two
				' fields, so either can be blank on its own.
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsAnimalTypeCustomField)
				currentValue10 = GetDataField(dataReader, brandsAnimalTypeField)
				If Not String.IsNullOrEmpty(currentValue10) Then
					newCustomFieldValue10 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue10.FieldID = customFieldID
					newCustomFieldValue10.DocID = docID
					newCustomFieldValue10.FieldValue = currentValue10
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue10)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'Animal Sex
			If Not IsDBNull(dataReader(brandsAnimalSexField)) Then
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsAnimalSexCustomField)
				currentValue11 = GetDataField(dataReader, brandsAnimalSexField)
				If Not String.IsNullOrEmpty(currentValue11) Then
					newCustomFieldValue11 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue11.FieldID = customFieldID
					newCustomFieldValue11.DocID = docID
					newCustomFieldValue11.FieldValue = currentValue11
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue11)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'Earmark
			If Not IsDBNull(dataReader(brandsEarMarkField)) Then
				' The ear mark and the two side fields that follow are independent, so a record
				' may have a mark on one side only.
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsEarMarkCustomField)
				currentValue12 = GetDataField(dataReader, brandsEarMarkField)
				If Not String.IsNullOrEmpty(currentValue12) Then
					newCustomFieldValue12 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue12.FieldID = customFieldID
					newCustomFieldValue12.DocID = docID
					newCustomFieldValue12.FieldValue = currentValue12
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue12)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'side1
			If Not IsDBNull(dataReader(brandsSide1Field)) Then
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsSide1CustomField)
				currentValue13 = GetDataField(dataReader, brandsSide1Field)
				If Not String.IsNullOrEmpty(currentValue13) Then
					newCustomFieldValue13 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue13.FieldID = customFieldID
					newCustomFieldValue13.DocID = docID
					newCustomFieldValue13.FieldValue = currentValue13
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue13)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'side2
			If Not IsDBNull(dataReader(brandsSide2Field)) Then
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsSide2CustomField)
				currentValue14 = GetDataField(dataReader, brandsSide2Field)
				If Not String.IsNullOrEmpty(currentValue14) Then
					newCustomFieldValue14 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue14.FieldID = customFieldID
					newCustomFieldValue14.DocID = docID
					newCustomFieldValue14.FieldValue = currentValue14
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue14)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'Location1
			If Not IsDBNull(dataReader(brandsLocation1FieldName)) Then
				' Location is split across two columns and two fields, and each is stored only
				' when it has text.
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsLocation1CustomFieldName)
				currentValue15 = GetDataField(dataReader, brandsLocation1FieldName)
				If Not String.IsNullOrEmpty(currentValue15) Then
					newCustomFieldValue15 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue15.FieldID = customFieldID
					newCustomFieldValue15.DocID = docID
					newCustomFieldValue15.FieldValue = currentValue15
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue15)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If
			'Location2
			If Not IsDBNull(dataReader(brandsLocation2FieldName)) Then
				customFieldID = GetCustomFieldID(sqlDestConnection, customFieldGroupID, brandsLocation2CustomFieldName)
				currentValue16 = GetDataField(dataReader, brandsLocation2FieldName)
				If Not String.IsNullOrEmpty(currentValue16) Then
					newCustomFieldValue16 = New ConversionStorage.Domain.CustomFieldValue
					newCustomFieldValue16.FieldID = customFieldID
					newCustomFieldValue16.DocID = docID
					newCustomFieldValue16.FieldValue = currentValue16
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
					ConversionStorage.DataController.CustomFieldValue.StoreCustomFieldValue(newCustomFieldValue16)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
				End If
			End If

		Catch ex As Exception
			' Exceptions from anywhere above are logged under the Brands section with the message
			' and any inner exception text, then swallowed. Nothing here rolls back steps that
			' already ran for the record, such as a stored receipt or an inserted document.
			WriteConversionLog(0, currentLog.DocNumber, String.Empty, String.Empty, ex.Message, If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.ToString), "Exception occurred creating brand record", ConversionSections.Brands.ToString, EventType.Exception.ToString)
		End Try
		' The problems the setters logged for this record are stored with its DocID, as the other
		' sections do, and the list is cleared for the next record.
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
