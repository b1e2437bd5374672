' Declares settings only, with no methods. The two Boolean constants choose between a text-file
' source and a database source. The other fields name the source tables and the columns read for
' each record type: land documents, parties, legals, images, marriages, births, deaths, brands and
' military discharges. They also give the image source folders and the type and department codes.
' Many settings name the same file or column, so they have to change together when the source
' layout changes. For example, the document, link, party, legal and image key settings all name
' InstNum.
Imports System.IO
Imports System.Windows.Forms
Imports System.Diagnostics.PerformanceCounter
Imports ConversionStorage

''' <summary>
''' Holds the conversion's settings as module members, so code in the BrilaLio namespace reads them
''' without qualification. Only the Const members are fixed at compile time. Every other Public
''' field can be reassigned while running, and since a module has a single shared copy, the new
''' value holds for the rest of the process.
''' </summary>
Module modMain

    ''' <summary>
    ''' Both switches are Const, so changing the source kind means editing this literal and
    ''' rebuilding. Because the second switch is defined from the first, exactly one of them is
    ''' True, and they can never both be set or both be cleared.
    ''' </summary>
    Public Const USE_SOURCE_TEXT_FILE As Boolean = True 'True when the data source is provided in a text file
    ''' <summary>
    ''' With the text-file switch True, as here, Not makes this False. Setting the first switch to
    ''' False makes this one True without a second edit.
    ''' </summary>
    Public Const USE_SOURCE_DATABASE As Boolean = Not USE_SOURCE_TEXT_FILE

    ' ======================================================================
    ' CUSTOM CONSTANTS
    ' ======================================================================
    Public Const DATE_FORMAT As String = "MM/dd/yyyy"
    ''' <summary>
    ''' DATE_FORMAT above is a .NET custom format, so 5 March 2021 formats as 03/05/2021. The slash
    ''' in a custom format stands for the culture's date separator, so a culture that uses dots
    ''' gives 03.05.2021. The time format on this line is left as an empty string.
    ''' </summary>
    Public Const DATE_FORMAT_TIME As String = ""
    ''' <summary>
    ''' These are Const values, so Visual Basic copies them into every place that uses them, and a
    ''' change here takes effect only after a rebuild. The marriage and marriage application
    ''' departments share the value MARRIAGE, so the department name alone cannot tell those two
    ''' kinds apart.
    ''' </summary>
    Public Const LAND_DEPT_NAME As String = "OPR"
    Public Const MARRIAGE_DEPT_NAME As String = "MARRIAGE"
    Public Const MARRIAGE_APP_DEPT_NAME As String = "MARRIAGE"
    Public Const UCC_DEPT_NAME As String = "OPR"
    ''' <summary>
    ''' The vitals department is empty, while births and deaths each carry their own department name
    ''' below.
    ''' </summary>
    Public Const VITALS_DEPT_NAME As String = ""
    Public Const BIRTH_DEPT_NAME As String = "BIRTH"
    Public Const DEATH_DEPT_NAME As String = "DEATH"
    Public Const MILITARY_DISCH_DEPT_NAME As String = "MILITARY DISCHARGE"
    Public Const BRANDS_DEPT_NAME As String = "BRANDS"

    ''' <summary>
    ''' The default document department shares OPR with LAND_DEPT_NAME and UCC_DEPT_NAME, so
    ''' changing only one of the three makes them differ.
    ''' </summary>
    Public Const DOCUMENT_DEFAULT_DEPT_NAME As String = "OPR"

    ''' <summary>
    ''' Process-wide flag that starts False. Once any code sets it True, it stays True until some
    ''' code assigns False again, so every later reader sees the True left by an earlier step.
    ''' </summary>
    Public bImageFileSplitFailed As Boolean = False
    ''' <summary>
    ''' DateValue runs once, when the module first initializes, and parses by the current culture.
    ''' Because day and month are both 01, the result is 1 January 1800 at midnight whether the
    ''' culture reads month or day first. DEFAULT_DATE_TIME is built the same way, so the two start
    ''' equal.
    ''' </summary>
    Public DEFAULT_DATE As Date = DateValue("01/01/1800")
    Public DEFAULT_DATE_TIME As Date = DateValue("01/01/1800")

    '=================================================================================
    '   DEFINE TABLE NAMES AND FIELD NAMES FOR SOURCE DATABASE
    '=================================================================================
    ' Table that looks up instruments 
    Public instrumentsTable As String = "[IN_INST_TYPE.txt]"
    ''' <summary>
    ''' The square brackets are part of the stored strings. In a SQL query they quote a name such as
    ''' IN_INST_TYPE.txt so that its dot is not read as a separator. The parties, legals and images
    ''' settings below all name the same [IN_INST.txt] file, and documentsTable names IN_INST.txt.
    ''' The vitals section has separate birth, death, marriage and discharge files, plus a combined
    ''' birth-and-death file, [AdvancedData.txt].
    ''' </summary>
    Public instrumentsMappingTable As String = "[PelrinorDocTranslations.txt]"




    ' Subdivision Table (if it exists)
    Public subdivisionsTable As String = ""
    ' Customer Table (If it exists, otherwise default to script)
    Public customersTable As String = ""
    ' Document table (if it exists, otherwise use same as Parties & Legals)
    Public documentsTable As String = "IN_INST.txt"

    ' Grantor Table (if it exists otherwise use same as Parties)
    Public grantorsTable As String = ""
    ' Grantee Table (if it exists otherwise use same as Parties)
    Public granteesTable As String = ""

    ' Parties Table (if it exists, otherwise use center table [Document])
    Public partiesTable As String = "[IN_INST.txt]"
    ' Legals Table (if it exists, otherwise use center table [Document])
    Public legalsTable As String = "[IN_INST.txt]"
    ' Parcels Table (if it exists)
    Public parcelsTable As String = ""
    ' Related Documents table (if it exists)
    Public relatedDocsTable As String = ""

    ' Images Table (If it exists, otherwise default to script)
    Public imagesTable As String = "[IN_INST.txt]"

    ' Marriage Images Table (If it exists otherwise default to script)
    Public marriageImagesTable As String = ""
    ' Marriage Application Images Table (If it exists otherwise default to script)
    Public marriageAppsImagesTable As String = ""
    ' Birth Images Table (If it exists otherwise default to script)
    Public birthImagesTable As String = ""
    ' Death Images Table (If it exists otherwise default to script)
    Public deathImagesTable As String = ""

    ' CUSTOM TABLE NAMES FOR VITALS
    ' Marriage licenses table name
    Public marriageLicensesTable As String = "[VT_MAR.txt]"
    ' Bride table
    Public marriageBrideTable As String = ""
    ' Groom table
    Public marriageGroomTable As String = ""
    ' Combined birth and death Vitals table name
    Public birthDeathTable As String = "[AdvancedData.txt]"
    ' Birth table name
    Public birthTable As String = "[VT_BIRTH.txt]"
    ' Death table name
    Public deathTable As String = "[VT_DEATH.txt]"
    ' Brands table name
    Public brandsTable As String = ""
    ' MIlitary Discharges table name
    Public militaryDischargeTable As String = "[VT_DISCHARGE.txt]"

    ' Titles table
    Public titlesTable As String = ""

    ' Historical Images Table
    Public historicalIndexTable As String = ""


    '===================================================================================================
    '   SOURCE TABLE FIELD NAMES 
    '===================================================================================================

    ' Instruments table field names 
    Public instrumentCodeField = "RECORD KEY"
    ''' <summary>
    ''' instrumentCodeField and instrumentNameField have no As clause, so each is typed Object
    ''' holding a String. Reading them where a String is expected relies on implicit conversion. The
    ''' code column name RECORD KEY contains a space, so a SQL query must bracket it.
    ''' </summary>
    Public instrumentNameField = "Description"
    ''' <summary>
    ''' Private lists, created empty when the module initializes and reachable only from members of
    ''' modMain. As module fields they keep whatever is added to them for the whole run.
    ''' </summary>
    Private instrumentCodeList As New List(Of String)
    Private instrumentNameList As New List(Of String)


    ' Sudivisions table field names
    Public subdivNameField As String = ""
    ''' <summary>
    ''' All three subdivision column names are empty, in step with the empty subdivisionsTable
    ''' setting.
    ''' </summary>
    Public subdivCodeField As String = ""
    Public subdivDescField As String = ""

    ' These controls determine if a document is recorded or not based on the specified recordDateField. 
    ' Recorded if the record date is not null or equal to 1/1/1800.
    Public defaultRecordDate As String = "1/1/1800"

    ' Document Table Field Names
    Public sDocNumberField As String = "InstNum"
    ''' <summary>
    ''' sDocNumberField and sDocLinkKeyField both read InstNum, as do the party, legal and image
    ''' document keys further down. The document number and the key for finding parties and legals
    ''' are therefore one column, and a source keyed on another column needs all of these settings
    ''' changed together.
    ''' </summary>
    Public sBackupDocNumberField As String = ""
    Public sDocLinkKeyField As String = "InstNum"       ' Used to search parties and legals. Usually DocNum or DocID.
    ''' <summary>
    ''' defaultRecordDate holds 1/1/1800 as text. It is the same day as DEFAULT_DATE, but written
    ''' without the leading zeros that DATE_FORMAT would produce (01/01/1800). A plain string
    ''' compare against a formatted date would therefore not match; the two only agree once both are
    ''' treated as dates.
    ''' </summary>
    Public recordDateField As String = "FileDate"
    ''' <summary>
    ''' docInstNameField and docTitleNumberField both read DocDesc, and the instrument code comes
    ''' from InstType. defaultLandDocType holds the code value MISC rather than a column name,
    ''' unlike the settings around it.
    ''' </summary>
    Public docInstNameField As String = "DocDesc"
    Public docInstCodeField As String = "InstType"
    Public defaultLandDocType As String = "MISC"
    Public docBookField As String = "Book"
    Public docPageField As String = "Page"
    Public docVolField As String = "Volume"   ' Also used for CertNum
    ''' <summary>
    ''' The file time has its own FileTime column, apart from FileDate. recordTimeAorP is empty, so
    ''' no separate column is named for an AM/PM marker.
    ''' </summary>
    Public recordTimeField As String = "FileTime"
    Public recordTimeAorP As String = ""
    Public documentDateField As String = "InstDate"
    Public pagesField As String = "NumPages"
    Public createByField As String = ""
    Public createDateTimeField As String = ""
    Public modifiedDateTimeField As String = ""
    Public feeField As String = ""
    Public considerationField As String = ""
    ''' <summary>
    ''' Among the money settings only the mortgage amount names a column; fee and consideration are
    ''' empty. docCustomerIdField just below has no As clause, so it is an Object.
    ''' </summary>
    Public mortgageAmountField As String = "MtgAmount"
    Public docCustomerIdField = ""
    Public receiveFromField As String = ""
    ''' <summary>
    ''' The return-to name, first address line, city, state and zip each name a column, while
    ''' address lines two and three are empty. The mail-back date reads MailBackDate. Free-text
    ''' notes come from a single Notes column, with the three numbered note settings left empty.
    ''' </summary>
    Public returnToField As String = "ReturnTo"
    Public returnAdd1Field As String = "ReturnAddress"
    Public returnAdd2Field As String = ""
    Public returnAdd3Field As String = ""
    Public returnCityField As String = "ReturnCity"
    Public returnStateField As String = "ReturnState"
    Public returnZipField As String = "ReturnZip"
    Public returnDateField As String = "MailBackDate"
    Public docNotesField As String = "Notes"
    Public docNote1Field As String = ""
    Public docNote2Field As String = ""
    Public docNote3Field As String = ""
    Public uccDescField As String = ""
    Public fileNumberField As String = ""
    Public docTitleNumberField As String = "DocDesc"
    Public releasedByField As String = ""
    Public expirationDateField As String = ""
    Public validatedDateField As String = ""
    Public voidField As String = ""
    Public eRecordedField As String = ""

    ' Party Table field names (MAY OR MAY NOT BE USED)
    Public sPartyDocKeyField As String = "InstNum"      ' If separate Party Table
    ''' <summary>
    ''' The party type, name and sort columns are empty, as are the grantor and grantee table names
    ''' above. The grantor and grantee column blocks below are the party settings that carry column
    ''' names.
    ''' </summary>
    Public sPartyTypeField As String = ""                   ' Could be used to populate PartyFlag
    Public sPartyNameField As String = ""                   ' Used for soundex search and party1
    Public sPartySortField As String = ""                   ' If ordering Human first, then by Soundex

    ' Grantor Table field names (MAY OR MAY NOT BE USED)
    Public sGrantorType As String = ""                      ' If separate grantor table
    ''' <summary>
    ''' Each grantor is described twice: once as a full name in GrantorFull, and once split into
    ''' GrantorTitle, GrantorLastBusName, GrantorFirstName and GrantorMiddleName. All grantor
    ''' address settings are empty.
    ''' </summary>
    Public sGrantorNameField As String = "GrantorFull"
    Public sGrantorTitleField As String = "GrantorTitle"
    Public sGrantorLastNameField As String = "GrantorLastBusName"
    Public sGrantorFirstNameField As String = "GrantorFirstName"
    Public sGrantorMiddleNameField As String = "GrantorMiddleName"
    Public sGrantorAddress1Field As String = ""
    Public sGrantorAddress2Field As String = ""
    Public sGrantorAddress3Field As String = ""
    Public sGrantorCityField As String = ""
    Public sGrantorStateField As String = ""
    Public sGrantorZipField As String = ""

    ' Grantee Table field names (MAY OR MAY NOT BE USED)
    Public sGranteeType As String = ""                      ' If separate grantee table
    ''' <summary>
    ''' The grantee block has the same shape as the grantor block, column for column, with Grantee
    ''' in place of Grantor in each name. Its address settings are likewise empty.
    ''' </summary>
    Public sGranteeNameField As String = "GranteeFull"
    Public sGranteeTitleField As String = "GranteeTitle"
    Public sGranteeLastNameField As String = "GranteeLastBusName"
    Public sGranteeFirstNameField As String = "GranteeFirstName"
    Public sGranteeMiddleNameField As String = "GranteeMiddleName"
    Public sGranteeAddress1Field As String = ""
    Public sGranteeAddress2Field As String = ""
    Public sGranteeAddress3Field As String = ""
    Public sGranteeCityField As String = ""
    Public sGranteeStateField As String = ""
    Public sGranteeZipField As String = ""

    ' Legal Table field names (MAY OR MAY NOT BE USED (In this case they are for upload)
    Public legalDocKeyField As String = "InstNum"       ' Could be DocID, DocNum
    ''' <summary>
    ''' Of the legal settings, only the document key and legalNotesField carry column names. City,
    ''' subdivision, block, lot, Twp, Rge, Sec, abstract, survey, page and sort order are all empty,
    ''' so the legal description is available only as the LegalDesc text.
    ''' </summary>
    Public legalCityField As String = ""
    Public legalSubdivisionField As String = ""         ' used for subdivision table
    Public legalBlockField As String = ""
    Public legalLotField As String = ""
    Public legalTwpField As String = ""
    Public legalRgeField As String = ""
    Public legalSecField As String = ""
    Public legalNotesField As String = "LegalDesc"            ' Populate field1 in legal table
    Public legal1Field As String = ""                   ' Used to populate field1 in legal table
    Public legal2Field As String = ""
    Public legal3Field As String = ""
    Public legalPageField As String = ""
    Public legalAbstractNumberField As String = ""      ' Used to populate field2 in legal table
    Public legalSurveyNameField As String = ""          ' Used to populate field5 in legal table
    Public legalSortOrderField As String = ""           ' MAY OR MAY NOT BE USED    

    ' Related Documents (MAY OR MAY NOT BE USED)
    Public relatedDocKeyField As String = ""
    ''' <summary>
    ''' Every related-document column setting is empty, in step with the empty relatedDocsTable.
    ''' </summary>
    Public relatedDocYearField As String = ""
    Public relatedDocNumField As String = ""
    Public relatedBook1Field As String = ""
    Public relatedPage1Field As String = ""
    Public relatedVolField As String = ""

    ''' <summary>
    ''' Private counters that start at zero and are reachable only inside modMain. As module fields
    ''' they keep counting across the whole run rather than per call.
    ''' </summary>
    Private filesProcessed As Integer = 0
    Private totalFileCount As Integer = 0

    '===================================================================================================
    '   IMAGE TABLE FIELD NAMES
    '===================================================================================================

    ' Images Table maps document numbers to  image page groups
    Public sImageDocumentNumField As String = "InstNum"                          ' Same as sDocNumberField in document table
    ''' <summary>
    ''' Book, Volume and Page here repeat the column names in docBookField, docVolField and
    ''' docPageField. This agrees with imagesTable naming the same file as the document, party and
    ''' legal settings.
    ''' </summary>
    Public sImageBookField As String = "Book"
    Public sImageVolumeField As String = "Volume"
    Public sImagePageField As String = "Page"
    Public sImagedField As String = "Imaged"                            ' Field that specifies if image exists (Y/N)
    Public sImagelocation1Field As String = ""                  ' If there is a location field in image table
    ''' <summary>
    ''' Two image file-name columns are named, ImageKey and ImageKey2. The death settings use the
    ''' same pair, while birth names only ImageKey. No location or page-number column is named.
    ''' </summary>
    Public sImageFileNameField As String = "ImageKey"                     ' Only used if each document is saved as a file
    Public sImageFileName2Field As String = "ImageKey2"                     ' Only used if each document is saved as a file
    Public sImagePageNumberField As String = ""

    ''' <summary>
    ''' The image source folders are relative Windows paths with backslash separators and no drive
    ''' or leading separator. Deaths have two folders, CC\DEATH and CC\Vitals\Death. Birth, marriage
    ''' and military sit under CC\Vitals, while real property, history and brands sit directly under
    ''' CC.
    ''' </summary>
    Public realPropertySourceImageFolder As String = "CC\OPRS"
    Public historySourceImageFolder As String = "CC\HISTORY"
    Public birthSourceImageFolder As String = "CC\Vitals\BIRTH"
    Public brandsSourceImageFolder As String = "CC\BRANDS"
    Public deathSourceImageFolder As String = "CC\DEATH"
    Public vitalDeathSourceImageFolder As String = "CC\Vitals\Death"
    Public marriagesSourceImageFolder As String = "CC\Vitals\Marriage"
    Public militarySourceImageFolder As String = "CC\Vitals\MILDIS"

    ''' <summary>
    ''' marriageVitalDocType holds the code value MLI. The settings after it name columns of the
    ''' marriage licenses file.
    ''' </summary>
    Public marriageVitalDocType As String = "MLI"
    Public marriageLicenseNumberField As String = "LicenseNumber"                'This Tables primary Key
    Public marriageCertificateNumberField As String = "CertificateNum"
    Public marriageAppDateField As String = "ApplicationDate"
    Public marriageAppTimeField As String = "ApplicationTime"
    ''' <summary>
    ''' The expiration settings read 72HourDate and 72HourTime. Because these column names begin
    ''' with a digit, a SQL query must bracket them.
    ''' </summary>
    Public marriageExpireDateField As String = "72HourDate"
    Public marriageExpireTimeField As String = "72HourTime"
    Public marriageDateField As String = "DateOfMarriage"
    Public marriageStatusField As String = ""
    Public marriageCeremonyCityField As String = ""
    ''' <summary>
    ''' marriageCeremonyCountyField and marriageLocationField both read CountyOfMarriage, so the
    ''' ceremony county and the location always carry the same value.
    ''' </summary>
    Public marriageCeremonyCountyField As String = "CountyOfMarriage"
    Public marriageCeremonyStateField As String = ""
    Public marriageReturnedDateField As String = "ReturnDate"
    Public marriageReturnedByField As String = ""
    Public marriageReturnedByTitleField As String = ""
    Public marriageResidenceStreetField As String = ""
    Public marriageResidenceCityField As String = ""
    Public marriageResidenceStateField As String = ""
    Public marriageResidenceZipField As String = ""
    Public marriageIssuedDateField As String = ""
    ''' <summary>
    ''' Issued-by and its title read the Deputy and DeputyTitle columns, and recorded-by reads
    ''' CountyClerk. The issued date and the issued-by county are empty.
    ''' </summary>
    Public marriageIssuedByField As String = "Deputy"
    Public marriageIssuedByCountyField As String = ""
    Public marriageIssuedByTitleField As String = "DeputyTitle"
    Public marriageLocationField As String = "CountyOfMarriage"
    Public marriageRecordedDateField As String = "RecordedDate"
    Public marriageRecordedByField As String = "CountyClerk"
    Public marriageRecordedByTitleField As String = ""
    Public marriageMailtoAddress1Field As String = "MailtoAddress1"
    Public marriageMailtoAddress2Field As String = "MailtoAddress2"
    Public marriageMailToCityField As String = "MailtoCity"
    Public marriageMailToStateCountryField As String = "MailtoState"
    Public marriageMailToZipField As String = "MailtoZip"
    ''' <summary>
    ''' The performer settings read Officiant and OfficiantTitle. The separate officiant block at
    ''' the end of the marriage section is entirely empty.
    ''' </summary>
    Public marriagePerformedByField As String = "Officiant"
    Public marriagePerformedByTitleField As String = "OfficiantTitle"
    Public marriageTypeField As String = "MarriageType"
    Public marriageFiveDayWaiverField As String = ""
    Public marriageHadTogetherCounselingField As String = "Twogether"
    Public marriageAreApplicantsRelatedField As String = ""
    Public marriageHowRelatedField As String = ""
    Public marriageHowReasonField As String = "Reason"
    Public marriageDescField As String = "Description"
    'Party information. Not currently intresed in gender. Gender important in other states.
    Public marriageApplicantsField As String = "Applicants"
    'Document table fields
    Public marriageDocReturnToField As String = "MailtoName"
    ''' <summary>
    ''' Marriage return-to reads MailtoName, the same Mailto group as the address, city, state and
    ''' zip settings above. Page and volume read Page and Volume, while book, pages, notes and
    ''' received-from are empty.
    ''' </summary>
    Public marriageDocReceivedFromField As String = ""
    Public marriageDocBookField As String = ""
    Public marriageDocPageField As String = "Page"
    Public marriageDocVolField As String = "Volume"
    Public marriageDocPagesField As String = ""
    Public marriageDocNotesField As String = ""

    'Intial marriage party
    Public marriagePartyFullNameField As String = "Applicant1FullName"
    ''' <summary>
    ''' Applicant 1 settings read columns tagged with 1: App1 fields, Applicant1FullName, Suffix1,
    ''' Gender1, EmailAddress1 and TelephoneNumber1. The full name has its own column next to the
    ''' separate first, middle, last and suffix parts.
    ''' </summary>
    Public marriagePartyFirstNameField As String = "App1FirstName"
    Public marriagePartyMiddleNameField As String = "App1MiddleName"
    Public marriagePartyLastNameField As String = "App1LastName"
    Public marriagePartySuffixNameField As String = "Suffix1"
    Public marriagePartyAltFirstNameField As String = ""
    Public marriagePartyAltMiddleNameField As String = ""
    Public marriagePartyAltLastNameField As String = ""
    Public marriagePartySSNField As String = "App1SocialSecurityNumber"
    Public marriagePartyProofTypeIDField As String = ""
    Public marriagePartyProofDescriptionField As String = "App1DLIDNum"
    Public marriagePartyRaceIDField As String = ""
    Public marriagePartyDOBField As String = "App1DateofBirth"
    Public marriagePartyBirthNameField As String = ""
    Public marriagePartyMaidenNameField As String = "App1MaidenSurname"
    Public marriagePartyPOBField As String = ""
    Public marriagePartyBirthCityField As String = "App1BirthCity"
    Public marriagePartyBirthCountyField As String = "App1BirthCounty"
    Public marriagePartyBirthStateCountryField As String = "App1BirthStateCountry"
    ''' <summary>
    ''' Birthplace and birth city both read App1BirthCity, so applicant 1's birthplace holds the
    ''' city alone. The matching applicant 2 birthplace setting is empty.
    ''' </summary>
    Public marriagePartyBirthplaceField As String = "App1BirthCity"
    Public marriagePartyMarriageCountField As String = ""
    Public marriagePartyPrevMarriageLocationField As String = ""
    Public marriagePartyDateEndedField As String = ""
    Public marriagePartyApproximateEndDateField As String = ""
    Public marriagePartyEndReasonIDField As String = ""
    Public marriagePartyStreetField As String = "App1Address"
    Public marriagePartyCityField As String = "App1City"
    Public marriagePartyStateField As String = "App1State"
    Public marriagePartyZipField As String = "App1Zip"
    Public marriagePartyResidenceCountyField As String = ""
    Public marriagePartyCollegeField As String = ""
    Public marriagePartyEducationField As String = ""
    Public marriagePartyHasFelonyConvictionField As String = ""
    Public marriagePartyFelonyLocationField As String = ""
    Public marriagePartyCourtTypeField As String = ""
    Public marriagePartyPreviousPartnerField As String = ""
    Public marriagePartyClassificationField As String = ""
    Public marriagePartyGenderField As String = "Gender1"
    Public marriagePartyProofAgeField As String = ""
    Public marriagePartyRelatedToApplicantField As String = "App1Related"
    Public marriagePartyDelinquentSupportField As String = "App1ChildSupport"
    Public marriagePartyDivorcedLast30Field As String = "App1Divorced30Days"
    Public marriagePartyMarriedField As String = "App1Married"
    Public marriagePartyEmailAddressField As String = "EmailAddress1"
    Public marriagePartyTelephoneField As String = "TelephoneNumber1"
    ''' <summary>
    ''' EitherMarried and IsFirstMarriage read App1NotMarried, and OtherMarried reads
    ''' App2NotMarried. The applicant 2 block swaps the pair, so its OtherMarried reads
    ''' App1NotMarried. Each applicant's OtherMarried setting therefore reads the opposite
    ''' applicant's column, and editing one block means editing its mirror.
    ''' </summary>
    Public marriagePartyEitherMarriedField As String = "App1NotMarried"
    Public marriagePartyVoluntaryContributionField As String = "App1Checkboxtocontribute"
    Public marriagePartyOtherMarriedField As String = "App2NotMarried"
    Public marriagePartyIsFirstMarriageField As String = "App1NotMarried"
    Public marriagePartyAbsentReasonField As String = "App1Reasonforabsenceifapplies"
    ''' <summary>
    ''' Every mother and father setting for applicant 1 is empty, and the same holds for applicant
    ''' 2.
    ''' </summary>
    Public marriagePartyMotherFullNameField As String = ""
    Public marriagePartyMotherFirstNameField As String = ""
    Public marriagePartyMotherMiddleNameField As String = ""
    Public marriagePartyMotherLastNameField As String = ""
    Public marriagePartyMotherMaidenNameField As String = ""
    Public marriagePartyMotherPOBField As String = ""
    Public marriagePartyMotherLocationField As String = ""
    Public marriagePartyMotherAddressField As String = ""
    Public marriagePartyMotherCityField As String = ""
    Public marriagePartyMotherStateField As String = ""
    Public marriagePartyMotherZipField As String = ""
    Public marriagePartyFatherFullNameField As String = ""
    Public marriagePartyFatherFirstNameField As String = ""
    Public marriagePartyFatherMiddleNameField As String = ""
    Public marriagePartyFatherLastNameField As String = ""
    Public marriagePartyFatherMaidenNameField As String = ""
    Public marriagePartyFatherPOBField As String = ""
    Public marriagePartyFatherLocationField As String = ""
    Public marriagePartyFatherAddressField As String = ""
    Public marriagePartyFatherCityField As String = ""
    Public marriagePartyFatherStateField As String = ""
    Public marriagePartyFatherZipField As String = ""

    'Second Party (Bride or spouse)
    Public marriageParty2FullNameField As String = "Applicant2FullName"
    ''' <summary>
    ''' The second applicant's block matches the first setting for setting, with 2 in place of 1 in
    ''' each column name. The exceptions are the empty birthplace setting and the swapped
    ''' OtherMarried setting.
    ''' </summary>
    Public marriageParty2FirstNameField As String = "App2FirstName"
    Public marriageParty2MiddleNameField As String = "App2MiddleName"
    Public marriageParty2LastNameField As String = "App2LastName"
    Public marriageParty2SuffixNameField As String = "Suffix2"
    Public marriageParty2AltFirstNameField As String = ""
    Public marriageParty2AltMiddleNameField As String = ""
    Public marriageParty2AltLastNameField As String = ""
    Public marriageParty2SSNField As String = "App2SocialSecurityNumber"
    Public marriageParty2ProofTypeIDField As String = ""
    Public marriageParty2ProofDescriptionField As String = "App2DLIDNum"
    Public marriageParty2RaceIDField As String = ""
    Public marriageParty2DOBField As String = "App2DateofBirth"
    Public marriageParty2BirthNameField As String = ""
    Public marriageParty2MaidenNameField As String = "App2MaidenSurname"
    Public marriageParty2POBField As String = ""
    Public marriageParty2BirthplaceField As String = ""
    Public marriageParty2BirthCityField As String = "App2BirthCity"
    Public marriageParty2BirthCountyField As String = "App2BirthCounty"
    Public marriageParty2BirthStateCountryField As String = "App2BirthStateCountry"
    Public marriageParty2MarriageCountField As String = ""
    Public marriageParty2PrevMarriageLocationField As String = ""
    Public marriageParty2DateEndedField As String = ""
    Public marriageParty2ApproximateEndDateField As String = ""
    Public marriageParty2EndReasonIDField As String = ""
    Public marriageParty2StreetField As String = "App2Address"
    Public marriageParty2CityField As String = "App2City"
    Public marriageParty2StateField As String = "App2State"
    Public marriageParty2ZipField As String = "App2Zip"
    Public marriageParty2ResidenceCountyField As String = ""
    Public marriageParty2CollegeField As String = ""
    Public marriageParty2EducationField As String = ""
    ''' <summary>
    ''' These three names begin with a capital M, unlike their neighbours. Visual Basic names are
    ''' not case-sensitive, so code may refer to them in either case.
    ''' </summary>
    Public MarriageParty2HasFelonyConvictionField As String = ""
    Public MarriageParty2FelonyLocationField As String = ""
    Public MarriageParty2CourtTypeField As String = ""
    Public marriageParty2PreviousPartnerField As String = ""
    Public marriageParty2ClassificationField As String = ""
    Public marriageParty2GenderField As String = "Gender2"
    Public marriageParty2ProofAgeField As String = ""
    Public marriageParty2RelatedToApplicantField As String = "App2Related"
    Public marriageParty2DelinquentSupportField As String = "App2ChildSupport"
    Public marriageParty2DivorcedLast30Field As String = "App2Divorced30Days"
    Public marriageParty2MarriedField As String = "App2Married"
    Public marriageParty2EmailAddressField As String = "EmailAddress2"
    Public marriageParty2TelephoneField As String = "TelephoneNumber2"
    Public marriageParty2EitherMarriedField As String = "App2NotMarried"
    Public marriageParty2VoluntaryContributionField As String = "App2Checkboxtocontribute"
    Public marriageParty2OtherMarriedField As String = "App1NotMarried"
    Public marriageParty2IsFirstMarriageField As String = "App2NotMarried"
    Public marriageParty2AbsentReasonField As String = "App2Reasonforabsenceifapplies"
    Public marriageParty2MotherFullNameField As String = ""
    Public marriageParty2MotherFirstNameField As String = ""
    Public marriageParty2MotherMiddleNameField As String = ""
    Public marriageParty2MotherLastNameField As String = ""
    Public marriageParty2MotherMaidenNameField As String = ""
    Public marriageParty2MotherPOBField As String = ""
    Public marriageParty2MotherLocationField As String = ""
    Public marriageParty2MotherAddressField As String = ""
    Public marriageParty2MotherCityField As String = ""
    Public marriageParty2MotherStateField As String = ""
    Public marriageParty2MotherZipField As String = ""
    Public marriageParty2FatherFullNameField As String = ""
    Public marriageParty2FatherFirstNameField As String = ""
    Public marriageParty2FatherMiddleNameField As String = ""
    Public marriageParty2FatherLastNameField As String = ""
    Public marriageParty2FatherMaidenNameField As String = ""
    Public marriageParty2FatherPOBField As String = ""
    Public marriageParty2FatherLocationField As String = ""
    Public marriageParty2FatherAddressField As String = ""
    Public marriageParty2FatherCityField As String = ""
    Public marriageParty2FatherStateField As String = ""
    Public marriageParty2FatherZipField As String = ""
    'Witness 1
    Public marriageWitness1NameField As String = ""
    ''' <summary>
    ''' Every witness setting is empty, for both witnesses.
    ''' </summary>
    Public marriageWitness1FirstNameField As String = ""
    Public marriageWitness1LastNameField As String = ""
    Public marriageWitness1AddressField As String = ""
    Public marriageWitness1CityField As String = ""
    Public marriageWitness1CountyField As String = ""
    Public marriageWitness1StateField As String = ""
    Public marriageWitness1ZipField As String = ""
    Public marriageWitness1PhoneField As String = ""
    'Witness 2
    Public marriageWitness2NameField As String = ""
    Public marriageWitness2FirstNameField As String = ""
    Public marriageWitness2LastNameField As String = ""
    Public marriageWitness2AddressField As String = ""
    Public marriageWitness2CityField As String = ""
    Public marriageWitness2CountyField As String = ""
    Public marriageWitness2StateField As String = ""
    Public marriageWitness2ZipField As String = ""
    Public marriageWitness2PhoneField As String = ""
    'Officiant
    Public marriageOfficiantNameField As String = ""
    ''' <summary>
    ''' Every officiant setting here is empty. marriagePerformedByField and
    ''' marriagePerformedByTitleField are the officiant settings that carry column names.
    ''' </summary>
    Public marriageOfficiantFirstNameField As String = ""
    Public marriageOfficiantLastNameField As String = ""
    Public marriageOfficiantTitleField As String = ""
    Public marriageOfficiantAddressField As String = ""
    Public marriageOfficiantCityField As String = ""
    Public marriageOfficiantCountyField As String = ""
    Public marriageOfficiantStateField As String = ""
    Public marriageOfficiantZipField As String = ""
    Public marriageOfficiantCredentialsField As String = ""
    Public marriageOfficiantPhoneField As String = ""


    'This next section is used for output to the HomeSteadIndex file (separate homestead images process).
    Public sHIListingNameFromField As String = ""
    ''' <summary>
    ''' Every homestead index setting is empty.
    ''' </summary>
    Public sHIListingNameToField As String = ""
    Public sHIImagePathField As String = ""
    Public sHIFileNameField As String = ""
    Public sHIPageNumberField As String = ""
    Public sHIParentField As String = ""

    ' BIRTH  FIELDS 
    Public birthDocType As String = "BC"
    ''' <summary>
    ''' birthDocType holds the code value BC. birthKeyField and birthDocFileNumberField both read
    ''' InstNum, the same key column the land document settings use. The certificate number reads
    ''' CertNo, and birthDocVolCertField reads Volume, as docVolField does.
    ''' </summary>
    Public birthKeyField As String = "InstNum"
    Public birthLastNameField As String = "LastName"
    Public birthFirstNameField As String = "FirstName"
    Public birthMiddleNameField As String = "MiddleName"
    Public birthDOBField As String = "DateOfBirth"
    Public birthDODField As String = "DeceasedDate"
    Public birthFatherNameField As String = "FatherName"
    Public birthMotherNameField As String = "MotherName"
    Public birthSexField As String = "Gender"
    Public birthPrintCountField As String = "PrintCount"
    Public birthStolenField As String = "Stolen"
    Public birthImageFlagField As String = ""
    Public birthCertNumField As String = "CertNo"
    Public birthCountyField As String = "BirthCounty"
    Public birthCityField As String = "BirthCity"
    Public birthAlertField As String = "Alert"
    Public birthAlertMsgField As String = "AlertMessage"
    Public birthRaceField As String = "Race"
    Public birthAmendmentField As String = "Amendment"
    ''' <summary>
    ''' Birth images use the single ImageKey column. birthImageFlagField is empty, so no image flag
    ''' column is named for births.
    ''' </summary>
    Public birthImageFileNameField As String = "ImageKey"
    Public birthRecNumField As String = "RecNo"
    Public birthDateEnteredField As String = "DateEntered"
    Public birthDocDescField As String = "DocDesc"
    Public birthDocBookField As String = "Book"
    Public birthDocPageField As String = "Page"
    Public birthDocVolCertField As String = "Volume"
    Public birthDocFileNumberField As String = "InstNum"
    ''' <summary>
    ''' Every birth return and received-from setting is empty. Comments and notes read two separate
    ''' columns, Comments and Notes.
    ''' </summary>
    Public birthDocReturnDateField As String = ""
    Public birthDocReturnToField As String = ""
    Public birthDocReturnAddress1Field As String = ""
    Public birthDocReturnAddress2Field As String = ""
    Public birthDocReturnCityField As String = ""
    Public birthDocReturnStateField As String = ""
    Public birthDocReturnZipField As String = ""
    Public birthDocReceivedFromField As String = ""
    Public birthDocPagesField As String = ""
    Public birthDocCommentsField As String = "Comments"
    Public birthDocNotesField As String = "Notes"
    Public birthHospitalField As String = "Hospital"

    ' DEATH RECORDSFIELDS
    Public deathDocType As String = "DEATH"
    ''' <summary>
    ''' deathDocType and deathVitalDocType hold the code values DEATH and DEATHCERT, not column
    ''' names. deathDocType has the same text as DEATH_DEPT_NAME.
    ''' </summary>
    Public deathVitalDocType As String = "DEATHCERT"
    Public deathLastNameField As String = "LastName"
    Public deathFirstNameField As String = "Firstname"
    Public deathMiddleNameField As String = "MiddleName"
    Public deathSexField As String = "Gender"
    Public deathRaceField As String = "Race"
    Public deathFatherNameField As String = "FatherName"
    Public deathMotherNameField As String = "MotherName"
    ''' <summary>
    ''' Deaths name two image key columns, ImageKey and ImageKey2, like the land image settings.
    ''' Both image flag settings are empty.
    ''' </summary>
    Public deathImageFileNameField As String = "ImageKey"
    Public deathImageFileName2Field As String = "ImageKey2"
    Public deathAmendmentField As String = "Amendment"
    Public deathDODField As String = "DateOfDeath"
    Public deathSSNField As String = "SSN"
    Public deathDOBField As String = "DateOfBirth"
    ''' <summary>
    ''' deathCertNumField and deathDocFileNumberField both read CertNum, while deathDocNumField
    ''' reads InstNum. Death records therefore take their file number from the certificate number,
    ''' whereas birth reads InstNum for both key and file number.
    ''' </summary>
    Public deathCertNumField As String = "CertNum"
    Public deathFullNameField As String = "FullName"
    Public deathImageFlgField As String = ""
    Public deathDisinterDateField As String = "DisintermentDate"
    Public deathImageFlg2Field As String = ""
    ''' <summary>
    ''' Age at death is split across Years, Months, Hours and Minutes. No days column is named.
    ''' </summary>
    Public deathYearsField As String = "Years"
    Public deathMonthsField As String = "Months"
    Public deathHrsField As String = "Hours"
    Public deathMinsField As String = "Minutes"
    Public deathCityField As String = "CityOfDeath"
    Public deathPlaceField As String = "PlaceOfDeath"
    Public deathCountyField As String = "CountyOfDeath"
    Public deathCemeteryField As String = "Cemetery"
    Public deathPlotField As String = "Plot"
    Public deathOccupationField As String = "Occupation"
    Public deathAddressField As String = "Address"
    Public deathInformantField As String = "Informant"
    Public deathMaidenNameField As String = "MaidenName"
    Public deathMaritalStatusField As String = "MaritalStatus"
    Public deathSpouseField As String = "NameOfSpouse"
    Public deathCityOfBirthField As String = "CityOfBirth"
    Public deathStateOfBirthField As String = "StateOfBirth"
    Public deathCountyOfBirthField As String = "CountyOfBirth"
    Public deathDocNumField As String = "InstNum"
    ''' <summary>
    ''' deathRecDateField reads DateEntered, the same column that birthDateEnteredField and
    ''' militaryFileDateField read.
    ''' </summary>
    Public deathRecDateField As String = "DateEntered"
    Public deathDocTypeField As String = "DocDesc"
    Public deathDocBookField As String = "Book"
    Public deathDocPageField As String = "Page"
    Public deathDocVolCertField As String = "Volume"
    Public deathDocFileNumberField As String = "CertNum"
    Public deathDocReturnDateField As String = ""
    Public deathDocReturnToField As String = ""
    Public deathDocReturnAddress1Field As String = ""
    Public deathDocReturnAddress2Field As String = ""
    Public deathDocReturnCityField As String = ""
    Public deathDocReturnStateField As String = ""
    Public deathDocReturnZipField As String = ""
    Public deathDocReceivedFromField As String = ""
    Public deathDocPagesField As String = ""
    Public deathCommentsField As String = "Comments"

    'BRANDS FIELDS 
    Public brandsDocType As String = "MB"
    ''' <summary>
    ''' Every brands setting except the type code MB is empty, in step with the empty brandsTable.
    ''' Most settings come in pairs of a source column name and a matching custom field name.
    ''' </summary>
    Public brandsDocNumField As String = ""
    Public brandsIdField As String = ""
    Public brandsInstrumentTypeName As String = ""
    Public brandsSourceFolder As String = ""
    ''' <summary>
    ''' brandsFileDateField has no As clause, so it is typed Object.
    ''' </summary>
    Public brandsFileDateField = ""
    Public brandsBookField As String = ""
    Public brandsPageField As String = ""
    Public brandsVolCertField As String = ""
    Public brandsPagesField As String = ""
    Public brandsDocumentDateField As String = ""
    Public brandsValidationDateField As String = ""
    Public brandsOwnerNameField As String = ""
    Public brandsReturnToField As String = ""
    Public brandsReturnAdd1Field As String = ""
    Public brandsReturnAdd2Field As String = ""
    Public brandsReturnAdd3Field As String = ""
    Public brandsReturnCityField As String = ""
    Public brandsReturnStateField As String = ""
    Public brandsReturnZipField As String = ""
    Public brandsReturnDateField As String = ""
    Public brandsFeeField As String = ""
    Public brandsPhoneField As String = ""
    Public brandsEmailField As String = ""
    Public brandsAgentNameField As String = ""
    Public brandsCommentsField As String = ""
    Public brandsCustomFieldGroupName As String = ""
    Public brandsBrandNameField As String = ""
    Public brandsNameCustomFieldName As String = ""
    Public brandsLetterFieldName As String = ""
    Public brandsLetterCustomFieldName As String = ""
    Public brandsNumbersFieldName As String = ""
    Public brandsNumberCustomFieldName As String = ""
    Public brandsCharacterFieldName As String = ""
    Public brandsCharacterCustomFieldName As String = ""
    Public brandsRanchFieldName As String = ""
    Public brandsRanchCustomFieldName As String = ""
    Public brandsTransferredToFieldName As String = ""
    Public brandsTransferredToCustomFieldName As String = ""
    Public brandsTransferredFromFieldName As String = ""
    Public brandsTransferredFromCustomFieldName As String = ""
    Public brandsFileDateCustomFieldName As String = ""
    Public brandsTransferDateField As String = ""
    Public brandsTransferDateCustomField As String = ""
    Public brandsAnimalTypeField As String = ""
    Public brandsAnimalTypeCustomField As String = ""
    Public brandsAnimalSexField As String = ""
    Public brandsAnimalSexCustomField As String = ""
    Public brandsEarMarkField As String = ""
    Public brandsEarMarkCustomField As String = ""
    Public brandsSide1Field As String = ""
    Public brandsSide1CustomField As String = ""
    Public brandsSide2Field As String = ""
    Public brandsSide2CustomField As String = ""
    Public brandsLocation1FieldName As String = ""
    Public brandsLocation1CustomFieldName As String = ""
    Public brandsLocation2FieldName As String = ""
    Public brandsLocation2CustomFieldName As String = ""


    'MILITARY DISCHARGES FIELDS
    Public militaryInstrumentTypeCode As String = "MID"
    Public militaryDocNumField As String = "InstNum"
    Public militaryImageKeyField As String = "ImageKey"
    Public militaryInstrumentTypeName As String = ""
    Public militarySourceFolder As String = ""
    ''' <summary>
    ''' militaryFileDateField has no As clause, so it is an Object holding the column name
    ''' DateEntered.
    ''' </summary>
    Public militaryFileDateField = "DateEntered"
    Public militaryBookField As String = "Book"
    Public militaryPageField As String = "Page"
    Public militaryVolCertField As String = "Volume"
    Public militaryPagesField As String = ""
    Public militaryDateOfBirthField As String = "DOB"
    Public militaryValidationDateField As String = ""
    Public militaryVeteranFullNameField As String = ""
    Public militaryVeteranLastNameField As String = "LastName"
    Public militaryVeteranFirstNameField As String = "FirstName"
    Public militaryVeteranMiddleNameField As String = "MiddleName"
    Public militarySSNField As String = "SSN"
    Public militaryServiceNumberField As String = "ServiceNumber"
    Public militaryDischargeTypeField As String = "DischargeType"
    ''' <summary>
    ''' Return-to, validation date, fee, comments and full-name settings are empty. The veteran's
    ''' name is read only from the separate last, first and middle columns.
    ''' </summary>
    Public militaryReturnToField As String = ""
    Public militaryReturnAdd1Field As String = ""
    Public militaryReturnAdd2Field As String = ""
    Public militaryReturnAdd3Field As String = ""
    Public militaryReturnCityField As String = ""
    Public militaryReturnStateField As String = ""
    Public militaryReturnZipField As String = ""
    Public militaryReturnDateField As String = ""
    Public militaryFeeField As String = ""
    Public militaryBranchField As String = "MilitaryBranch"
    Public militaryDischargeDateField As String = "DischargeDate"
    Public militaryCommentsField As String = ""


    ''' <summary>
    ''' These three trackers have no As clause, so each is an Object that starts as an empty string.
    ''' As Private module fields they keep their last value for the whole run and are readable only
    ''' inside modMain.
    ''' </summary>
    Private sLastImageFile = ""
    Private sLastDocNum = ""
    Private sLastBusName = ""

    ''' <summary>
    ''' iLastDocID and docRecCount start at 0. Like the counters above, they are Private and keep
    ''' their values for the whole run.
    ''' </summary>
    Private iLastDocID As Integer = 0
    Private docRecCount As Integer = 0

End Module
