Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.IO
Imports ConversionStorage

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes the OLE DB marriage mapping into form-level fields that setODBCMarriageVariables also
    ''' writes, so whichever of the two runs last decides each field they both assign. A non-empty
    ''' value is a column name in the MarriageRecords table. An empty string means no source column
    ''' is named for that field.
    ''' </summary>
    Public Sub SetOLEMarriageVariables()
        '******************
        'marriage variables
        '******************
        marriageLicensesTable = "MarriageRecords"
        ' Book and page come from columns of the same names, while the volume mapping is left
        ' empty.
        marriageDocBookField = "Book"
        marriageDocPageField = "Page"
        marriageDocVolField = ""
        ' The license number and both dates come from separate columns: ApplicationDate for the
        ' application and CeremonyDate for the marriage itself.
        marriageLicenseNumberField = "LicenseNumber"
        marriageAppDateField = "ApplicationDate"
        marriageDateField = "CeremonyDate"
        marriageStatusField = ""
        ' Ceremony city and county are mapped, but the ceremony state is left empty, so any state
        ' value has to come from somewhere other than this table.
        marriageCeremonyCityField = "CeremonyCity"
        marriageCeremonyCountyField = "CeremonyCounty"
        marriageCeremonyStateField = ""
        marriageReturnedDateField = ""
        marriageReturnedByField = ""
        marriageReturnedByTitleField = ""
        marriageResidenceStreetField = ""
        marriageResidenceCityField = ""
        marriageResidenceStateField = ""
        marriageResidenceZipField = ""
        marriageIssuedDateField = ""
        marriageIssuedByField = ""
        marriageIssuedByCountyField = ""
        marriageIssuedByTitleField = ""
        marriageLocationField = ""
        ' DateRecorded is kept apart from ApplicationDate and CeremonyDate; the three dates are
        ' read from three distinct columns.
        marriageRecordedDateField = "DateRecorded"
        marriageRecordedByField = ""
        marriageRecordedByTitleField = ""
        marriageMailtoAddress1Field = ""
        marriageMailToCityField = ""
        marriageMailToStateCountryField = ""
        marriageMailToZipField = ""
        ' CeremonyPerformedBy feeds two fields: this one and marriageOfficiantNameField in the
        ' officiant block below. Renaming that source column means updating both assignments.
        marriagePerformedByField = "CeremonyPerformedBy"
        ' CeremonyType supplies the marriage type; setODBCMarriageVariables reads the same field
        ' from DocType.
        marriageTypeField = "CeremonyType"
        marriageFiveDayWaiverField = ""
        marriageHadTogetherCounselingField = ""
        marriageAreApplicantsRelatedField = ""
        marriageHowRelatedField = ""
        marriageDocReceivedFromField = ""
        marriageDocPagesField = ""
        marriageDocNotesField = ""

        ' Both party table names are empty. Every groom and bride column mapped below carries a
        ' Groom or Bride prefix instead of naming a separate table here.
        marriageBrideTable = ""
        marriageGroomTable = ""

        '**********************
        'Groom variables
        '**********************

        marriagePartyFirstNameField = ""
        ' The groom fills the marriageParty fields and the bride fills the marriageParty2 fields.
        ' First and middle name are empty, and the groom's whole name column, GroomName, goes into
        ' the last-name slot.
        marriagePartyMiddleNameField = ""
        marriagePartyLastNameField = "GroomName"
        ' GroomSuffix is mapped, but the bride block leaves its suffix empty, so only the groom's
        ' suffix is read.
        marriagePartySuffixNameField = "GroomSuffix"
        marriagePartyAltFirstNameField = ""
        marriagePartyAltMiddleNameField = ""
        marriagePartyAltLastNameField = ""
        ' SSN, race and date of birth come from GroomSSN, GroomRace and GroomDOB. The proof-of-age
        ' fields between them have no source column.
        marriagePartySSNField = "GroomSSN"
        marriagePartyProofTypeIDField = ""
        marriagePartyProofDescriptionField = ""
        marriagePartyRaceIDField = "GroomRace"
        marriagePartyDOBField = "GroomDOB"
        marriagePartyBirthNameField = ""
        marriagePartyMaidenNameField = ""
        ' Of the two birthplace slots, POB stays empty and Birthplace takes GroomBirthplace. The
        ' parent blocks below do the reverse and put their birthplace columns in POB.
        marriagePartyPOBField = ""
        marriagePartyBirthplaceField = "GroomBirthplace"
        ' Previous-marriage data is mapped as a count, an end date and an end reason. The earlier
        ' marriage's location and approximate end date stay empty.
        marriagePartyMarriageCountField = "GroomMarriageCount"
        marriagePartyPrevMarriageLocationField = ""
        ' The groom's end-date column is GroomMarriageEndDate, while the bride's is
        ' BrideMarriageDateEnded. The two names differ by more than the prefix, so one cannot be
        ' made from the other by swapping Groom for Bride.
        marriagePartyDateEndedField = "GroomMarriageEndDate"
        marriagePartyApproximateEndDateField = ""
        marriagePartyEndReasonIDField = "GroomMarriageEndReason"
        ' The residence is street, city, state and county; the zip mapping is empty.
        marriagePartyStreetField = "GroomAddress"
        marriagePartyCityField = "GroomCity"
        marriagePartyStateField = "GroomState"
        marriagePartyZipField = ""
        marriagePartyResidenceCountyField = "GroomCounty"
        ' College and education are two separate year-count columns, GroomCollegeYears and
        ' GroomEduYears.
        marriagePartyCollegeField = "GroomCollegeYears"
        marriagePartyEducationField = "GroomEduYears"
        ' Everything from felony history through first-marriage status has no groom column in this
        ' source.
        marriagePartyHasFelonyConvictionField = ""
        marriagePartyFelonyLocationField = ""
        marriagePartyCourtTypeField = ""
        marriagePartyPreviousPartnerField = ""
        marriagePartyClassificationField = ""
        marriagePartyGenderField = ""
        marriagePartyProofAgeField = ""
        marriagePartyRelatedToApplicantField = ""
        marriagePartyDelinquentSupportField = ""
        marriagePartyDivorcedLast30Field = ""
        marriagePartyEmailAddressField = ""
        marriagePartyTelephoneField = ""
        marriagePartyBirthCountyField = ""
        marriagePartyBirthCityField = ""
        marriagePartyEitherMarriedField = ""
        marriagePartyVoluntaryContributionField = ""
        marriagePartyOtherMarriedField = ""
        marriagePartyIsFirstMarriageField = ""

        '**********************
        'Bride variables
        '**********************

        marriageParty2FirstNameField = ""
        marriageParty2MiddleNameField = ""
        ' As for the groom, the bride's whole name column goes into the last-name slot, with first
        ' and middle left empty.
        marriageParty2LastNameField = "BrideName"
        marriageParty2SuffixNameField = ""
        marriageParty2AltFirstNameField = ""
        marriageParty2AltMiddleNameField = ""
        marriageParty2AltLastNameField = ""
        ' SSN, race and DOB mirror the groom block, using Bride-prefixed columns.
        marriageParty2SSNField = "BrideSSN"
        marriageParty2ProofTypeIDField = ""
        marriageParty2ProofDescriptionField = ""
        marriageParty2RaceIDField = "BrideRace"
        marriageParty2DOBField = "BrideDOB"
        marriageParty2BirthNameField = ""
        ' BrideMaidenName is mapped, while the groom block leaves its maiden-name field empty.
        marriageParty2MaidenNameField = "BrideMaidenName"
        marriageParty2POBField = ""
        ' BrideBirthPlace is spelled with a capital P, unlike GroomBirthplace. The values are kept
        ' exactly as each column is spelled.
        marriageParty2BirthplaceField = "BrideBirthPlace"
        ' Count, end date and end reason of earlier marriages follow the groom's pattern, but the
        ' end-date column has its own name, BrideMarriageDateEnded.
        marriageParty2MarriageCountField = "BrideMarriageCount"
        marriageParty2PrevMarriageLocationField = ""
        marriageParty2DateEndedField = "BrideMarriageDateEnded"
        marriageParty2ApproximateEndDateField = ""
        marriageParty2EndReasonIDField = "BrideMarriageEndReason"
        ' Street, city, state and county come from Bride-prefixed columns, and the zip mapping is
        ' empty, matching the groom's residence mapping.
        marriageParty2StreetField = "BrideAddress"
        marriageParty2CityField = "BrideCity"
        marriageParty2StateField = "BrideState"
        marriageParty2ZipField = ""
        marriageParty2ResidenceCountyField = "BrideCounty"
        ' College and education years mirror the groom's two year-count columns.
        marriageParty2CollegeField = "BrideCollegeYears"
        marriageParty2EducationField = "BrideEduYears"
        ' As for the groom, felony, contact, birth-city and marriage-status fields have no bride
        ' column.
        marriageParty2HasFelonyConvictionField = ""
        marriageParty2FelonyLocationField = ""
        marriageParty2CourtTypeField = ""
        marriageParty2PreviousPartnerField = ""
        marriageParty2ClassificationField = ""
        marriageParty2GenderField = ""
        marriageParty2ProofAgeField = ""
        marriageParty2RelatedToApplicantField = ""
        marriageParty2DelinquentSupportField = ""
        marriageParty2DivorcedLast30Field = ""
        marriageParty2EmailAddressField = ""
        marriageParty2TelephoneField = ""
        marriageParty2BirthCountyField = ""
        marriageParty2BirthCityField = ""
        marriageParty2EitherMarriedField = ""
        marriageParty2VoluntaryContributionField = ""
        marriageParty2OtherMarriedField = ""
        marriageParty2IsFirstMarriageField = ""

        '**********************
        'GroomMother variables
        '**********************

        marriagePartyMotherFullNameField = "GroomMotherName"
        ' Each parent is read as one full-name column into the FullName field, which is assigned
        ' just above. The split first, middle, last and maiden name fields stay empty.
        marriagePartyMotherFirstNameField = ""
        marriagePartyMotherMiddleNameField = ""
        marriagePartyMotherLastNameField = ""
        marriagePartyMotherMaidenNameField = ""
        ' The parent's birthplace goes into the POB field. The parties themselves use their
        ' Birthplace field instead.
        marriagePartyMotherPOBField = "GroomMotherBirthplace"
        ' A parent's location and address fields stay empty for every parent block in this
        ' mapping.
        marriagePartyMotherLocationField = ""
        marriagePartyMotherAddressField = ""
        marriagePartyMotherCityField = ""
        marriagePartyMotherStateField = ""
        marriagePartyMotherZipField = ""

        '**********************
        'GroomFather variables
        '**********************

        marriagePartyFatherFullNameField = "GroomFatherName"
        ' The groom's father follows the same full-name-plus-birthplace pattern as the groom's
        ' mother.
        marriagePartyFatherFirstNameField = ""
        marriagePartyFatherMiddleNameField = ""
        marriagePartyFatherLastNameField = ""
        marriagePartyFatherMaidenNameField = ""
        ' GroomFatherBirthplace fills the father's POB slot.
        marriagePartyFatherPOBField = "GroomFatherBirthplace"
        marriagePartyFatherLocationField = ""
        marriagePartyFatherAddressField = ""
        marriagePartyFatherCityField = ""
        marriagePartyFatherStateField = ""
        marriagePartyFatherZipField = ""

        '**********************
        'BrideMother variables
        '**********************

        marriageParty2MotherFullNameField = "BrideMotherName"
        ' The bride's parents repeat the groom's parent pattern using Bride-prefixed columns.
        marriageParty2MotherFirstNameField = ""
        marriageParty2MotherMiddleNameField = ""
        marriageParty2MotherLastNameField = ""
        marriageParty2MotherMaidenNameField = ""
        ' The mother's column is BrideMotherBirthplace with a lowercase p.
        marriageParty2MotherPOBField = "BrideMotherBirthplace"
        marriageParty2MotherLocationField = ""
        marriageParty2MotherAddressField = ""
        marriageParty2MotherCityField = ""
        marriageParty2MotherStateField = ""
        marriageParty2MotherZipField = ""

        '**********************
        'BrideFather variables
        '**********************

        marriageParty2FatherFullNameField = "BrideFatherName"
        marriageParty2FatherFirstNameField = ""
        marriageParty2FatherMiddleNameField = ""
        marriageParty2FatherLastNameField = ""
        marriageParty2FatherMaidenNameField = ""
        ' The father's column is BrideFatherBirthPlace with a capital P, unlike the bride's
        ' mother's column.
        marriageParty2FatherPOBField = "BrideFatherBirthPlace"
        marriageParty2FatherLocationField = ""
        marriageParty2FatherAddressField = ""
        marriageParty2FatherCityField = ""
        marriageParty2FatherStateField = ""
        marriageParty2FatherZipField = ""

        '**********************
        'marriage witness variables
        '**********************

        marriageWitness1NameField = "Witness1Name"
        ' Witness 1 is read as a single full-name column assigned to the Name field just above.
        ' First and last name stay empty, and only city and state are mapped from the address
        ' parts.
        marriageWitness1FirstNameField = ""
        marriageWitness1LastNameField = ""
        marriageWitness1AddressField = ""
        marriageWitness1CityField = "Witness1City"
        marriageWitness1CountyField = ""
        marriageWitness1StateField = "Witness1State"
        marriageWitness1ZipField = ""
        marriageWitness1PhoneField = ""

        ' Witness 2 has the same shape as witness 1, using Witness2-prefixed columns.
        marriageWitness2NameField = "Witness2Name"
        marriageWitness2FirstNameField = ""
        marriageWitness2LastNameField = ""
        marriageWitness2AddressField = ""
        marriageWitness2CityField = "Witness2City"
        marriageWitness2CountyField = ""
        marriageWitness2StateField = "Witness2State"
        marriageWitness2ZipField = ""
        marriageWitness2PhoneField = ""

        '**********************
        'marriage Officiant variables
        '**********************

        marriageOfficiantNameField = "CeremonyPerformedBy"
        ' The officiant's name comes from the CeremonyPerformedBy column assigned just above, the
        ' same column marriagePerformedByField reads, so the split name fields stay empty.
        marriageOfficiantFirstNameField = ""
        marriageOfficiantFirstNameField = ""
        marriageOfficiantLastNameField = ""
        ' Title, street, city, state and zip come from PerformedBy-prefixed columns. County,
        ' credentials and phone stay empty.
        marriageOfficiantTitleField = "PerformedByTitle"
        marriageOfficiantAddressField = "PerformedByAddress"
        marriageOfficiantCityField = "PerformedByCity"
        marriageOfficiantCountyField = ""
        marriageOfficiantStateField = "PerformedByState"
        marriageOfficiantZipField = "PerformedByZip"
        marriageOfficiantCredentialsField = ""
        marriageOfficiantPhoneField = ""
    End Sub
    ''' <summary>
    ''' Writes the OLE DB birth mapping into the same birth fields that setODBCBirthVariables
    ''' writes. That ODBC setter assigns every one of these fields, so running it afterwards
    ''' replaces this whole mapping.
    ''' </summary>
    Public Sub SetOLEBirthVariables()
        '******************
        'birth variables
        '******************
        birthTable = "BirthRecords"
        ' The Key column supplies the birth record key; the death mapping names no key column.
        birthKeyField = "Key"
        birthLastNameField = "Surname"
        birthFirstNameField = "FirstName"
        birthMiddleNameField = "MiddleName"
        birthDOBField = "BirthDate"
        birthFatherNameField = "FatherName"
        birthMotherNameField = "MotherName"
        birthSexField = "Sex"
        birthRaceField = "Race"
        birthAmendmentField = "Amendment"
        ' The image file name is read from ImageKey, the same column name the death mapping uses
        ' for its image file name.
        birthImageFileNameField = "ImageKey"
        ' DeceasedDate is the date-of-death column on a birth record.
        birthDODField = "DeceasedDate"
        birthPrintCountField = ""
        ' Stolen and CertificateNo are mapped, while print count and image flag stay empty.
        birthStolenField = "Stolen"
        birthImageFlagField = ""
        birthCertNumField = "CertificateNo"
        ' County and city of birth come from BirthCounty and BirthCity. The alert fields after
        ' them stay empty.
        birthCountyField = "BirthCounty"
        birthCityField = "BirthCity"
        birthAlertField = ""
        birthAlertMsgField = ""
        ' RecordNo supplies the record number, separate from the certificate number in
        ' CertificateNo.
        birthRecNumField = "RecordNo"
        ' The assignment target is named without the usual Field suffix. Its column, Document, is
        ' the same one deathDocTypeField reads.
        birthDocType = "Document"
        birthDateEnteredField = "DateEntered"
        ' Book, Page and Volume carry the same column names as in the death mapping.
        birthDocBookField = "Book"
        birthDocPageField = "Page"
        birthDocVolCertField = "Volume"
        ' File number, return address and received-from have no birth column.
        birthDocFileNumberField = ""
        birthDocReturnDateField = ""
        birthDocReturnToField = ""
        birthDocReturnAddress1Field = ""
        birthDocReturnAddress2Field = ""
        birthDocReturnCityField = ""
        birthDocReturnStateField = ""
        birthDocReturnZipField = ""
        birthDocReceivedFromField = ""
        ' Comments ends the birth mapping and has the same column name as the death mapping's
        ' comments field.
        birthDocCommentsField = "Comments"
    End Sub
    ''' <summary>
    ''' Writes the OLE DB death mapping into the fields that setODBCDeathVariables also writes. That
    ''' setter leaves some fields untouched, such as city, place, disinterment date and age parts,
    ''' so values assigned here can remain after it runs.
    ''' </summary>
    Public Sub SetOLEDeathVariables()
        '******************
        'death variables
        '******************
        deathTable = "DeathRecords"
        ' The last name comes from DeceasedLastName, but first and middle use plain FirstName and
        ' MiddleName.
        deathLastNameField = "DeceasedLastName"
        deathFirstNameField = "FirstName"
        deathMiddleNameField = "MiddleName"
        ' DateEntered fills the record date. Sex, race and parent names come from columns of
        ' matching names.
        deathRecDateField = "DateEntered"
        deathSexField = "Sex"
        deathRaceField = "Race"
        deathFatherNameField = "FatherName"
        deathMotherNameField = "MotherName"
        ' ImageKey and Amendment match the birth mapping's column names.
        deathImageFileNameField = "ImageKey"
        deathAmendmentField = "Amendment"
        ' Death date, SSN and birth date come from DateOfDeath, SocialSecurityNumber and
        ' DateOfBirth, which are longer names than the birth mapping's BirthDate.
        deathDODField = "DateOfDeath"
        deathSSNField = "SocialSecurityNumber"
        deathDOBField = "DateOfBirth"
        ' CertificateNo is the certificate number, and FullName is read alongside the separate
        ' name parts.
        deathCertNumField = "CertificateNo"
        deathFullNameField = "FullName"
        ' Both image flag fields and the second image file name stay empty.
        deathImageFlgField = ""
        ' The DisentermentDate column name is kept exactly as spelled in the source.
        deathDisinterDateField = "DisentermentDate"
        deathImageFlg2Field = ""
        deathImageFileName2Field = ""
        ' Years, Month, Hours and Minutes are four separate columns. The months column is named in
        ' the singular, unlike the other three.
        deathYearsField = "Years"
        deathMonthsField = "Month"
        deathHrsField = "Hours"
        deathMinsField = "Minutes"
        ' City, place and county of death each have their own column.
        deathCityField = "CityOfDeath"
        deathPlaceField = "PlaceOfDeath"
        deathCountyField = "CountyOfDeath"
        ' The Cemetary column name is kept exactly as spelled in the source. Plot, Occupation,
        ' Address, Informant and MaidenName follow.
        deathCemeteryField = "Cemetary"
        deathPlotField = "Plot"
        deathOccupationField = "Occupation"
        deathAddressField = "Address"
        deathInformantField = "Informant"
        deathMaidenNameField = "MaidenName"
        ' The document number has no death column.
        deathDocNumField = ""
        ' Book, Page, Volume and Document mirror the birth mapping's document columns.
        deathDocBookField = "Book"
        deathDocPageField = "Page"
        deathDocVolCertField = "Volume"
        deathDocTypeField = "Document"
        ' File number, return address, pages and received-from stay empty.
        deathDocFileNumberField = ""
        deathDocReturnDateField = ""
        deathDocReturnToField = ""
        deathDocReturnAddress1Field = ""
        deathDocReturnAddress2Field = ""
        deathDocReturnCityField = ""
        deathDocReturnStateField = ""
        deathDocReturnZipField = ""
        deathDocPagesField = ""
        deathDocReceivedFromField = ""
        ' Comments closes the death mapping.
        deathCommentsField = "Comments"

    End Sub
    ''' <summary>
    ''' Every brand mapping is empty here, the brandsTable name included. The fields come in pairs:
    ''' a source FieldName and a CustomFieldName meant for the target's custom fields, both blank.
    ''' </summary>
    Public Sub SetOLEBrandVariables()
        '******************
        'brand variables
        '******************
        brandsTable = ""
        brandsDocNumField = ""
        brandsIdField = ""
        brandsInstrumentTypeName = ""
        brandsSourceFolder = ""
        brandsFileDateField = ""
        brandsBookField = ""
        brandsPageField = ""
        brandsVolCertField = ""
        brandsPagesField = ""
        brandsDocumentDateField = ""
        brandsValidationDateField = ""
        brandsOwnerNameField = ""
        brandsReturnToField = ""
        brandsReturnAdd1Field = ""
        brandsReturnAdd2Field = ""
        brandsReturnAdd3Field = ""
        brandsReturnCityField = ""
        brandsReturnStateField = ""
        brandsReturnZipField = ""
        brandsReturnDateField = ""
        brandsFeeField = ""
        brandsPhoneField = ""
        brandsEmailField = ""
        brandsAgentNameField = ""
        brandsCommentsField = ""
        ' brandsCustomFieldGroupName is a group-level name, not a column, and is also empty.
        brandsCustomFieldGroupName = ""
        brandsBrandNameField = ""
        brandsNameCustomFieldName = ""
        brandsLetterFieldName = ""
        brandsLetterCustomFieldName = ""
        brandsNumbersFieldName = ""
        brandsNumberCustomFieldName = ""
        brandsCharacterFieldName = ""
        brandsCharacterCustomFieldName = ""
        brandsRanchFieldName = ""
        brandsRanchCustomFieldName = ""
        brandsTransferredToFieldName = ""
        brandsTransferredToCustomFieldName = ""
        brandsTransferredFromFieldName = ""
        brandsTransferredFromCustomFieldName = ""
        brandsFileDateCustomFieldName = ""
        brandsTransferDateField = ""
        brandsTransferDateCustomField = ""
        brandsAnimalTypeField = ""
        brandsAnimalTypeCustomField = ""
        brandsAnimalSexField = ""
        brandsAnimalSexCustomField = ""
        brandsEarMarkField = ""
        brandsEarMarkCustomField = ""
        brandsSide1Field = ""
        brandsSide1CustomField = ""
        brandsSide2Field = ""
        brandsSide2CustomField = ""
        brandsLocation1FieldName = ""
        brandsLocation1CustomFieldName = ""
        brandsLocation2FieldName = ""
        brandsLocation2CustomFieldName = ""
    End Sub
    ''' <summary>
    ''' Every mapping here is empty: the military discharge table, the titles table and all
    ''' historical-index fields.
    ''' </summary>
    Public Sub SetOLEOtherVariables()
        '******************
        'other variables
        '******************
        militaryDischargeTable = ""


        ' The titles table name is empty, like the military discharge table above.
        titlesTable = ""

        'HISTORICAL INDEX

        historicalIndexTable = ""

        'HISTORICAL INDEX LISTING NAME FROM
        sHIListingNameFromField = ""

        'HISTORICAL INDEX LISTING NAME TO
        sHIListingNameToField = ""

        'HISTORICAL INDEX IMAGE PATH IDFIELD
        sHIImagePathField = ""

        'HISTORICAL INDEX IMAGE FILENAME IDFIELD
        sHIFileNameField = ""

        'HISTORICAL INDEX IMAGE PAGE NUMBER IDFIELD
        sHIPageNumberField = ""

        'HISTORICAL INDEX parent
        sHIParentField = ""

    End Sub
    ''' <summary>
    ''' Prepares the ODBC mapping by running each setter in turn. The real-property mappings
    ''' (lookups, documents, parties, legals, related documents and images) come first, then each
    ''' record type. Each setter only assigns the fields it names.
    ''' </summary>
    Public Sub SetODBCVariables()
        ' Lookup, document, party, legal, related-document and image mappings are shared by
        ' real-property documents.
        setODBCLookUpVariables()
        setODBCDocumentVariables()
        setODBCPartyVariables()
        setODBCLegalVariables()
        setODBCRelatedVariables()
        setODBCImageVariables()

        ' The marriage and death setters leave many fields unassigned, so those fields keep
        ' whatever an earlier OLE setter stored in them. The birth setter assigns every birth
        ' field.
        setODBCMarriageVariables()
        setODBCBirthVariables()
        setODBCDeathVariables()
        setODBCBrandVariables()
        setODBCOtherVariables()

    End Sub
    ''' <summary>
    ''' The instruments table name is empty, but its code and name columns are set to Code and
    ''' Description. Subdivision and customer mappings are all empty.
    ''' </summary>
    Public Sub setODBCLookUpVariables()
        '******************
        'instruments variables
        '******************
        instrumentsTable = ""

        'instruments code variables
        instrumentCodeField = "Code"

        'instruments name variables
        instrumentNameField = "Description"

        '**********************
        'subdivisions variables
        '**********************
        subdivisionsTable = ""

        'name field
        subdivNameField = ""

        'code field
        subdivCodeField = ""

        'desc field
        subdivDescField = ""

        '******************
        'customer variables
        '******************

        'customer table variable
        customersTable = ""
    End Sub
    ''' <summary>
    ''' Nearly every document column is empty. Two values are set: feeField is Fee1, and
    ''' defaultRecordDate is the string "1/1/1800", kept as text rather than a Date. Reading 1/1 as
    ''' day-first or month-first gives the same first of January.
    ''' </summary>
    Public Sub setODBCDocumentVariables()
        '******************
        'document variables
        '******************
        documentsTable = ""

        '*******************************
        'document instrument name variables
        '*******************************
        docInstNameField = ""

        '*******************************
        'document instrument code variables
        '*******************************
        docInstCodeField = ""

        '*************************
        'document book variables
        '*************************
        docBookField = ""

        '*************************
        'document page variables
        '*************************
        docPageField = ""

        '*************************
        'document volume variables
        '*************************
        docVolField = ""

        '****************************
        'document record date variables
        '****************************
        defaultRecordDate = "1/1/1800"

        '************************************
        'document document number variables
        '************************************
        sDocNumberField = ""

        '*************************************
        'document back document number variables
        '*************************************
        sBackupDocNumberField = ""

        '**************************************
        'document record date variables
        '**************************************
        recordDateField = ""

        '************************************
        'document customer id variables
        '************************************
        docCustomerIdField = ""

        '************************************
        'document document date variables
        '************************************
        documentDateField = ""


        'NEW INSTRUMENT CODE FIELD
        createDateTimeField = ""

        ' The create and modify time stamps both stay empty.
        modifiedDateTimeField = ""

        '**************************************
        'record time
        '**************************************
        recordTimeField = ""

        ' recordTimeAorP is empty alongside recordTimeField.
        recordTimeAorP = ""

        '**************************************
        'Receive From Field
        '**************************************
        receiveFromField = ""

        '**************************************
        'Return To Field
        '**************************************
        returnToField = ""

        '**************************************
        'Return Add 1 Field
        '**************************************
        returnAdd1Field = ""

        '*******************************************
        'return address 2 field
        '*******************************************
        returnAdd2Field = ""

        '************************************************
        'return address 3 field
        '************************************************
        returnAdd3Field = ""

        '***********************************************
        'return city field
        '***********************************************
        returnCityField = ""

        '************************************************
        'return state field
        '************************************************
        returnStateField = ""

        '************************************************
        'return zip field
        '************************************************
        returnZipField = ""

        '*****************************************************
        'return date field
        '*****************************************************
        returnDateField = ""

        '*****************************************************
        'ucc description field
        '*****************************************************
        uccDescField = ""

        '*****************************************************
        'File Number Field
        '*****************************************************
        fileNumberField = ""


        '*****************************************************
        'doc_titles Number Field
        '*****************************************************
        docTitleNumberField = ""

        '*****************************************************
        'released by field
        '*****************************************************
        releasedByField = ""


        '*****************************************************
        'Expiration date field
        '*****************************************************
        expirationDateField = ""

        '*****************************************************
        'mortgage amount by field
        '*****************************************************
        mortgageAmountField = ""

        '*****************************************************
        'validated date field
        '*****************************************************
        validatedDateField = ""

        '*****************************************************
        'created by field
        '*****************************************************
        createByField = ""

        '*****************************************************
        'Consideration Field
        '*****************************************************
        considerationField = ""


        '*****************************************************
        'doc notes field
        '*****************************************************
        docNotesField = ""

        '*****************************************************
        'doc note 1 field
        '*****************************************************
        docNote1Field = ""

        '*****************************************************
        'doc note 2 field
        '*****************************************************
        docNote2Field = ""

        '*****************************************************
        'doc note 3 field
        '*****************************************************
        docNote3Field = ""

        '*****************************************************
        'pages field
        '*****************************************************
        pagesField = ""

        '*****************************************************
        'Void Field
        '*****************************************************
        voidField = ""

        '*****************************************************
        'Fee Field
        '*****************************************************
        feeField = "Fee1"

        '*****************************************************
        'erecorded Field
        '*****************************************************
        eRecordedField = ""


    End Sub
    ''' <summary>
    ''' The grantor, grantee and party tables and every name and address column are empty in the
    ''' ODBC mapping.
    ''' </summary>
    Public Sub setODBCPartyVariables()

        '******************
        'grantors variables
        '******************
        grantorsTable = ""

        '******************
        'grantees variables
        '******************
        granteesTable = ""

        '******************
        'parties variables
        '******************
        partiesTable = ""

        '********************************
        'party type table
        '********************************
        sPartyTypeField = ""

        '********************************
        'party name field 
        '********************************
        sPartyNameField = ""

        '********************************
        'party sort field
        '********************************
        sPartySortField = ""

        '**************************
        'grantor name variables
        '**************************
        sGrantorNameField = ""

        '**************************
        'grantor add 1 variables
        '**************************
        sGrantorAddress1Field = ""

        '**************************
        'grantor add 2 variables
        '**************************
        sGrantorAddress2Field = ""

        '**************************
        'grantor add 3 variables
        '**************************
        sGrantorAddress3Field = ""

        '**************************
        'grantor city variables
        '**************************
        sGrantorCityField = ""

        '**************************
        'grantor state variables
        '**************************
        sGrantorStateField = ""

        '**************************
        'grantor zip variables
        '**************************
        sGrantorZipField = ""

        '**************************
        'grantees variables
        '**************************

        sGranteeNameField = ""

        ' Grantee address, city, state and zip mirror the grantor fields, and all are empty.
        sGranteeAddress1Field = ""
        sGranteeAddress2Field = ""
        sGranteeAddress3Field = ""
        sGranteeCityField = ""
        sGranteeStateField = ""
        sGranteeZipField = ""
    End Sub
    ''' <summary>
    ''' Every legal-description and parcel mapping is empty, down to the sort order.
    ''' </summary>
    Public Sub setODBCLegalVariables()

        '******************
        'legals variables
        '******************
        legalsTable = ""

        '******************
        'parcels variables
        '******************
        parcelsTable = ""

        '********************************
        'legal document key field
        '********************************
        legalDocKeyField = ""

        '********************************
        'legal city field
        '********************************
        legalCityField = ""

        '********************************
        'legal subdivision field
        '********************************
        legalSubdivisionField = ""

        '********************************
        'legal block field
        '********************************
        legalBlockField = ""

        '********************************
        'legal lot field
        '********************************
        legalLotField = ""

        '********************************
        'legal Twp field
        '********************************
        legalTwpField = ""

        '********************************
        'legal Rge field
        '********************************
        legalRgeField = ""

        '********************************
        'legal Sec field
        '********************************
        legalSecField = ""

        '********************************
        'legal notes field
        '********************************
        legalNotesField = ""

        '********************************
        'legal 1 field
        '********************************
        legal1Field = ""

        '********************************
        'legal 2 field
        '********************************
        legal2Field = ""

        '********************************
        'legal 3 field
        '********************************
        legal3Field = ""

        '********************************
        'legal page field
        '********************************
        legalPageField = ""

        '********************************
        'legal abstract number field
        '********************************
        legalAbstractNumberField = ""

        '********************************
        'legal survey name field
        '********************************
        legalSurveyNameField = ""

        '********************************
        'legal sort order field
        '********************************
        legalSortOrderField = ""
    End Sub
    ''' <summary>
    ''' The related-document table and its key, book, number, page and volume columns are all empty.
    ''' </summary>
    Public Sub setODBCRelatedVariables()
        '******************
        'related docs variables
        '******************
        relatedDocsTable = ""

        '********************************************
        'related document key field
        '********************************************
        relatedDocKeyField = ""

        '********************************************
        'related document book field
        '********************************************
        relatedBook1Field = ""

        '********************************************
        'related document document number field
        '********************************************
        relatedDocNumField = ""

        '********************************************
        'related document page field
        '********************************************
        relatedPage1Field = ""

        '********************************************
        'related document volume field
        '********************************************
        relatedVolField = ""
    End Sub
    ''' <summary>
    ''' Every images table column is empty. The folder names and the death image table assigned
    ''' below are set.
    ''' </summary>
    Public Sub setODBCImageVariables()
        '******************
        'images variables
        '******************
        imagesTable = ""

        '**************************
        'images document number field
        '**************************
        sImageDocumentNumField = ""

        '**************************
        'images volume  field
        '**************************
        sImageVolumeField = ""

        '**************************
        'images   page  field
        '**************************
        sImagePageField = ""
        '**************************
        'images location   field
        '**************************
        sImagelocation1Field = ""

        '************************************
        'images file name   field
        '************************************
        sImageFileNameField = ""

        '********************************
        'images page number field
        '********************************
        sImagePageNumberField = ""

        ' Each record type has its own image folder name: Real Property, Births, Brands, Deaths
        ' and Marriages.
        realPropertySourceImageFolder = "Real Property"

        'BIRTH IMAGES
        birthSourceImageFolder = "Births"

        'BRAND IMAGES
        brandsSourceImageFolder = "Brands"

        'DEATH IMAGES
        deathImagesTable = "DeathData.TXT"
        ' deathImagesTable, assigned just above, names DeathData.TXT, the same text file
        ' setODBCDeathVariables assigns to deathTable, so death images are looked up from the
        ' death records file.
        deathSourceImageFolder = "Deaths"

        'MARRIAGE IMAGES
        marriagesSourceImageFolder = "Marriages"
    End Sub

    ''' <summary>
    ''' The marriage source is a text file, MarriageData.TXT. Only the fields assigned here change;
    ''' ceremony place, residence, party details, parents, witnesses and officiant keep any earlier
    ''' values.
    ''' </summary>
    Public Sub setODBCMarriageVariables()
        '******************
        'marriage variables
        '******************
        marriageLicensesTable = "MarriageData.TXT"
        ' Book, page and volume are emptied for the text-file source.
        marriageDocBookField = ""
        marriageDocPageField = ""
        marriageDocVolField = ""
        ' DocNumber serves as the license number.
        marriageLicenseNumberField = "DocNumber"
        marriageAppDateField = ""
        ' The marriage date comes from MarriageDate. Application date and status are emptied.
        marriageDateField = "MarriageDate"
        marriageStatusField = ""
        ' RecordDate supplies the recorded date.
        marriageRecordedDateField = "RecordDate"
        marriageRecordedByField = ""
        marriageRecordedByTitleField = ""
        marriageMailtoAddress1Field = "ReturnAddr1"
        marriageMailToCityField = "ReturnCity"
        marriageMailToStateCountryField = "ReturnState"
        marriageMailToZipField = "ReturnZip"
        ' Performed-by is emptied, but the officiant name still holds whatever was assigned
        ' before.
        marriagePerformedByField = ""
        ' DocType supplies the marriage type in place of the OLE CeremonyType.
        marriageTypeField = "DocType"
        marriageDocReceivedFromField = ""
        marriageDocNotesField = ""

        ' Party1 columns fill the marriageParty fields, the same slots the OLE mapping uses for
        ' the groom, and are split into first, middle and last.
        marriagePartyFirstNameField = "Party1First"
        marriagePartyMiddleNameField = "Party1Middle"
        marriagePartyLastNameField = "Party1Last"

        'get bride info
        marriageParty2FirstNameField = "Party2First"
        ' Party2 columns fill the marriageParty2 fields, split into middle and last along with
        ' first.
        marriageParty2MiddleNameField = "Party2Middle"
        marriageParty2LastNameField = "Party2Last"
    End Sub
    ''' <summary>
    ''' The birth source is the text file "Births Index_DOCS.TXT". The square brackets quote that
    ''' name, which contains a space, as a single identifier in SQL text. Every birth column mapping
    ''' is set to empty here.
    ''' </summary>
    Public Sub setODBCBirthVariables()
        '******************
        'birth variables
        '******************
        birthTable = "[Births Index_DOCS.TXT]"
        ' The key, name, date, parent and demographic columns are all emptied, replacing any OLE
        ' mapping.
        birthKeyField = ""
        birthLastNameField = ""
        birthFirstNameField = ""
        birthMiddleNameField = ""
        birthDOBField = ""
        birthFatherNameField = ""
        birthMotherNameField = ""
        birthSexField = ""
        birthRaceField = ""
        birthDocBookField = ""
        birthDocPageField = ""
        birthDocVolCertField = ""
        birthAmendmentField = ""
        birthDateEnteredField = ""
        birthImageFileNameField = ""
        birthDODField = ""
        birthDocCommentsField = ""
        birthPrintCountField = ""
        birthStolenField = ""
        birthDocType = ""
        birthImageFlagField = ""
        birthRecNumField = ""
        birthCertNumField = ""
        birthCountyField = ""
        birthCityField = ""
        birthAlertField = ""
        birthAlertMsgField = ""
        birthRecNumField = ""
        birthDocType = ""
        birthDateEnteredField = ""


        birthDocBookField = ""

        birthDocPageField = ""

        birthDocVolCertField = ""

        ' File number, return address and received-from fields are emptied too, so no birth column
        ' from an earlier mapping remains.
        birthDocFileNumberField = ""

        birthDocReturnDateField = ""

        birthDocReturnToField = ""

        birthDocReturnAddress1Field = ""

        birthDocReturnAddress2Field = ""

        birthDocReturnCityField = ""

        birthDocReturnStateField = ""

        birthDocReturnZipField = ""

        birthDocReceivedFromField = ""

        birthDocCommentsField = ""


    End Sub
    ''' <summary>
    ''' The death source is DeathData.TXT. City, place, disinterment date, image flags and the
    ''' years/month/hours/minutes fields are not assigned here and keep their earlier values.
    ''' </summary>
    Public Sub setODBCDeathVariables()
        '******************
        'death variables
        '******************
        deathTable = "DeathData.TXT"
        ' The name parts come from LastName, FirstName and MiddleName; the full-name column is
        ' emptied.
        deathLastNameField = "LastName"
        deathFirstNameField = "FirstName"
        deathMiddleNameField = "MiddleName"
        deathRecDateField = "RecordDate"
        ' Sex, race and parent names have no column in the text file.
        deathSexField = ""
        deathRaceField = ""
        deathFatherNameField = ""
        deathMotherNameField = ""
        ' ImageName supplies the image file name.
        deathImageFileNameField = "ImageName"
        deathAmendmentField = ""
        ' DeathDate and BirthDate are the date columns, and CertNum is the certificate number.
        deathDODField = "DeathDate"
        deathSSNField = ""
        deathDOBField = "BirthDate"
        deathCertNumField = "CertNum"
        deathFullNameField = ""
        ' County of death comes from DeathCounty. Cemetery, plot, occupation, address, informant
        ' and maiden name are emptied.
        deathCountyField = "DeathCounty"
        deathCemeteryField = ""
        deathPlotField = ""
        deathOccupationField = ""
        deathAddressField = ""
        deathInformantField = ""
        deathMaidenNameField = ""
        deathDocNumField = ""
        ' Book, Page and Volume keep the same column names as the OLE mapping, while the document
        ' type comes from DocType.
        deathDocBookField = "Book"
        deathDocPageField = "Page"
        deathDocVolCertField = "Volume"
        deathDocTypeField = "DocType"
        ' Return address, pages and received-from are emptied.
        deathDocFileNumberField = ""
        deathDocReturnDateField = ""
        deathDocReturnToField = ""
        deathDocReturnAddress1Field = ""
        deathDocReturnAddress2Field = ""
        deathDocReturnCityField = ""
        deathDocReturnStateField = ""
        deathDocReturnZipField = ""
        deathDocPagesField = ""
        deathDocReceivedFromField = ""
        ' Comments keeps the same column name as the OLE death mapping.
        deathCommentsField = "Comments"
    End Sub
End Class
