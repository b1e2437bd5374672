''' <summary>
''' One plain class for each destination row the conversion builds. Each carries only the
''' properties the program sets or reads; the providers in DataController store and load them.
''' Nullable members are the ones that callers leave unset (stored as NULL).
''' </summary>
Namespace Domain

    ''' <summary>A ConversionLog row. EventTime is stamped when the entry is stored.</summary>
    Public Class ConversionLog
        Public Property DocID As Integer
        Public Property DocNumber As String
        ''' <summary>
        ''' ConversionSection and Type hold ConversionSections and EventType member names with
        ''' underscores turned into spaces. For example, EventType.Invalid_Date is stored as
        ''' "Invalid Date", and ConversionSections.SplitImages stays "SplitImages".
        ''' </summary>
        Public Property ConversionSection As String
        Public Property Type As String
        Public Property Comment As String
        Public Property Exception As String
        Public Property InnerException As String
        Public Property OriginalValue As String
        Public Property NewValue As String
    End Class

    ''' <summary>A ConversionKey row: the legacy key (DocumentID) of a converted document.</summary>
    Public Class ConversionKey
        ''' <summary>
        ''' DocID is the destination's Integer key, and DocumentID below is the legacy key as text.
        ''' </summary>
        Public Property DocID As Integer
        Public Property DocumentID As String
        Public Property Department As String
        Public Property AttachmentID As String
    End Class

    ''' <summary>A Documents row. DocID is the key, filled by GetDocument.</summary>
    Public Class Document
        ''' <summary>
        ''' UpdateExistingDocFields copies every writable property of a validated Document onto the
        ''' stored one, except DocID, ReceiptID, CreateDateTime and CreatorID. It matches those
        ''' names exactly and case-sensitively. A property added here is therefore overwritten on
        ''' update unless its name joins that keep list, and renaming one of those four drops it
        ''' from the list with no error.
        ''' </summary>
        Public Property DocID As Integer
        Public Property DocNumber As String
        Public Property DocumentDate As Date?
        Public Property RecordDateTime As Date
        Public Property DepartmentID As Integer
        Public Property CustomerID As Integer
        ''' <summary>
        ''' ReceiptID is on the keep list, so re-converting a stored document leaves its receipt
        ''' link as it was, while DepartmentID and CustomerID take the new values.
        ''' </summary>
        Public Property ReceiptID As Integer
        Public Property ReceivedFrom As String
        Public Property ReturnTo As String
        Public Property ReturnAdd1 As String
        Public Property ReturnAdd2 As String
        Public Property ReturnCity As String
        Public Property ReturnState As String
        Public Property ReturnZip As String
        Public Property DateReturned As Date?
        Public Property Pages As Integer
        Public Property Notes As String
        ''' <summary>
        ''' These three can be Nothing, but a value read through GetDataFieldAsDecimal never is: a
        ''' blank field or text that is no number gives 0, and 0 is what gets stored.
        ''' </summary>
        Public Property Consideration As Decimal?
        Public Property Paid As Decimal?
        Public Property MortgageAmount As Decimal?
        Public Property UCCDesc As String
        Public Property ReleasedBy As String
        Public Property FileNumber As String
        Public Property TitleNumber As String
        Public Property CreateDateTime As Date
        Public Property CreatorID As Integer
        ''' <summary>
        ''' LastModDateTime and LastModID are not on the keep list, so an update replaces them with
        ''' the validated record's values. A source that leaves them unset writes Date.MinValue and
        ''' 0 over the stored ones.
        ''' </summary>
        Public Property LastModDateTime As Date
        Public Property LastModID As Integer
        Public Property ValidatedDate As Date?
        Public Property ExpirationDate As Date?
        Public Property eRecorded As Boolean
    End Class

    ''' <summary>A DocInstruments row, linking a document to its instrument with book and page.</summary>
    Public Class DocumentInstrument
        ''' <summary>
        ''' UpdateExistingDocInstrumentFields keeps DocInstrumentID and DocumentId and copies the
        ''' rest, so InstrumentId, Book, Page and VolCert follow the latest validated values. The
        ''' keep list spells DocumentId with exactly this casing, so a change here would no longer
        ''' match it.
        ''' </summary>
        Public Property DocInstrumentID As Integer
        Public Property DocumentId As Integer
        Public Property InstrumentId As Integer
        Public Property Book As String
        Public Property Page As String
        Public Property VolCert As String
    End Class

    Public Class Instrument
        Public Property Name As String
        Public Property Code As String
    End Class

    Public Class Subdivision
        Public Property Name As String
        Public Property Code As String
        Public Property Description As String
        Public Property CityID As Integer
    End Class

    Public Class Customer
        Public Property Name As String
        Public Property Address1 As String
        Public Property Address2 As String
        Public Property City As String
        Public Property State As String
        Public Property Zip As String
        Public Property Phone As String
        Public Property Fax As String
        Public Property EMail As String
        Public Property Contact As String
        ''' <summary>
        ''' Credit and Debit are plain Booleans, so a customer whose CustomersValidator never got
        ''' setCredit or setDebit is stored with both False.
        ''' </summary>
        Public Property Credit As Boolean
        Public Property Debit As Boolean
        Public Property ExternalID As String
    End Class

    ''' <summary>A grantor (PartyType 1) or grantee (2) of a document.</summary>
    Public Class Party
        ''' <summary>
        ''' DocumentID here is an Integer that reads 0 when unset, unlike the text key that
        ''' ConversionKey keeps under the same name.
        ''' </summary>
        Public Property DocumentID As Integer
        Public Property PartyName As String
        Public Property PartyType As Integer?
        Public Property SortOrder As Integer?
    End Class

    Public Class PartyAddress
        Public Property PartyID As Integer
        Public Property Address1 As String
        Public Property Address2 As String
        Public Property City As String
        Public Property State As String
        Public Property Zip As String
    End Class

    Public Class RelatedDocument
        Public Property DocID As Integer
        Public Property RelatedDocID As Integer
        Public Property RelatedDocNumber As String
        Public Property RelatedBook As String
        Public Property RelatedPage As String
    End Class

    Public Class Legal
        Public Property DocID As Integer
        Public Property AbstractNumber As Integer
        Public Property Block As String
        Public Property CityID As Integer
        Public Property Custom1 As String
        Public Property Custom2 As String
        Public Property Custom3 As String
        Public Property Legal As String
        Public Property LegalCompare As Long
        Public Property LegalSort As Integer
        Public Property Lot As String
        Public Property Notes As String
        ''' <summary>
        ''' Page here is an Integer, while DocumentInstrument.Page and RelatedDocument.RelatedPage
        ''' are text, so a page value carried between them needs converting.
        ''' </summary>
        Public Property Page As Integer
        Public Property Rge As String
        Public Property Sec As String
        Public Property SubdivisionID As Integer
        Public Property SurveyName As String
        Public Property Twp As String
    End Class

    ''' <summary>One page file of a document.</summary>
    Public Class Image
        Public Property ID As Integer
        Public Property DocID As Integer
        Public Property FileName As String
        Public Property PageNumber As Integer
        Public Property RelativePath As String
    End Class

    Public Class Receipt
        Public Property ReceiptNumber As String
        Public Property ReceiptDateTime As Date
        ''' <summary>Not every caller sets it; unset is stored as NULL.</summary>
        Public Property CreateDateTime As Date?
        ''' <summary>
        ''' Unlike CreateDateTime, ReceiptDateTime and Amount cannot be left unset: they read
        ''' Date.MinValue and 0 when no caller sets them.
        ''' </summary>
        Public Property Amount As Decimal
    End Class

    Public Class CustomFieldValue
        Public Property FieldID As Integer
        Public Property DocID As Integer
        ''' <summary>
        ''' FieldValue is text whatever the field holds, so a number or date in a custom field is
        ''' kept in its text form.
        ''' </summary>
        Public Property FieldValue As String
    End Class

    ''' <summary>A birth or death record (RecordType "Birth" or "Death") of a converted document.</summary>
    Public Class BirthAndDeath
        Public Property DocID As Integer
        Public Property RecordType As String
        Public Property LastName As String
        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property Suffix As String
        Public Property FatherName As String
        Public Property MotherName As String
        Public Property Gender As String
        Public Property SSN As String
        ''' <summary>
        ''' BirthDate and DeathDate can each be Nothing, so a record of either kind can leave the
        ''' date it lacks unset.
        ''' </summary>
        Public Property BirthDate As Date?
        Public Property DeathDate As Date?
        Public Property City As String
        Public Property County As String
        Public Property PlaceOfDeath As String
        Public Property Cemetery As String
        Public Property Plot As String
        Public Property Informant As String
    End Class

    ''' <summary>A MarriageLicenses row. ID is LicenseID, filled by GetLicense.</summary>
    Public Class MarriageLicense
        ''' <summary>
        ''' UpdateExistingMarriageLicenseFields keeps ID and DocID. RecordedDocID is not on that
        ''' list, so an update overwrites it, with 0 when the validated license leaves it unset, and
        ''' the Date? fields copy Nothing over stored dates the same way.
        ''' </summary>
        Public Property ID As Integer
        Public Property LicenseNumber As String
        Public Property DocID As Integer
        Public Property RecordedDocID As Integer
        Public Property ApplicationDate As Date?
        Public Property MarriageDate As Date?
        Public Property IssueDate As Date?
        Public Property IssuedBy As Integer
        Public Property IssuedByTitle As String
        Public Property IssuedByCounty As String
        Public Property CeremonyType As String
        Public Property AreApplicantsRelated As Boolean
        Public Property MaritalStatus As String
        Public Property HowRelated As String
        Public Property CeremonyCity As String
        Public Property CeremonyCounty As String
        ''' <summary>
        ''' CeremonyState, ResidenceState and MailToState are Integers, not text as Customer.State
        ''' is, and read 0 when unset.
        ''' </summary>
        Public Property CeremonyState As Integer
        Public Property ReturnedDate As Date?
        Public Property ReturnedBy As Integer
        Public Property ReturnedByTitle As String
        Public Property ResidenceStreet As String
        Public Property ResidenceCity As String
        Public Property ResidenceState As Integer
        Public Property ResidenceZip As String
        Public Property HadCounciling As Boolean
        Public Property MarriageLocation As String
        Public Property RecordedDate As Date?
        Public Property RecordedBy As Integer
        Public Property RecordeByTitle As String
        Public Property FiveDayWaiver As Boolean
        Public Property ThreeDayWaiver As Boolean
        Public Property CeremonyPerformedBy As String
        Public Property MailToStreet As String
        Public Property MailToCity As String
        Public Property MailToState As Integer
        Public Property MailToZip As String
        Public Property IsResident As Boolean
        Public Property MOMSApplicationID As String
        Public Property MasterControlNumber As String
        Public Property ContactEmailAddress As String
        Public Property LastModDateTime As Date
    End Class

    ''' <summary>A MarriageParties row (Type 1 groom, 2 bride). ID is PartyID, filled by GetMarriageParty.</summary>
    Public Class MarriageParty
        ''' <summary>
        ''' UpdateExistingMarriagePartyFields keeps ID and LicenseID, so an update never moves a
        ''' party to another license. LicenseID is nullable here, but in MarriageWitness it is an
        ''' Integer that reads 0 when unset.
        ''' </summary>
        Public Property ID As Integer
        Public Property LicenseID As Integer?
        Public Property Type As Integer?
        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property LastName As String
        Public Property MaidenName As String
        Public Property Suffix As String
        Public Property SSN As String
        Public Property Street As String
        Public Property City As String
        Public Property State As Integer?
        Public Property Zip As String
        Public Property POB As Integer?
        Public Property DOB As Date?
        Public Property MarrigeCount As Integer?
        Public Property DateEnded As Date?
        Public Property Education As Integer?
        Public Property College As Integer?
        Public Property EndReasonID As Integer?
        Public Property RaceID As Integer?
        Public Property ProofTypeID As Integer?
        Public Property BirthPlace As String
        Public Property CourtType As String
        Public Property PreviousMarriageLocation As String
        Public Property ResidenceCounty As String
        Public Property ProofDescription As String
        Public Property BirthName As String
        Public Property AltFirstName As String
        Public Property AltMiddleName As String
        Public Property AltLastName As String
        Public Property HasFelonyConviction As Boolean
        Public Property FelonyLocation As String
        Public Property ApproximateEndDate As String
        Public Property IsFirstMarriage As Boolean
        Public Property PreviousPartner As String
        Public Property Classification As Integer?
        Public Property Gender As Integer?
        Public Property ProofAge As Integer?
        Public Property RelatedToApplicant As Boolean
        Public Property DelinquentSupport As Boolean
        Public Property DivorcedLast30 As Boolean
        Public Property EmailAddress As String
        Public Property Telephone As String
        Public Property BirthCounty As String
        Public Property BirthCity As String
        Public Property EitherMarried As Boolean
        Public Property OtherNotMarried As Boolean
        Public Property VoluntaryContribution As Boolean
    End Class

    ''' <summary>A parent (Type 1 father, 2 mother, 3 guardian) of a marriage party.</summary>
    Public Class MarriagePartyParent
        ''' <summary>
        ''' PartyID, Type, POB and State are plain Integers here, unlike the nullable POB and State
        ''' on MarriageParty, so an unset parent field reads 0. StoreMarriagePartyParents stores the
        ''' parents of its list one by one, in list order.
        ''' </summary>
        Public Property PartyID As Integer
        Public Property Type As Integer
        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property LastName As String
        Public Property FullName As String
        Public Property MaidenName As String
        Public Property POB As Integer
        Public Property Location As String
        Public Property Address As String
        Public Property City As String
        Public Property State As Integer
        Public Property Zip As String
    End Class

    ''' <summary>A witness or officiant of a license. ID is WitnessID, filled by GetMarriageWitness.</summary>
    Public Class MarriageWitness
        ''' <summary>
        ''' UpdateExistingMarriageWitnessFields keeps ID and LicenseID. Every other property, Name
        ''' as well as FirstName and LastName, takes the validated witness's value, including
        ''' Nothing for any that it leaves unset.
        ''' </summary>
        Public Property ID As Integer
        Public Property LicenseID As Integer
        Public Property Type As Integer
        Public Property Name As String
        Public Property FirstName As String
        Public Property LastName As String
        Public Property Title As String
        Public Property CredentialsRecorded As String
        Public Property Street As String
        Public Property City As String
        Public Property State As Integer
        Public Property Zip As String
        Public Property County As String
        Public Property TelephoneNumber As String
    End Class

End Namespace
