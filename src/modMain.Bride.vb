' Reads one bride (party one) record from a source data reader, converts it into a marriage party
' and, when a full name is present, into a grantor party tied to the document. Each raw field
' passes through a MarriagePartiesValidator, whose Validate result is either inserted as a new
' marriage party or merged into the existing one for the license, depending on the data mode. A
' PartiesValidator then builds the grantor with sort order 1. Problems are recorded by appending
' entries to the shared logs list instead of being raised to the caller.
Imports System.Xml.XPath
Imports System.Data.SqlClient
Imports ConversionStorage.Domain
Imports ConversionStorage.DataController
Imports DocuProSecUtil
Partial Module modMain

#Region "Data Processing Subs"

#Region "Page 1 Side One"
    ''' <summary>
    ''' Runs in a fixed order: fill the validator, store or update the marriage party, then
    ''' optionally store the grantor. Because of this order, the marriage party is written even when
    ''' the grantor step is skipped or fails.
    ''' </summary>
    Sub processBridePartyOneData(ByVal dataReader As Object, ByVal sqlDestConnection As SqlClient.SqlConnection, _
                                 ByVal iDocID As Integer, _
                                 ByVal docNumToLog As String, _
                                 ByVal logTemplate As ConversionStorage.Domain.ConversionLog, _
                                 ByVal logsList As List(Of ConversionStorage.Domain.ConversionLog), _
                                 ByVal licenseId As Integer?, _
                                 ByVal dataMode As String)

        Dim marriagePartyItemID As Integer
        Dim sPartyFullName As String
        Dim sBrideProofDescription As String
        Dim iStateID As Integer
        Dim sStateAbbr As String

        Dim arlBrideParents As List(Of MarriagePartyParent) = New List(Of MarriagePartyParent)
        Dim brideData As ConversionStorage.Domain.MarriageParty
        Dim brideValidator As MarriagePartiesValidator
        Dim grantorValidator As PartiesValidator
        Dim grantor As ConversionStorage.Domain.Party

        Try
            ' The license ID and party type are set before any field, so every later setter works
            ' on a validator already tied to this license as the bride.
            brideValidator = New MarriagePartiesValidator
            brideValidator.setLicenseID(licenseId)
            brideValidator.setType(MarriagePartiesValidator.Type.Bride)

            ' Each raw field goes to its setter together with the shared log list and template, so
            ' per-field entries collect in the same list the caller passed in.
            brideValidator.setFirstName(GetDataField(dataReader, marriagePartyFirstNameField), logsList, logTemplate)

            brideValidator.setMiddleName(GetDataField(dataReader, marriagePartyMiddleNameField), logsList, logTemplate)
            brideValidator.setLastName(GetDataField(dataReader, marriagePartyLastNameField), logsList, logTemplate)
            brideValidator.setSuffix(GetDataField(dataReader, marriagePartySuffixNameField), logsList, logTemplate)

            brideValidator.setBirthName(GetDataField(dataReader, marriagePartyBirthNameField), logsList, logTemplate)
            brideValidator.setMaidenName(GetDataField(dataReader, marriagePartyMaidenNameField), logsList, logTemplate)
            brideValidator.setSSN(GetDataField(dataReader, marriagePartySSNField), logsList, logTemplate)

            ' The proof description is kept in a local because it is read again further down to
            ' choose the proof type ID.
            sBrideProofDescription = GetDataField(dataReader, marriagePartyProofDescriptionField)
            brideValidator.setProofDescription(sBrideProofDescription, logsList, logTemplate)

            brideValidator.setTelephoneNumber(GetDataField(dataReader, marriagePartyTelephoneField), logsList, logTemplate)
            brideValidator.setEmailAddress(GetDataField(dataReader, marriagePartyEmailAddressField), logsList, logTemplate)

            brideValidator.setStreet(GetDataField(dataReader, marriagePartyStreetField), logsList, logTemplate)
            brideValidator.setCity(GetDataField(dataReader, marriagePartyCityField), logsList, logTemplate)
            brideValidator.setZip(GetDataField(dataReader, marriagePartyZipField), logsList, logTemplate)
            brideValidator.setResidenceCounty(GetDataField(dataReader, marriagePartyResidenceCountyField), logsList, logTemplate)

            brideValidator.setBirthplace(GetDataField(dataReader, marriagePartyBirthplaceField), logsList, logTemplate)
            brideValidator.setBirthCounty(GetDataField(dataReader, marriagePartyBirthCountyField), logsList, logTemplate)
            brideValidator.setBirthCity(GetDataField(dataReader, marriagePartyBirthCityField), logsList, logTemplate)

            ' The state ID starts at 0. An empty abbreviation skips both the lookup and setState.
            ' A lookup that returns 0 logs "Invalid Party1 State" but still passes 0 to setState.
            iStateID = 0
            sStateAbbr = CStr(GetDataField(dataReader, marriagePartyStateField))
            If Not String.IsNullOrEmpty(sStateAbbr) Then
                iStateID = GetStateID(sqlDestConnection, sStateAbbr)
                If iStateID = 0 Then
                    'Create log entry for invalid state ID
                    logsList.Add(ConversionLogWriter.CreateLogEntry(logTemplate, "Invalid Party1 State", Nothing, String.Empty, sStateAbbr, GlobalMethods.EventType.Invalid_State))
                End If
                brideValidator.setState(iStateID, sqlDestConnection, logsList, logTemplate)
            End If

            ' iStateID is reused for the birth state and overwritten only when this field is
            ' non-empty. An empty value leaves setPOB uncalled.
            sStateAbbr = CStr(GetDataField(dataReader, marriagePartyBirthStateCountryField))
            If Not String.IsNullOrEmpty(sStateAbbr) Then
                iStateID = GetStateID(sqlDestConnection, sStateAbbr)
                If iStateID = 0 Then
                    'Create log entry for invalid state ID
                    logsList.Add(ConversionLogWriter.CreateLogEntry(logTemplate, "Invalid Party1 Birth State", Nothing, String.Empty, sStateAbbr, GlobalMethods.EventType.Invalid_State))
                End If
                brideValidator.setPOB(iStateID, logsList, logTemplate)
            End If

            ' The branches are checked in order with case-sensitive Contains, so the first match
            ' wins. "PASSPORT CARD" gives 2. "DRIVER ID" gives 4. "SOCIAL SECURITY ID" also gives
            ' 4, because "ID" is tested before "SOCIAL". Unmatched text gives 1. An empty
            ' description sets no proof type at all.
            If Not String.IsNullOrEmpty(sBrideProofDescription) Then
                'set the proof of identity document type
                If sBrideProofDescription.Contains("PASSPORT") Then
                    brideValidator.setProofTypeID(2, logsList, logTemplate)
                ElseIf sBrideProofDescription.Contains(BIRTH_DEPT_NAME) Then
                    brideValidator.setProofTypeID(3, logsList, logTemplate)
                ElseIf sBrideProofDescription.Contains("ID") Then
                    brideValidator.setProofTypeID(4, logsList, logTemplate)
                ElseIf sBrideProofDescription.Contains("SOCIAL") Then
                    brideValidator.setProofTypeID(5, logsList, logTemplate)
                Else
                    brideValidator.setProofTypeID(1, logsList, logTemplate)
                End If
            End If

            ' The typed readers (integer, date, boolean) also receive the log list and template,
            ' unlike the plain GetDataField calls.
            brideValidator.setRaceID(GetDataFieldAsInteger(dataReader, marriagePartyRaceIDField, logsList, logTemplate))
            brideValidator.setGender(GetDataField(dataReader, marriagePartyGenderField), logsList, logTemplate)
            brideValidator.setDOB(GetDataFieldAsDate(dataReader, marriagePartyDOBField, logsList, logTemplate))

            brideValidator.setHasFelonyConviction(GetDataFieldAsBoolean(dataReader, marriagePartyHasFelonyConvictionField, logsList, logTemplate))
            brideValidator.setIsFirstMarriage(GetDataFieldAsBoolean(dataReader, marriagePartyIsFirstMarriageField, logsList, logTemplate), logsList, logTemplate)
            brideValidator.setOtherNotMarried(GetDataFieldAsBoolean(dataReader, marriagePartyOtherMarriedField, logsList, logTemplate), logsList, logTemplate)
            ' Any non-empty text in the contribution field counts as true, whatever it says. Only
            ' an empty or null-like value gives false.
            brideValidator.setVoluntaryContribution(Not String.IsNullOrEmpty(GetDataField(dataReader, marriagePartyVoluntaryContributionField)), logsList, logTemplate)
            brideValidator.setEitherMarried(GetDataFieldAsBoolean(dataReader, marriagePartyEitherMarriedField, logsList, logTemplate), logsList, logTemplate)
            brideValidator.setRelatedToApplicant(GetDataFieldAsBoolean(dataReader, marriagePartyRelatedToApplicantField, logsList, logTemplate), logsList, logTemplate)

            brideValidator.setDelinquentSupport(GetDataFieldAsBoolean(dataReader, marriagePartyDelinquentSupportField, logsList, logTemplate), logsList, logTemplate)
            brideValidator.setDivorcedLast30(GetDataFieldAsBoolean(dataReader, marriagePartyDivorcedLast30Field, logsList, logTemplate), logsList, logTemplate)

            'validate and add to list
            brideData = New ConversionStorage.Domain.MarriageParty
            ' The instance created on the previous line is replaced by whatever Validate returns.
            brideData = brideValidator.Validate()
            marriagePartyItemID = 0
            ' The comparison is an exact string match. Any other dataMode value, including
            ' different casing, takes the insert branch.
            If dataMode = "Update Records" Then
                ' In update mode, the existing bride row for this license is fetched, merged with
                ' the freshly validated fields, and written back, so its ID comes from the stored
                ' record.
                Dim mp As ConversionStorage.Domain.MarriageParty = ConversionStorage.DataController.MarriageParty.GetMarriageParty(licenseId, MarriagePartiesValidator.Type.Bride)
                'Update existing record
                mp = UpdateExistingMarriagePartyFields(mp, brideData)
                'Store Back
                ConversionStorage.DataController.MarriageParty.UpdateMarriageParty(mp)
                marriagePartyItemID = mp.ID
            Else
                'insert new record
                ConversionStorage.DataController.MarriageParty.StoreMarriageParty(brideData)
                'Get the newly created record ID
                marriagePartyItemID = GetNewRecordID(sqlDestConnection, "MarriageParties")
            End If

            'skip further processing if the full name is empty
            sPartyFullName = CStr(GetDataField(dataReader, marriagePartyFullNameField))
            ' Exiting here happens after the marriage party has already been stored or updated.
            ' Only the grantor party is skipped.
            If String.IsNullOrEmpty(sPartyFullName) Then
                'skip further processing if the full name is empty
                Exit Sub
            End If

            'add applicant information
            grantorValidator = New PartiesValidator()

            'set the FullName
            grantorValidator.setPartyName(CStr(GetDataField(dataReader, marriagePartyFullNameField)), logsList, logTemplate)

            ' The bride is always written as grantor with sort order 1, linked to the document by
            ' iDocID rather than to the license.
            grantorValidator.setSortOrder(1, logsList, logTemplate)
            grantorValidator.setPartyType(PartiesValidator.PartyType.Grantor)

            'set ref id for party 1 number...bride will always be party #1.
            grantorValidator.setDocID(iDocID)

            grantor = New Party
            ' As with brideData, the freshly created Party is discarded in favour of the Validate
            ' result.
            grantor = grantorValidator.Validate()

            ' A Nothing result from Validate means no grantor row is written, and nothing is
            ' logged at this point.
            If Not grantor Is Nothing Then
                Parties.StoreParty(grantor)
            End If


        Catch ex As Exception
            ' Any exception from any step lands here. It is recorded as a Parties-section
            ' exception entry carrying the document ID, the document number and the message. The
            ' sub then returns normally, so the caller learns of the failure only through
            ' logsList.
            Dim ourLog = New ConversionLog With {
                .DocID = iDocID,
                .DocNumber = docNumToLog,
                .OriginalValue = String.Empty,
                .NewValue = String.Empty,
                .Exception = ex.Message,
                .InnerException = String.Empty,
                .Comment = "Exception occurred writing marriage bride/party one record",
                .ConversionSection = GlobalMethods.ConversionSections.Parties.ToString,
                .Type = GlobalMethods.EventType.Exception.ToString
            }
            logsList.Add(ourLog)
        End Try

    End Sub

#End Region

#End Region

End Module
