' Collects the values of one marriage license record through separate setter calls, checking and
' cleaning each one, and then Validate copies them all into a new MarriageLicense domain object.
' Most string setters pass their value through GlobalMethods.CheckStringForLengthError with a
' per-field length limit and the caller's log list and template. Date setters accept only dates on
' or after 1/1/1753, and on failure they log, substitute a default or throw. The ceremony state
' can be resolved from a name to an ID through a database connection. All state lives in the
' private fields, which keep their initial defaults until a setter writes them, so every setter
' call must come before Validate.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports ConversionStorage.Domain
Imports ConversionStorage

Public Class MarriageLicensesValidator
    ''' <summary>
    ''' Stays empty unless setLicenseNumber is called; Validate copies whatever is here without
    ''' checking it.
    ''' </summary>
    Dim sLicenseNumber As String = String.Empty
    ''' <summary>
    ''' The Nullable dates stay Nothing when their setter is never called or when it skips a missing
    ''' value, and Validate passes Nothing straight through.
    ''' </summary>
    Dim dtApplicationDate As Nullable(Of Date) = Nothing
    Dim dtMarriageDate As Nullable(Of Date) = Nothing
    ''' <summary>
    ''' Starts at 1, unlike the other person IDs, which start at 0; setIssuedBy always overwrites it
    ''' with the value passed in.
    ''' </summary>
    Dim iIssuedBy As Integer = 1
    Dim sIssuedByTitle As String = String.Empty
    Dim iPrintStats As Integer = Nothing
    ''' <summary>
    ''' Assigning Nothing to an Integer gives 0, so iDocID and the other Integer fields set this way
    ''' start at 0.
    ''' </summary>
    Dim iDocID As Integer = Nothing
    Dim iReceiptID As Integer = Nothing
    Dim sMaritalStatus As String = String.Empty
    Dim sHowRelated As String = String.Empty
    Dim sCeremonyCity As String = String.Empty
    Dim sCeremonyCounty As String = String.Empty
    Dim sIssuedByCounty As String = String.Empty
    Dim iRecordedDocID As Integer = Nothing

    'CeremonyState
    Dim defaultCeremonyState As Integer = 0  'Sets default value - Needs to be changed if it cannot be NULL
    Dim sCeremonyState As String = String.Empty
    ''' <summary>
    ''' Holds the state ID that Validate copies; setCeremonyState writes this field, never
    ''' sCeremonyState, and resets it to the default when the name is blank or no connection is
    ''' given.
    ''' </summary>
    Dim iCeremonyState As Integer = defaultCeremonyState

    Dim dtReturnedDate As Nullable(Of Date) = Nothing
    ''' <summary>
    ''' Stays 0 until setReturnedBy runs, and that setter stores whatever Integer it receives.
    ''' </summary>
    Dim iReturnedBy As Integer = 0
    Dim sReturnedByTitle As String = String.Empty
    Dim sResidenceStreet As String = String.Empty
    Dim sResidenceCity As String = String.Empty

    'ResidenceState
    Dim defaultResidenceState As Integer = 0  'Sets default value - Needs to be changed if it cannot be NULL
    Dim sResidenceState As String = String.Empty
    Dim iResidenceState As Integer = defaultResidenceState

    Dim sResidenceZip As String = String.Empty
    Dim dtIssueDate As Nullable(Of Date) = Nothing
    Dim sMarriageLocation As String = String.Empty
    Dim dtRecordedDate As Nullable(Of Date) = Nothing

    'RecordedBy
    Dim defaultRecordedBy As Integer = 0
    Dim sRecordedBy As String = String.Empty
    Dim iRecordedBy As Integer = defaultRecordedBy

    Dim sRecordedByTitle As String = String.Empty
    Dim sMailToStreet As String = String.Empty
    Dim sMailToCity As String = String.Empty

    'MailToState
    Dim defaultMailToState As Integer = 0
    Dim sMailToState As String = String.Empty
    Dim iMailToState As Integer = defaultMailToState

    Dim sMailToZip As String = String.Empty
    Dim sCeremonyPerformedBy As String = String.Empty

    'MarriageType
    Dim iMarriageType As Integer = 0   'Sets default value - Needs to be changed if it cannot be NULL
    ''' <summary>
    ''' This string, not iMarriageType, is what Validate copies into the license's CeremonyType.
    ''' </summary>
    Dim sMarriageType As String = String.Empty

    ''' <summary>
    ''' Assigning Nothing to a Boolean gives False, so every flag starts False, and Validate reports
    ''' False for any flag whose setter was not called.
    ''' </summary>
    Dim bAreApplicantsRelated As Boolean = Nothing
    Dim bHadCounseling As Boolean = Nothing
    Dim bFiveDayWaiver As Boolean = Nothing
    Dim bThreeDayWaiver As Boolean = Nothing
    Dim bIsResident As Boolean = Nothing
    Dim sMOMSApplicationID As String = String.Empty
    Dim sMasterControlNumber As String = String.Empty
    Dim sContactEmailAddress As String = String.Empty
    ''' <summary>
    ''' Captured once when the validator is created, not when Validate runs, so a validator kept for
    ''' a while stamps that earlier time on the license.
    ''' </summary>
    Dim dtLastModDateTime As Date = Now


    ''' <summary>
    ''' Unlike the logging string setters, this one throws instead of logging. Twenty characters is
    ''' accepted and twenty-one throws. LicenseNumber must not be Nothing, because Length is read
    ''' before any check.
    ''' </summary>
    Public Sub setLicenseNumber(ByVal LicenseNumber As String)
        If (LicenseNumber.Length > 20) Then
            Throw New System.ArgumentOutOfRangeException("LicenseNumber", "LicenseNumber must be 20 characters or fewer")
        Else
            sLicenseNumber = LicenseNumber
        End If

    End Sub

    Public Sub setApplicationDate(ByVal inputAppDate As Nullable(Of Date), ByVal logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        ' For a Nullable date, both tests fail only when there is no value, so a missing date is
        ' skipped with no log entry and the field keeps its earlier value. Any date that is
        ' present goes on to the range check.
        If Not IsNothing(inputAppDate) And Not inputAppDate.Equals(Nothing) Then

            ' IsDate is True for any Nullable that holds a value, so the lower bound does the real
            ' filtering. For example, 12/31/1752 is logged and not stored, while 1/1/1753 passes
            ' because the test is >=.
            If IsDate(inputAppDate) AndAlso inputAppDate >= DateValue("1/1/1753") Then
                dtApplicationDate = inputAppDate
            Else
                ' The rejected value is written to the log, and dtApplicationDate is left as it
                ' was instead of being cleared.
                ConversionLogWriter.logErrorMessages("ApplicationDate", GlobalMethods.EventType.Invalid_Date.ToString().Replace("_", " "), "Invalid ApplicationDate", "ApplicationDate must be must be a valid date and > 1/1/1753, the value will not be set", inputAppDate, , logs, logTemplate)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike setApplicationDate, an out-of-range date is replaced with the caller's defaultDate
    ''' and is still logged. A missing date is skipped, so the field stays Nothing.
    ''' </summary>
    Public Sub setMarriageDate(ByVal inputMarriageDate As Nullable(Of Date), ByVal defaultDate As Date, Optional ByRef logs As List(Of ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        If Not IsNothing(inputMarriageDate) And Not inputMarriageDate.Equals(Nothing) Then
            If IsDate(inputMarriageDate) AndAlso inputMarriageDate >= DateValue("1/1/1753") Then
                dtMarriageDate = inputMarriageDate
            Else
                dtMarriageDate = defaultDate
                ConversionLogWriter.logErrorMessages("MarriageDate", GlobalMethods.EventType.Invalid_Date.ToString().Replace("_", " "), "Invalid MarriageDate", "MarriageDate must be must be a valid date and > 1/1/1753, the value will not be set", inputMarriageDate, , logs, logTemplate)
            End If
        End If

    End Sub

    Public Sub setIssuedBy(ByVal issuedBy As Integer, ByVal conDest As SqlConnection, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        ' issuedBy is an Integer, which is never Nothing, so this test always passes and the value
        ' is stored as given, 0 included.
        If Not IsNothing(issuedBy) Then
            iIssuedBy = issuedBy
        Else
            iIssuedBy = defaultRecordedBy
        End If
    End Sub
    Public Sub setIssuedByTitle(ByVal Title As String, Optional ByRef logs As List(Of ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        ' This setter has no empty-string guard, so an empty or Nothing title is still sent to
        ' CheckStringForLengthError and its result replaces the field. The limit is 100.
        sIssuedByTitle = GlobalMethods.CheckStringForLengthError(Title, "IssuedByTitle", 100, logs, logTemplate)
    End Sub

    Public Sub setIssuedByCounty(ByVal County As String, Optional ByRef logs As List(Of ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        sIssuedByCounty = GlobalMethods.CheckStringForLengthError(County, "IssuedByCounty", 100, logs, logTemplate)
    End Sub


    Public Sub setDocID(ByVal DocID As Integer)
        ' Negative IDs throw, and 0 is accepted, which matches the field's default.
        If (DocID < 0) Then
            Throw New System.ArgumentOutOfRangeException("DocID", "DocID must be greater than or equal to zero")
        Else
            iDocID = DocID
        End If

    End Sub

    Public Sub setRecordedDocID(ByVal iRecDocID As Integer)
        If (iRecDocID < 0) Then
            Throw New System.ArgumentOutOfRangeException("RecordedDocID", "RecordedDocID must be greater than or equal to zero")
        Else
            iRecordedDocID = iRecDocID
        End If

    End Sub

    Public Sub setAreApplicantsRelated(ByVal boolValue As Boolean, Optional ByRef logs As List(Of ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        bAreApplicantsRelated = boolValue

    End Sub

    Public Sub setMaritalStatus(ByVal Status As String, Optional ByRef logs As List(Of ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        ' An empty or Nothing status is skipped with no log entry, so an earlier value or the
        ' empty default remains. Otherwise the value is checked against a limit of 50.
        If Not String.IsNullOrEmpty(Status) Then
            sMaritalStatus = GlobalMethods.CheckStringForLengthError(Status, "Marital Status", 50, logs, logTemplate)
        End If
    End Sub

    Public Sub setHowRelated(ByVal HowRel As String, Optional ByRef logs As List(Of ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(HowRel) Then
            sHowRelated = GlobalMethods.CheckStringForLengthError(HowRel, "HowRelated", 50, logs, logTemplate)
        End If
    End Sub

    Public Sub setCeremonyCity(ByVal City As String, Optional ByRef logs As List(Of ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(City) Then
            sCeremonyCity = GlobalMethods.CheckStringForLengthError(City, "CeremonyCity", 100, logs, logTemplate)
        End If
    End Sub

    Public Sub setCeremonyCounty(ByVal County As String, Optional ByRef logs As List(Of ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(County) Then
            sCeremonyCounty = GlobalMethods.CheckStringForLengthError(County, "CeremonyCounty", 100, logs, logTemplate)
        End If
    End Sub

    Public Sub setCeremonyState(ByVal State As String, ByVal conDest As SqlConnection, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        ' This check uses IsNullOrWhiteSpace, so a value such as "  " falls back to the default
        ' state without reaching the cleaner or the database. The other string setters use
        ' IsNullOrEmpty.
        If String.IsNullOrWhiteSpace(State) Then
            iCeremonyState = defaultCeremonyState
            Return
        End If
        ' With no connection there is no way to look up an ID, so the default is stored instead of
        ' failing.
        If conDest Is Nothing Then
            iCeremonyState = defaultCeremonyState
        Else
            ' The text is cleaned first and then looked up, so GetStateID receives the cleaned
            ' name rather than the raw input, and its result is stored unchanged.
            iCeremonyState = GlobalMethods.GetStateID(conDest, Cleaner.cleanText(State, logs, logTemplate))
        End If
    End Sub

    Public Sub setReturnedDate(ByVal ReturnedDate As Nullable(Of Date), ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        ' As in setApplicationDate, a Nullable with no value is skipped silently.
        If Not IsNothing(ReturnedDate) And Not ReturnedDate.Equals(Nothing) Then
            If IsDate(ReturnedDate) AndAlso ReturnedDate >= DateValue("1/1/1753") Then
                dtReturnedDate = ReturnedDate
            Else
                ' Here an out-of-range date throws instead of logging, so the caller must catch
                ' the exception or the record stops being built at this point.
                Throw New System.ArgumentOutOfRangeException("ReturnDate", "Invalid Return date")

            End If
        End If

    End Sub

    Public Sub setReturnedBy(ByVal ReturnedBy As Integer, ByVal conDest As SqlConnection, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        ' ReturnedBy is an Integer, so this test always passes and the value is stored as given.
        If Not IsNothing(ReturnedBy) Then
            iReturnedBy = ReturnedBy

        End If

    End Sub

    Public Sub setReturnedByTitle(ByVal Title As String, Optional ByRef logs As List(Of ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(Title) Then
            ' The limit here is 150, and the field label is passed to the check exactly as
            ' written.
            sReturnedByTitle = GlobalMethods.CheckStringForLengthError(Title, "ReturnedByTiele", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setResidenceStreet(ByVal Street As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(Street) Then
            sResidenceStreet = GlobalMethods.CheckStringForLengthError(Street, "ResStreet", 250, logs, logTemplate)
        End If
    End Sub

    Public Sub setResidenceCity(ByVal City As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(City) Then
            sResidenceCity = GlobalMethods.CheckStringForLengthError(City, "ResCity", 250, logs, logTemplate)
        End If
    End Sub

    Public Sub setResidenceState(ByVal iState As Integer, ByVal conDest As SqlConnection, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), ByVal logTemplate As ConversionStorage.Domain.ConversionLog)
        ' This takes a state ID the caller has already resolved, unlike setCeremonyState, which
        ' looks one up by name. Because an Integer is never Nothing, the value is always stored.
        If Not IsNothing(iState) Then
            iResidenceState = iState
        Else
            iResidenceState = defaultResidenceState
        End If
    End Sub

    Public Sub setResidenceZip(ByVal Zip As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        ' Zip codes are limited to 20 characters, and empty input leaves the field unchanged.
        If Not String.IsNullOrEmpty(Zip) Then
            sResidenceZip = GlobalMethods.CheckStringForLengthError(Zip, "ResZip", 20, logs, logTemplate)
        End If
    End Sub

    Public Sub setHadCounseling(ByVal boolValue As Boolean)
        bHadCounseling = boolValue

    End Sub

    Public Sub setIssueDate(ByVal IssueDate As Nullable(Of Date), ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        If Not IsNothing(IssueDate) And Not IssueDate.Equals(Nothing) Then
            If IsDate(IssueDate) AndAlso IssueDate >= DateValue("1/1/1753") Then
                dtIssueDate = IssueDate
            Else
                ' Like setReturnedDate, an invalid issue date throws rather than logs, which
                ' aborts the caller's processing unless it is caught.
                Throw New System.ArgumentOutOfRangeException("IssueDate", "Invalid Issue date")

            End If
        End If

    End Sub

    Public Sub setMarriageLocation(ByVal Location As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(Location) Then
            sMarriageLocation = GlobalMethods.CheckStringForLengthError(Location, "MarrLocation", 100, logs, logTemplate)
        End If
    End Sub

    Public Sub setRecordedDate(ByVal RecordedDate As Date, ByRef logsList As List(Of ConversionStorage.Domain.ConversionLog), ByVal logTemplate As ConversionStorage.Domain.ConversionLog)
        ' RecordedDate is a plain Date, so IsNothing is always False here and Equals(Nothing) compares
        ' against Date.MinValue. A date left at its default of 1/1/0001 is skipped with no log
        ' entry. Any other date before 1/1/1753 is logged and leaves RecordedDate unchanged.
        If Not IsNothing(RecordedDate) And Not RecordedDate.Equals(Nothing) Then
            If IsDate(RecordedDate) AndAlso RecordedDate >= DateValue("1/1/1753") Then
                dtRecordedDate = RecordedDate
            Else
                ' Unlike the other date setters, this one logs the date as text through ToString.
                ConversionLogWriter.logErrorMessages("RecordedDate", GlobalMethods.EventType.Invalid_Date.ToString().Replace("_", " "), "Invalid RecordedDate", "RecordedDate is an invalid format or prior to 1/1/1753, document date will not be set", RecordedDate.ToString(), , logsList, logTemplate)
            End If
        End If
    End Sub

    Public Sub setRecordedBy(ByVal RecordedBy As Integer, ByVal conDest As SqlConnection, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), ByVal logTemplate As ConversionStorage.Domain.ConversionLog)
        ' RecordedBy is an Integer, so the Else branch never runs and the given value is always
        ' stored.
        If Not IsNothing(RecordedBy) Then
            iRecordedBy = RecordedBy
        Else
            iRecordedBy = defaultRecordedBy
        End If
    End Sub

    Public Sub setRecordedByTitle(ByVal Title As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(Title) Then
            ' The length limit is 150 characters.
            sRecordedByTitle = GlobalMethods.CheckStringForLengthError(Title, "Title", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setMailToStreet(ByVal Street As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(Street) Then
            sMailToStreet = GlobalMethods.CheckStringForLengthError(Street, "MailToStreet", 250, logs, logTemplate)
        End If
    End Sub

    Public Sub setMailToCity(ByVal City As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(City) Then
            sMailToCity = GlobalMethods.CheckStringForLengthError(City, "MailToCity", 250, logs, logTemplate)
        End If
    End Sub

    Public Sub setMailToState(ByVal iState As Integer, ByVal conDest As SqlConnection, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), ByVal logTemplate As ConversionStorage.Domain.ConversionLog)
        ' The value is stored as given, the same as in setResidenceState.
        If Not IsNothing(iState) Then
            iMailToState = iState
        Else
            iMailToState = defaultMailToState
        End If
    End Sub

    Public Sub setMailToZip(ByVal Zip As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(Zip) Then
            ' As with the residence zip, the limit is 20 characters.
            sMailToZip = GlobalMethods.CheckStringForLengthError(Zip, "MailToZip", 20, logs, logTemplate)
        End If
    End Sub

    Public Sub setCeremonyPerformedBy(ByVal PerformedBy As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(PerformedBy) Then
            ' Officiant names are limited to 150 characters.
            sCeremonyPerformedBy = GlobalMethods.CheckStringForLengthError(PerformedBy, "PerformedBy", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setMarriageType(ByVal Type As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(Type) Then
            ' The limit is 50 characters, and the checked text ends up in CeremonyType through
            ' Validate.
            sMarriageType = GlobalMethods.CheckStringForLengthError(Type, "MarrType", 50, logs, logTemplate)
        End If

    End Sub
    Public Sub setFiveDayWaiver(ByVal boolValue As Boolean)
        bFiveDayWaiver = boolValue
    End Sub

    Public Sub setThreeDayWaiver(ByVal boolValue As Boolean)
        bThreeDayWaiver = boolValue

    End Sub

    Public Sub setIsResident(ByVal boolValue As Boolean)
        bIsResident = boolValue

    End Sub

    Public Sub setMOMSApplicationID(ByVal value As String, Optional ByRef logs As List(Of ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        ' This setter has no empty guard, so Nothing or empty input still goes to the length check
        ' (limit 25) and overwrites any earlier value.
        sMOMSApplicationID = GlobalMethods.CheckStringForLengthError(value, "MOMSApplicantID", 25, logs, logTemplate)
    End Sub

    Public Sub setMasterControlNumber(ByVal value As String, Optional ByRef logs As List(Of ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        ' Not guarded for empty input; the limit is 50.
        sMasterControlNumber = GlobalMethods.CheckStringForLengthError(value, "MasterControlNumber", 50, logs, logTemplate)
    End Sub

    Public Sub setContactEmailAddress(ByVal value As String, Optional ByRef logs As List(Of ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        ' Not guarded for empty input; the limit is 100. Only the length is checked, not the
        ' address format.
        sContactEmailAddress = GlobalMethods.CheckStringForLengthError(value, "ContactEmailAddress", 100, logs, logTemplate)
    End Sub

    ''' <summary>
    ''' Builds a new MarriageLicense from the fields as they stand, with no further checks; all
    ''' checking happened in the setters. The fields are not changed, so calling it twice returns
    ''' two equal but separate objects.
    ''' </summary>
    Public Function Validate() As ConversionStorage.Domain.MarriageLicense
        'create the object to load up 
        Dim marrLicense As New MarriageLicense
        marrLicense.LicenseNumber = sLicenseNumber
        ' DocID and RecordedDocID are 0 when their setters were never called.
        marrLicense.DocID = iDocID
        marrLicense.RecordedDocID = iRecordedDocID
        marrLicense.ApplicationDate = dtApplicationDate
        marrLicense.MarriageDate = dtMarriageDate
        marrLicense.IssuedBy = iIssuedBy
        marrLicense.IssuedByTitle = sIssuedByTitle
        marrLicense.IssuedByCounty = sIssuedByCounty
        ' The marriage type string set by setMarriageType is stored under the license's
        ' CeremonyType.
        marrLicense.CeremonyType = sMarriageType
        marrLicense.AreApplicantsRelated = bAreApplicantsRelated
        marrLicense.MaritalStatus = sMaritalStatus
        marrLicense.HowRelated = sHowRelated
        marrLicense.CeremonyCity = sCeremonyCity
        marrLicense.CeremonyCounty = sCeremonyCounty
        ' State IDs are 0 when they were never set, left blank or could not be looked up.
        marrLicense.CeremonyState = iCeremonyState
        marrLicense.ReturnedDate = dtReturnedDate
        marrLicense.ReturnedBy = iReturnedBy
        marrLicense.ReturnedByTitle = sReturnedByTitle
        marrLicense.ResidenceStreet = sResidenceStreet
        marrLicense.ResidenceCity = sResidenceCity
        marrLicense.ResidenceState = iResidenceState
        marrLicense.ResidenceZip = sResidenceZip
        ' The property name is used exactly as the MarriageLicense type declares it.
        marrLicense.HadCounciling = bHadCounseling
        marrLicense.IssueDate = dtIssueDate
        marrLicense.MarriageLocation = sMarriageLocation
        marrLicense.RecordedDate = dtRecordedDate
        marrLicense.RecordedBy = iRecordedBy
        marrLicense.RecordeByTitle = sRecordedByTitle
        marrLicense.FiveDayWaiver = bFiveDayWaiver
        marrLicense.ThreeDayWaiver = bThreeDayWaiver
        marrLicense.CeremonyPerformedBy = sCeremonyPerformedBy
        marrLicense.MailToStreet = sMailToStreet
        marrLicense.MailToCity = sMailToCity
        marrLicense.MailToState = iMailToState
        marrLicense.MailToZip = sMailToZip
        marrLicense.IsResident = bIsResident
        marrLicense.MOMSApplicationID = sMOMSApplicationID
        marrLicense.MasterControlNumber = sMasterControlNumber
        marrLicense.ContactEmailAddress = sContactEmailAddress
        ' This is the creation time of the validator, as set in the field initializer.
        marrLicense.LastModDateTime = dtLastModDateTime

        Return marrLicense
    End Function

End Class
