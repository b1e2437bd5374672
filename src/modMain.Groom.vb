' Converts one source row for the second marriage party, the groom, into destination records. Each
' source field is read and passed to a MarriagePartiesValidator setter, and the setters share
' logsList and logTemplate for their log entries. Validate then builds a MarriageParty, which
' either updates the license's existing groom or is stored as a new record, depending on dataMode.
' A non-empty full name also adds a grantee Party for the document. Any exception is turned into
' one log entry, so the caller keeps running.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ConversionStorage.Domain
Imports ConversionStorage


Partial Module modMain

#Region "Methods"

    ''' <summary>
    ''' dataReader is only read through the GetDataField helpers, and every log entry goes into the
    ''' caller's logsList. licenseId can be Nothing and is passed as-is both to the validator and to
    ''' the groom lookup in update mode.
    ''' </summary>
    Public Sub processGroomPartyTwoData(dataReader As Object, sqlDestConnection As SqlConnection, iDocID As Integer, docNumToLog As String, logTemplate As ConversionStorage.Domain.ConversionLog, logsList As List(Of ConversionStorage.Domain.ConversionLog),
                                    licenseId As Integer?, dataMode As String)
        Dim partyParent As New List(Of ConversionStorage.Domain.MarriagePartyParent)
        Dim voluntarilyContributed As String
        Dim groomData As ConversionStorage.Domain.MarriageParty
        Dim marriagePartyValidator As MarriagePartiesValidator
        Dim partyId As Integer
        Dim proofDescription As String
        Dim stateName As String
        Dim birthStateId As Integer
        Dim existingParty As ConversionStorage.Domain.MarriageParty
        Dim partiesValidator As PartiesValidator
        Dim grantee As ConversionStorage.Domain.Party
        Dim currentLog As ConversionStorage.Domain.ConversionLog
        Try
            ''parties & Marriage Parties
            marriagePartyValidator = New MarriagePartiesValidator
            marriagePartyValidator.setLicenseID(licenseId)
            marriagePartyValidator.setType(MarriagePartiesValidator.Type.Groom)
            marriagePartyValidator.setFirstName(GetDataField(dataReader, marriageParty2FirstNameField), logsList, logTemplate)
            marriagePartyValidator.setMiddleName(GetDataField(dataReader, marriageParty2MiddleNameField), logsList, logTemplate)
            marriagePartyValidator.setLastName(GetDataField(dataReader, marriageParty2LastNameField), logsList, logTemplate)
            marriagePartyValidator.setSuffix(GetDataField(dataReader, marriageParty2SuffixNameField), logsList, logTemplate)
            marriagePartyValidator.setBirthName(GetDataField(dataReader, marriageParty2BirthNameField), logsList, logTemplate)
            marriagePartyValidator.setMaidenName(GetDataField(dataReader, marriageParty2MaidenNameField), logsList, logTemplate)
            marriagePartyValidator.setSSN(GetDataField(dataReader, marriageParty2SSNField), logsList, logTemplate)
            ' The description is kept in a local because it is needed again below to choose the
            ' proof type ID.
            proofDescription = GetDataField(dataReader, marriageParty2ProofDescriptionField)
            marriagePartyValidator.setProofDescription(proofDescription, logsList, logTemplate)
            marriagePartyValidator.setTelephoneNumber(GetDataField(dataReader, marriageParty2TelephoneField), logsList, logTemplate)
            marriagePartyValidator.setEmailAddress(GetDataField(dataReader, marriageParty2EmailAddressField), logsList, logTemplate)

            ''Address and all that stuff does not apply Individual Location????
            marriagePartyValidator.setStreet(GetDataField(dataReader, marriageParty2StreetField), logsList, logTemplate)
            marriagePartyValidator.setCity(GetDataField(dataReader, marriageParty2CityField), logsList, logTemplate)
            marriagePartyValidator.setZip(GetDataField(dataReader, marriageParty2ZipField), logsList, logTemplate)
            marriagePartyValidator.setResidenceCounty(GetDataField(dataReader, marriageParty2ResidenceCountyField), logsList, logTemplate)
            marriagePartyValidator.setProofDescription(GetDataField(dataReader, marriageParty2ProofDescriptionField), logsList, logTemplate)
            marriagePartyValidator.setBirthplace(GetDataField(dataReader, marriageParty2BirthplaceField), logsList, logTemplate)
            marriagePartyValidator.setBirthCounty(GetDataField(dataReader, marriageParty2BirthCountyField), logsList, logTemplate)
            marriagePartyValidator.setBirthCity(GetDataField(dataReader, marriageParty2BirthCityField), logsList, logTemplate)

            ' birthStateId starts at 0, and both state lookups below reuse it. If the State field
            ' is empty, setState is never called.
            birthStateId = 0
            stateName = GetDataField(dataReader, marriageParty2StateField)
            If Not String.IsNullOrEmpty(stateName) Then

                ' A result of 0 means the name did not resolve. The entry is logged, but setState
                ' still receives the 0.
                birthStateId = GetStateID(sqlDestConnection, stateName)

                If birthStateId = 0 Then logsList.Add(ConversionLogWriter.CreateLogEntry(logTemplate, "Invalid Party2 State", Nothing, String.Empty, stateName, GlobalMethods.EventType.Invalid_State))
                marriagePartyValidator.setState(birthStateId, sqlDestConnection, logsList, logTemplate)

            End If

            ' The birth state or country goes through the same lookup, and its ID is passed to
            ' setPOB instead. If this field is empty, setPOB is skipped.
            stateName = GetDataField(dataReader, marriageParty2BirthStateCountryField)
            If Not String.IsNullOrEmpty(stateName) Then

                birthStateId = GetStateID(sqlDestConnection, stateName)

                If birthStateId = 0 Then logsList.Add(ConversionLogWriter.CreateLogEntry(logTemplate, "Invalid Party2 Birth State", Nothing, String.Empty, stateName, GlobalMethods.EventType.Invalid_State))
                marriagePartyValidator.setPOB(birthStateId, logsList, logTemplate)

            End If

            marriagePartyValidator.setGender(GetDataField(dataReader, marriageParty2GenderField), logsList, logTemplate)

            ' The checks run in order and the first match wins, and Contains is case-sensitive.
            ' "SOCIAL SECURITY ID" matches "ID" first and gets 4, not 5, and "passport" in lower
            ' case falls through to 1. If the description is empty, no proof type is set at all.
            If Not String.IsNullOrEmpty(proofDescription) Then
                If proofDescription.Contains("PASSPORT") Then
                    marriagePartyValidator.setProofTypeID(2, logsList, logTemplate)
                ElseIf proofDescription.Contains(BIRTH_DEPT_NAME) Then
                    marriagePartyValidator.setProofTypeID(3, logsList, logTemplate)
                ElseIf proofDescription.Contains("ID") Then
                    marriagePartyValidator.setProofTypeID(4, logsList, logTemplate)
                ElseIf proofDescription.Contains("SOCIAL") Then
                    marriagePartyValidator.setProofTypeID(5, logsList, logTemplate)
                Else
                    marriagePartyValidator.setProofTypeID(1, logsList, logTemplate)
                End If
            End If
            ' The typed helpers also get the log list and template, unlike GetDataField.
            marriagePartyValidator.setRaceID(GetDataFieldAsInteger(dataReader, marriageParty2RaceIDField, logsList, logTemplate))
            marriagePartyValidator.setMarriageCount(GetDataFieldAsInteger(dataReader, marriageParty2MarriageCountField, logsList, logTemplate))
            marriagePartyValidator.setCollege(GetDataFieldAsInteger(dataReader, marriageParty2CollegeField, logsList, logTemplate))
            marriagePartyValidator.setEducation(GetDataFieldAsInteger(dataReader, marriageParty2EducationField, logsList, logTemplate))
            marriagePartyValidator.setDOB(GetDataFieldAsDate(dataReader, marriageParty2DOBField, logsList, logTemplate))
            marriagePartyValidator.setHasFelonyConviction(GetDataFieldAsBoolean(dataReader, MarriageParty2HasFelonyConvictionField, logsList, logTemplate))
            marriagePartyValidator.setIsFirstMarriage(GetDataFieldAsBoolean(dataReader, marriageParty2IsFirstMarriageField, logsList, logTemplate), logsList, logTemplate)
            marriagePartyValidator.setOtherNotMarried(GetDataFieldAsBoolean(dataReader, marriageParty2OtherMarriedField, logsList, logTemplate), logsList, logTemplate)

            ' Only whether the field is empty matters. Any text, even "N", makes the contribution
            ' True.
            voluntarilyContributed = GetDataField(dataReader, marriageParty2VoluntaryContributionField)
            marriagePartyValidator.setVoluntaryContribution((Not String.IsNullOrEmpty(voluntarilyContributed)), logsList, logTemplate)


            marriagePartyValidator.setEitherMarried(GetDataFieldAsBoolean(dataReader, marriageParty2EitherMarriedField, logsList, logTemplate), logsList, logTemplate)
            marriagePartyValidator.setRelatedToApplicant(GetDataFieldAsBoolean(dataReader, marriageParty2RelatedToApplicantField, logsList, logTemplate), logsList, logTemplate)
            marriagePartyValidator.setDelinquentSupport(GetDataFieldAsBoolean(dataReader, marriageParty2DelinquentSupportField, logsList, logTemplate), logsList, logTemplate)
            marriagePartyValidator.setDivorcedLast30(GetDataFieldAsBoolean(dataReader, marriageParty2DivorcedLast30Field, logsList, logTemplate), logsList, logTemplate)

            ' The new instance is replaced right away by whatever Validate returns.
            groomData = New ConversionStorage.Domain.MarriageParty
            groomData = marriagePartyValidator.Validate()
            partyId = 0
            ' This is an exact string match. Any other mode, including Nothing, takes the insert
            ' branch.
            If dataMode = "Update Records" Then
                ' In update mode the existing groom for this license is loaded, given the newly
                ' validated field values, and saved back.
                existingParty = ConversionStorage.DataController.MarriageParty.GetMarriageParty(licenseId, MarriagePartiesValidator.Type.Groom)
                existingParty = UpdateExistingMarriagePartyFields(existingParty, groomData)
                ConversionStorage.DataController.MarriageParty.UpdateMarriageParty(existingParty)
                partyId = existingParty.ID
            Else
                ConversionStorage.DataController.MarriageParty.StoreMarriageParty(groomData)
                ' After the insert, the new ID is read from the MarriageParties table through a
                ' separate query on the same connection.
                partyId = GetNewRecordID(sqlDestConnection, "MarriageParties")
            End If
            ' The grantee is only created when the full-name field has text. It gets sort order 1,
            ' the Grantee party type and the current document ID.
            If Not String.IsNullOrEmpty(GetDataField(dataReader, marriageParty2FullNameField)) Then
                partiesValidator = New PartiesValidator

                partiesValidator.setPartyName(GetDataField(dataReader, marriageParty2FullNameField), logsList, logTemplate)
                partiesValidator.setSortOrder(1, logsList, logTemplate)
                partiesValidator.setPartyType(PartiesValidator.PartyType.Grantee)
                partiesValidator.setDocID(iDocID)
                grantee = New ConversionStorage.Domain.Party
                grantee = partiesValidator.Validate()
                ' Validate can return Nothing, and then no party is stored.
                If Not grantee Is Nothing Then
                    ConversionStorage.DataController.Parties.StoreParty(grantee)
                End If
            End If

        Catch exception As Exception
            ' Every step above shares this single handler. A failure at any point skips the
            ' remaining steps, so a grantee failure can leave a stored marriage party with no
            ' grantee. The entry is filled in by hand rather than through CreateLogEntry, so it
            ' carries the document ID and number with empty values. The exception is not rethrown.
            currentLog = New ConversionStorage.Domain.ConversionLog
            currentLog.DocID = iDocID
            currentLog.DocNumber = docNumToLog
            currentLog.OriginalValue = String.Empty
            currentLog.NewValue = String.Empty
            currentLog.Exception = exception.Message
            currentLog.InnerException = String.Empty
            currentLog.Comment = "Exception occurred writing marriage groom/party two record"
            currentLog.ConversionSection = GlobalMethods.ConversionSections.Parties.ToString
            currentLog.Type = GlobalMethods.EventType.Exception.ToString
            logsList.Add(currentLog)
        End Try
    End Sub

#End Region

End Module
