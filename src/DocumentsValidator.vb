' Collects one document's fields from a conversion source through set methods, checks each value,
' and builds a Document and a DocumentInstrument from the values it kept. Most setters take the
' shared logs list and a logTemplate. On a bad value they write an entry through
' ConversionLogWriter rather than throwing, and setDocNumber is the one setter that throws. Text
' fields pass through GlobalMethods.CheckStringForLengthError with a limit for each field, and
' customer and instrument IDs are looked up over the SqlConnection passed in. All state lives in
' the instance fields, so Validate and ValidateDocInstrument see whatever the setters stored
' before them.
Imports System.Data.SqlClient
Imports ConversionStorage.Domain
Public Class DocumentsValidator
    Dim sDocNumber As String = String.Empty
    Dim iDeptID As Integer = 0
    Dim sDocDate As String = String.Empty
    Dim dtDocDate As Date?
    Dim sRecDate As String = String.Empty
    Dim sRecTime As String = String.Empty
    Dim sRecTimeSuffix As String = String.Empty
    ''' <summary>
    ''' Non-nullable; setRecordingDateTime always assigns it, either the value given or the caller's
    ''' default.
    ''' </summary>
    Dim dtRecordDateTime As DateTime
    Dim iCustID As Integer = 0
    Dim iReceiptID As Integer = 0
    Dim sReceivedFrom As String = String.Empty
    Dim sReturnTo As String = String.Empty
    Dim sReturnAdd1 As String = String.Empty
    Dim sReturnAdd2 As String = String.Empty
    Dim sReturnCity As String = String.Empty
    Dim sReturnState As String = String.Empty
    Dim sReturnZip As String = String.Empty
    Dim dtDateReturned As Date?
    Dim iPages As Integer = 0
    Dim dPaid As Decimal?
    Dim sNotes As String = String.Empty
    Dim dConsideration As Decimal?
    Dim sUCCDesc As String = String.Empty
    Dim sReleasedBy As String = String.Empty
    Dim sFileNumber As String = String.Empty
    Dim bExempt As Boolean = False
    Dim bCharged As Boolean = False
    Dim bERecorded As Boolean = False
    Dim sTitleNumber As String = String.Empty
    ''' <summary>
    ''' Defaults to the moment the validator is constructed. setCreateDateTime keeps this default
    ''' when it is passed a blank or rejected date.
    ''' </summary>
    Dim dtCreateDateTime As Date = Date.Now
    ''' <summary>
    ''' Creator and last-modifier IDs both start at 1 and are copied into the Document unchanged
    ''' unless their setters are called.
    ''' </summary>
    Dim iCreatorID As Integer = 1
    Dim dtLastModDateTime As Date = Date.Now
    Dim iLastModID As Integer = 1
    Dim dtValidatedDate As Date?
    Dim eVendorID As Integer = 0
    Dim NewDeptID As Integer = 0
    Dim dtExpirationDate As Date?
    Dim dMortgageAmount As Decimal?
    Dim sBook As String = String.Empty
    Dim sPage As String = String.Empty
    Dim sVolCert As String = String.Empty
    Dim sInstName As String = String.Empty
    Dim sInstCode As String = String.Empty
    ''' <summary>
    ''' Shared by setInstrumentName and setInstrumentCode, so whichever runs last decides the ID; 0
    ''' is treated as a failed lookup.
    ''' </summary>
    Dim iInst As Integer = 0

    ''' <summary>
    ''' A value of 1 to 20 characters is stored, so "A" passes. A 21-character number raises
    ''' ArgumentOutOfRangeException and leaves the previous number in place.
    ''' </summary>
    Public Sub setDocNumber(ByVal DocNum As String)
        Dim DocnumMax = 20
        If DocNum.Length < 1 Or DocNum.Length > DocnumMax Then Throw New ArgumentOutOfRangeException("DocNumber", "Docnumber must be between 1 and " & DocnumMax & " characters")
        sDocNumber = DocNum
    End Sub
    Public Sub setDepartmentID(ByVal DepartmentID As Integer)
        iDeptID = DepartmentID
    End Sub
    ''' <summary>
    ''' A Date? with no value is skipped without a log entry. A value earlier than 1/1/1753, the
    ''' lowest date the SQL Server datetime type holds, is logged as Invalid Date, and dtDocDate
    ''' keeps its earlier value, which is Nothing by default.
    ''' </summary>
    Public Sub setDocumentDate(ByVal DocumentDate As Date?, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If Not IsNothing(DocumentDate) And CBool(Not (DocumentDate.Equals(Nothing))) Then
            If IsDate(DocumentDate) AndAlso DocumentDate >= DateValue("1/1/1753") Then
                dtDocDate = DocumentDate
            Else
                ConversionLogWriter.logErrorMessages("DocumentDate", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid Date", "DocumentDate is an invalid format or prior to 1/1/1753, document date will not be set", CDate(DocumentDate), "", logs, logTemplate)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always assigns dtRecordDateTime. An unset DateTime (New DateTime, 1/1/0001) goes to the
    ''' outer else and is logged as Blank Rec Date, while a date such as 5/1/1700 is logged as
    ''' Invalid Date. Both cases store defaultDate and record it in the log entry as the replacement
    ''' value.
    ''' </summary>
    Public Sub setRecordingDateTime(ByVal dtRecDate As DateTime, ByVal defaultDate As DateTime, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If Not IsNothing(dtRecDate) And Not (dtRecDate.Equals(New DateTime)) Then
            If IsDate(dtRecDate) AndAlso dtRecDate >= DateValue("1/1/1753") Then
                dtRecordDateTime = dtRecDate
            Else
                dtRecordDateTime = defaultDate
                ConversionLogWriter.logErrorMessages("RecordingDateTime", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid Date", "RecordingDateTime is an invalid date or prior to 1/1/1753, using default date", dtRecDate, defaultDate, logs, logTemplate)
            End If
        Else
            dtRecordDateTime = defaultDate
            ConversionLogWriter.logErrorMessages("RecordingDateTime", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Blank Rec Date", "RecordingDateTime is not set using default date", dtRecDate, defaultDate, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' A null or empty code leaves iCustID unchanged, 0 unless it was set before. Otherwise the
    ''' code is cleaned by Cleaner.cleanText first, so the lookup sees the cleaned text rather than
    ''' the raw input.
    ''' </summary>
    Public Sub setCustomerID(ByVal sCustCode As String, ByVal conDest As SqlConnection, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If Not (String.IsNullOrEmpty(sCustCode)) Then
            sCustCode = Cleaner.cleanText(sCustCode, logs, logTemplate)
            iCustID = GlobalMethods.GetCustomerIDByCode(conDest, sCustCode)
        End If
    End Sub
    Public Sub setReceiptID(ByVal ReceiptID As Integer)
        iReceiptID = ReceiptID
    End Sub
    ''' <summary>
    ''' The stored value is whatever CheckStringForLengthError returns for a 50-character limit. The
    ''' Return fields below use the same pattern, with 50 for name, address and city, 2 for state
    ''' and 10 for zip.
    ''' </summary>
    Public Sub setReceivedFrom(ByVal ReceivedFrom As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sReceivedFrom = GlobalMethods.CheckStringForLengthError(ReceivedFrom, "ReceivedFrom", 50, logs, logTemplate)
    End Sub
    Public Sub setReturnTo(ByVal ReturnTo As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sReturnTo = GlobalMethods.CheckStringForLengthError(ReturnTo, "ReturnTo", 50, logs, logTemplate)
    End Sub
    Public Sub setReturnAdd1(ByVal returnAdd1 As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sReturnAdd1 = GlobalMethods.CheckStringForLengthError(returnAdd1, "ReturnAdd1", 50, logs, logTemplate)
    End Sub
    Public Sub setReturnAdd2(ByVal returnAdd2 As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sReturnAdd2 = GlobalMethods.CheckStringForLengthError(returnAdd2, "ReturnAdd2", 50, logs, logTemplate)
    End Sub
    Public Sub setReturnCity(ByVal returnCity As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sReturnCity = GlobalMethods.CheckStringForLengthError(returnCity, "ReturnCity", 50, logs, logTemplate)
    End Sub
    Public Sub setReturnState(ByVal returnState As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sReturnState = GlobalMethods.CheckStringForLengthError(returnState, "ReturnState", 2, logs, logTemplate)
    End Sub
    Public Sub setReturnZip(ByVal ReturnZip As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sReturnZip = GlobalMethods.CheckStringForLengthError(ReturnZip, "ReturnZip", 10, logs, logTemplate)
    End Sub
    ''' <summary>
    ''' Unlike setDocumentDate, this only skips a missing value. A value before 1/1/1753 is logged,
    ''' and dtDateReturned stays as it was.
    ''' </summary>
    Public Sub setDateReturned(ByVal DateReturned As Date?, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If Not IsNothing(DateReturned) Then
            If IsDate(DateReturned) AndAlso DateReturned >= DateValue("1/1/1753") Then
                dtDateReturned = DateReturned
            Else
                ConversionLogWriter.logErrorMessages("DateReturned", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid Date", "DateReturned is an invalid format or prior to 1/1/1753, document date will not be set", CDate(DateReturned), "", logs, logTemplate)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Zero is accepted. A negative count such as -3 is logged as Invalid Pages, and iPages keeps
    ''' its previous value, 0 by default.
    ''' </summary>
    Public Sub setPages(ByVal iPgs As Integer, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If IsNumeric(iPgs) Then
            If iPgs >= 0 Then
                iPages = iPgs
            Else
                ConversionLogWriter.logErrorMessages("Pages", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Invalid Pages", "Pages must be > 0 value will not be set", iPgs.ToString, "", logs, logTemplate)
            End If
        Else
            ConversionLogWriter.logErrorMessages("Pages", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Invalid Pages", "Pages must be must be a numeric value, the value will not be set", iPgs.ToString, "", logs, logTemplate)
        End If
    End Sub
    ''' <summary>
    ''' Blank or whitespace input is ignored. The first non-blank note is stored cleaned, and each
    ''' later one is appended after Environment.NewLine, so "A" then "B" gives two lines. Notes
    ''' therefore accumulate for the life of the instance.
    ''' </summary>
    Public Sub setNotes(ByVal Notes As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If Not (String.IsNullOrWhiteSpace(Notes)) Then
            If (String.IsNullOrWhiteSpace(sNotes)) Then
                sNotes = Cleaner.cleanText(Notes, logs, logTemplate)
            Else
                sNotes &= Environment.NewLine & Cleaner.cleanText(Notes, logs, logTemplate)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Zero and positive amounts are stored. A negative one is logged, and dConsideration stays
    ''' Nothing unless it was set before. setFilingFee below applies the same rule to dPaid.
    ''' </summary>
    Public Sub setConsideration(ByVal Consideration As Decimal, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If IsNumeric(Consideration) AndAlso Consideration >= 0 Then
            dConsideration = Consideration
        Else
            ConversionLogWriter.logErrorMessages("Consideration", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Invalid Consideration", "Consideration must be must be numeric and > 0, the value will not be set", Consideration, "", logs, logTemplate)
        End If
    End Sub
    Public Sub setFilingFee(ByVal Paid As Decimal, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If IsNumeric(Paid) AndAlso Paid >= 0 Then
            dPaid = Paid
        Else
            ConversionLogWriter.logErrorMessages("FilingFee", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Invalid FilingFee", "FilingFee must be must be numeric and > 0, the value will not be set", Paid, "", logs, logTemplate)
        End If
    End Sub
    ''' <summary>
    ''' Limits in this group are 40 for UCCDesc, 20 for ReleasedBy and FileNumber, and 10 for
    ''' TitleNumber.
    ''' </summary>
    Public Sub setUCCDesc(ByVal UCCDesc As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sUCCDesc = GlobalMethods.CheckStringForLengthError(UCCDesc, "UCCDesc", 40, logs, logTemplate)
    End Sub
    Public Sub setReleasedBy(ByVal ReleasedBy As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sReleasedBy = GlobalMethods.CheckStringForLengthError(ReleasedBy, "ReleasedBy", 20, logs, logTemplate)
    End Sub
    Public Sub setFileNumber(ByVal FileNumber As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sFileNumber = GlobalMethods.CheckStringForLengthError(FileNumber, "FileNumber", 20, logs, logTemplate)
    End Sub
    Public Sub setExempt(ByVal Exempt As Boolean, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        bExempt = Exempt
    End Sub
    Public Sub setCharged(ByVal Charged As Boolean, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        bCharged = Charged
    End Sub
    Public Sub setTitleNumber(ByVal titleNumber As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sTitleNumber = GlobalMethods.CheckStringForLengthError(titleNumber, "TitleNumber", 10, logs, logTemplate)
    End Sub
    ''' <summary>
    ''' An unset DateTime is ignored silently, and the Date.Now taken at construction stays. A date
    ''' before 1/1/1753 is logged and also leaves that default. setLastModDateTime below works the
    ''' same way on its own field.
    ''' </summary>
    Public Sub setCreateDateTime(ByVal CreateDateTime As Date, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If Not IsNothing(CreateDateTime) And Not (CreateDateTime.Equals(New DateTime)) Then
            If IsDate(CreateDateTime) AndAlso CreateDateTime >= DateValue("1/1/1753") Then
                dtCreateDateTime = CreateDateTime
            Else
                ConversionLogWriter.logErrorMessages("CreateDateTime", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid CreateDateTime", "CreateDateTime must be must be a valid date and > 1/1/1753, the value will not be set", CreateDateTime, "", logs, logTemplate)
            End If
        End If
    End Sub
    Public Sub setCreatorID(ByVal CreatorID As Integer)
        iCreatorID = CreatorID
    End Sub
    Public Sub setLastModDateTime(ByVal LastModDateTime As Date, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If Not IsNothing(LastModDateTime) And Not (LastModDateTime.Equals(New DateTime)) Then
            If IsDate(LastModDateTime) AndAlso LastModDateTime >= DateValue("1/1/1753") Then
                dtLastModDateTime = LastModDateTime
            Else
                ConversionLogWriter.logErrorMessages("LastModDateTime", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid LastModDateTime", "LastModDateTime must be must be a valid date and > 1/1/1753, the value will not be set", LastModDateTime, "", logs, logTemplate)
            End If
        End If
    End Sub
    Public Sub setLastModID(ByVal LastModID As Integer, value As String, con As SqlConnection, d As String, ByRef logs As List(Of ConversionLog))
        iLastModID = LastModID
    End Sub
    ''' <summary>
    ''' Same checks as setDocumentDate: a missing value is skipped silently, and a value before
    ''' 1/1/1753 is logged and not stored.
    ''' </summary>
    Public Sub setValidatedDate(ByVal ValidatedDate As Date?, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If Not IsNothing(ValidatedDate) And CBool(Not (ValidatedDate.Equals(Nothing))) Then
            If IsDate(ValidatedDate) AndAlso ValidatedDate >= DateValue("1/1/1753") Then
                dtValidatedDate = ValidatedDate
            Else
                ConversionLogWriter.logErrorMessages("ValidatedDate", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid ValidatedDate", "ValidatedDate must be must be a valid date and > 1/1/1753, the value will not be set", CDate(ValidatedDate), "", logs, logTemplate)
            End If
        End If
    End Sub
    Public Sub seteRecorded(ByVal value As Boolean, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        bERecorded = value
    End Sub
    ''' <summary>
    ''' Follows the setDocumentDate pattern for dtExpirationDate, which stays Nothing unless a date
    ''' on or after 1/1/1753 arrives.
    ''' </summary>
    Public Sub setExpirationDate(ByVal ExpirationDate As Date?, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If Not IsNothing(ExpirationDate) And CBool(Not (ExpirationDate.Equals(Nothing))) Then
            If IsDate(ExpirationDate) AndAlso ExpirationDate >= DateValue("1/1/1753") Then
                dtExpirationDate = ExpirationDate
            Else
                ConversionLogWriter.logErrorMessages("ExpirationDate", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid ExpirationDate", "ExpirationDate must be must be a valid date and > 1/1/1753, the value will not be set", CDate(ExpirationDate), "", logs, logTemplate)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Any Decimal is stored, including negatives; unlike setConsideration, this setter applies no
    ''' lower bound.
    ''' </summary>
    Public Sub setMortgageAmount(ByVal MortgageAmount As Decimal, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If IsNumeric(MortgageAmount) Then
            dMortgageAmount = MortgageAmount
        Else
            ConversionLogWriter.logErrorMessages("MortgageAmount", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Invalid MortgageAmount", "MortgageAmount must be must be numeric, the value will not be set", MortgageAmount, "", logs, logTemplate)
        End If
    End Sub
    ''' <summary>
    ''' sInstName is stored even when the lookup fails. A result of 0 is logged as Unknown
    ''' Instrument with "Unknown (ID: 0)" as the replacement, and that 0 is what
    ''' ValidateDocInstrument later copies.
    ''' </summary>
    Public Sub setInstrumentName(ByVal con As SqlConnection, ByVal InstrumentName As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sInstName = InstrumentName
        iInst = GlobalMethods.GetInstIDByName(con, InstrumentName)
        If iInst = 0 Then
            ConversionLogWriter.logErrorMessages("InstName", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Unknown Instrument", "The given instrument name could not be found in the instrument table", InstrumentName, "Unknown (ID: 0)", logs, logTemplate)
        End If
    End Sub
    ''' <summary>
    ''' Overwrites the iInst set by setInstrumentName, so if both are called the later lookup wins,
    ''' including a 0 from a failed one.
    ''' </summary>
    Public Sub setInstrumentCode(ByVal con As SqlConnection, ByVal InstrumentCode As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sInstCode = InstrumentCode
        iInst = GlobalMethods.GetInstIDByCode(con, InstrumentCode)
        If iInst = 0 Then
            ConversionLogWriter.logErrorMessages("InstCode", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Unknown Instrument", "The given instrument code could not be found in the instrument table", InstrumentCode, "Unknown (ID: 0)", logs, logTemplate)
        End If
    End Sub
    ''' <summary>
    ''' Book, page and volume feed only ValidateDocInstrument, with limits of 30, 10 and 10
    ''' characters.
    ''' </summary>
    Public Sub setBook(ByVal Book As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sBook = GlobalMethods.CheckStringForLengthError(Book, "Book", 30, logs, logTemplate)
    End Sub
    Public Sub setPage(ByVal Page As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sPage = GlobalMethods.CheckStringForLengthError(Page, "Page", 10, logs, logTemplate)
    End Sub
    Public Sub setVolume(ByVal Vol As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        sVolCert = GlobalMethods.CheckStringForLengthError(Vol, "Volume", 10, logs, logTemplate)
    End Sub

    ''' <summary>
    ''' Returns Nothing when no document number has been stored, so callers must check the result.
    ''' Otherwise it copies the current field values into a new Document. Fields whose setters were
    ''' never called, or whose setters rejected their input, carry their defaults, for example
    ''' Nothing for DocumentDate or 0 for CustomerID.
    ''' </summary>
    Public Function Validate(ByRef logs As List(Of ConversionLog)) As Document
        If Not String.IsNullOrEmpty(sDocNumber) AndAlso Not IsNothing(dtRecordDateTime) Then
            Dim v As New Document
            v.DocNumber = sDocNumber
            v.DocumentDate = dtDocDate
            v.RecordDateTime = dtRecordDateTime
            v.DepartmentID = iDeptID
            v.CustomerID = iCustID
            v.ReceivedFrom = sReceivedFrom
            v.ReturnTo = sReturnTo
            v.ReturnAdd1 = sReturnAdd1
            v.ReturnAdd2 = sReturnAdd2
            v.ReturnCity = sReturnCity
            v.ReturnState = sReturnState
            v.ReturnZip = sReturnZip
            v.DateReturned = dtDateReturned
            v.Pages = iPages
            v.Notes = sNotes
            v.Consideration = dConsideration
            v.UCCDesc = sUCCDesc
            v.ReleasedBy = sReleasedBy
            v.FileNumber = sFileNumber
            v.TitleNumber = sTitleNumber
            v.CreateDateTime = dtCreateDateTime
            v.CreatorID = iCreatorID
            v.LastModDateTime = dtLastModDateTime
            v.LastModID = iLastModID
            v.ValidatedDate = dtValidatedDate
            v.Paid = dPaid
            v.ExpirationDate = dtExpirationDate
            v.MortgageAmount = dMortgageAmount
            v.eRecorded = bERecorded
            Return v
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' docID becomes the DocumentId of the link row. A result is always returned, even when iInst is 0
    ''' or book, page and volume were never set.
    ''' </summary>
    Public Function ValidateDocInstrument(ByVal docID As Integer) As DocumentInstrument
        Dim docInstrument As New DocumentInstrument
        docInstrument.DocumentId = docID
        docInstrument.InstrumentId = iInst
        docInstrument.Book = sBook
        docInstrument.Page = sPage
        docInstrument.VolCert = sVolCert
        Return (docInstrument)
    End Function
End Class
