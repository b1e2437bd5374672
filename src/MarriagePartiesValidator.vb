''' <summary>
''' Gathers the data for one party on a marriage license through a series of setter calls and then
''' turns it into a ConversionStorage.Domain.MarriageParty in Validate. Each setter checks or
''' normalizes its input and writes one private field. Empty or zero input usually leaves the
''' earlier value alone, so repeated calls keep the last meaningful value. String setters send the
''' caller's log list and log template to GlobalMethods.CheckStringForLengthError, so length
''' problems are recorded in the caller's logs rather than thrown. Validate only copies the fields
''' onto the result, so it must be called after all the setters that should count.
''' </summary>
Public Class MarriagePartiesValidator

    Public Enum Type
        Bride = 2
        Groom = 1
    End Enum

    ''' <summary>
    ''' Most fields start at 0 or an empty string, so a party built without calling a setter still
    ''' reaches Validate with those defaults. PartyType, DOB, DateEnded and Education have no
    ''' initializer and stay Nothing until set.
    ''' </summary>
    Private LicenseID As Integer? = 0
    Private PartyType As Integer?
    Private FirstName As String = ""
    Private MiddleName As String = ""
    Private LastName As String = ""
    Private MaidenName As String = ""
    ''' <summary>
    ''' After setSSN runs, this field holds the encrypted text, not the raw digits.
    ''' </summary>
    Private SSN As String = ""
    Private Street As String = ""
    Private City As String = ""
    Private State As Integer? = 0
    Private Zip As String = ""
    Private POB As Integer? = 0
    Private POBText As String = String.Empty
    Private DOB As Date?
    Private DateEnded As Date?
    Private Education As Integer?
    Private ProofTypeID As Integer? = 0
    Private College As Integer? = 0
    Private Birthplace As String = ""
    Private CourtType As String = ""
    Private EndReasonID As Integer? = 0
    Private PrevMarriageLocation As String = ""
    Private ProofDescription As String = ""
    Private BirthName As String = ""
    Private ResidenceCounty As String = ""
    Private RaceID As Integer? = 0
    Private MarriageCount As Integer? = 0
    Private AltFirstName As String = ""
    Private AltMiddleName As String = ""
    Private AltLastName As String = ""
    Private HasFelonyConviction As Boolean = False
    Private FelonyLocation As String = ""
    Private ApproximateEndDate As String = ""
    Private Suffix As String = ""
    Private isFirstMarriage As Boolean = False
    Private previousPartner As String = String.Empty
    Private classification As Integer? = 0
    Private gender As Integer? = 0
    Private proofAge As Integer? = 0
    Private relatedToApplicant As Boolean = False
    Private delinquentSupport As Boolean = False
    Private divorcedLast30 As Boolean = False
    Private emailAddress As String = String.Empty
    Private telephone As String = String.Empty
    Private birthCounty As String = String.Empty
    Private birthCity As String = String.Empty
    Private eitherMarried As Boolean = False
    Private otherNotMarried As Boolean = False
    Private voluntaryContribution As Boolean = False

    ''' <summary>
    ''' A value of 0 falls into the first, empty branch and leaves LicenseID at its default 0. A
    ''' negative value throws ArgumentOutOfRangeException. A positive value replaces the current ID.
    ''' </summary>
    Public Sub setLicenseID(iLicenseID As Integer)
        If iLicenseID = 0 Then
        ElseIf Not IsNothing(iLicenseID) Then
            If iLicenseID <= 0 Then Throw New ArgumentOutOfRangeException("LicenseID", "LicensedID must be a positive number")
            Me.LicenseID = iLicenseID
        Else
            Throw New ArgumentNullException
        End If
    End Sub

    Public Sub setType(type As Type)
        ' Comparing an enum with Nothing compares it with 0, so only an undefined zero value
        ' throws. Groom (1) and Bride (2) pass and are stored as their integer values.
        If type = Nothing Then Throw New ArgumentNullException
        Me.PartyType = type
    End Sub

    Public Sub setFirstName(sFirstName As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        ' This shape repeats in every string setter. Null or empty input is skipped, keeping the
        ' earlier value. Anything else is stored as whatever CheckStringForLengthError returns for
        ' the given limit, here 250, with its errors going into logs.
        If Not String.IsNullOrEmpty(sFirstName) Then
            Me.FirstName = GlobalMethods.CheckStringForLengthError(sFirstName, "FirstName", 250, logs, logTemplate)
        End If
    End Sub

    Public Sub setMiddleName(sMiddleName As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sMiddleName) Then
            Me.MiddleName = GlobalMethods.CheckStringForLengthError(sMiddleName, "MiddleName", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setLastName(sLastName As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sLastName) Then
            Me.LastName = GlobalMethods.CheckStringForLengthError(sLastName, "LastName", 250, logs, logTemplate)
        End If
    End Sub

    Public Sub setMaidenName(sMaidenName As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sMaidenName) Then
            Me.MaidenName = GlobalMethods.CheckStringForLengthError(sMaidenName, "MaidenName", 250, logs, logTemplate)
        End If
    End Sub

    Public Sub setSSN(sSSN As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sSSN) Then
            ' Hyphens are removed before the length check and before encryption. For example,
            ' "123-45-6789" becomes the 9-character "123456789", and that is what gets checked
            ' against the limit of 50 and then encrypted.
            sSSN = sSSN.Replace("-", "")
            Me.SSN = GlobalMethods.CheckStringForLengthError(sSSN, "SSN", 50, logs, logTemplate)
            Dim oSecurity As New DocuProSecUtil.Security
            ' Encryption happens only after the length check, and only when something other than
            ' whitespace is left, so a whitespace-only result is stored unencrypted as returned.
            If Not String.IsNullOrWhiteSpace(Me.SSN) Then Me.SSN = oSecurity.Encrypt(Me.SSN, "ENCRYPTION_KEY")
        End If
    End Sub

    Public Sub setStreet(sStreet As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sStreet) Then
            Me.Street = GlobalMethods.CheckStringForLengthError(sStreet, "Street", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setCity(sCity As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sCity) Then
            Me.City = GlobalMethods.CheckStringForLengthError(sCity, "City", 150, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' Stores the numeric state code as given. The connection and log arguments are not used here.
    ''' </summary>
    Public Sub setState(iState As Integer, con As SqlClient.SqlConnection, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not IsNothing(iState) Then
            Me.State = iState
        End If
    End Sub

    Public Sub setZip(sZip As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sZip) Then
            Me.Zip = GlobalMethods.CheckStringForLengthError(sZip, "Zip", 50, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' Stores an already-resolved place-of-birth code unchanged. The string overload below is for
    ''' callers that hold text instead.
    ''' </summary>
    Public Sub setPOB(iPOB As Integer, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not IsNothing(iPOB) Then
            Me.POB = iPOB
        Else
            Me.POB = Nothing
        End If

    End Sub

    Public Sub setPOB(sPOB As String, con As SqlClient.SqlConnection, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        ' The text is first passed through Cleaner.cleanText, which also receives the logs, and is
        ' then resolved to a code by GlobalMethods.GetStateAbbrev over the open connection. Unlike
        ' the string setters, this always overwrites POB with the lookup's result, even for empty
        ' text.
        Me.POB = GlobalMethods.GetStateAbbrev(con, Cleaner.cleanText(sPOB, logs, logTemplate))
    End Sub

    Public Sub setDOB(dDOB As Date?)
        ' A Nothing date leaves any DOB set earlier in place.
        If Not IsNothing(dDOB) Then Me.DOB = dDOB
    End Sub

    Public Sub setMarriageCount(iMarriageCount As Integer)
        ' Integer compared with Nothing means compared with 0, so a count of 0 is ignored and the
        ' field keeps its previous value, which starts at 0.
        If iMarriageCount = Nothing Then
        Else
            Me.MarriageCount = iMarriageCount
        End If
    End Sub

    Public Sub setDateEnded(dDateEnded As Date?)
        If Not IsNothing(dDateEnded) Then
            ' Dates before 1/1/1753, the lowest value SQL Server's datetime type accepts, throw
            ' instead of being stored. For example, 12/31/1752 throws, while 1/1/1753 is kept. A
            ' Nothing argument skips the check and keeps the earlier value.
            If IsDate(dDateEnded) AndAlso dDateEnded >= DateValue("1/1/1753") Then
                Me.DateEnded = dDateEnded
            Else
                Throw New ArgumentOutOfRangeException("DateEnded", "Invalid marriage end date")
            End If
        End If
    End Sub

    Public Sub setEducation(iEducation As Integer)
        ' Zero means "not given" for Education, College, EndReasonID and RaceID. Education has no
        ' default, so a party whose Education was never set to non-zero reaches Validate with
        ' Nothing, while the other three reach it with 0.
        If iEducation <> 0 Then
            Me.Education = iEducation
        End If
    End Sub

    Public Sub setCollege(iCollege As Integer)
        If iCollege <> 0 Then
            Me.College = iCollege
        End If
    End Sub

    Public Sub setEndReasonID(iEndReasonID As Integer)
        If iEndReasonID <> 0 Then
            Me.EndReasonID = iEndReasonID
        End If
    End Sub

    Public Sub setEndReasonID(sEndReasonID As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        ' The string is parsed by GlobalMethods.ParseInteger, which logs parse problems under
        ' "EndReasonID". The result then goes through the Integer overload, so a parsed 0 is
        ' ignored like any other zero.
        setEndReasonID(GlobalMethods.ParseInteger(sEndReasonID, "EndReasonID", logs, logTemplate))
    End Sub

    Public Sub setRaceID(iRaceID As Integer)
        If iRaceID <> 0 Then
            Me.RaceID = iRaceID
        End If
    End Sub

    Public Sub setProofTypeID(iProofTypeID As Integer, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        ' The two tests together mean "greater than zero". For example, 3 is stored, 0 leaves the
        ' field unchanged, and -1 reaches the throw below.
        If iProofTypeID <> 0 AndAlso iProofTypeID >= 0 Then
            Me.ProofTypeID = iProofTypeID
        ElseIf iProofTypeID < 0 Then
            Throw New ArgumentOutOfRangeException("ProofTypeID", "ProofTypeID cannot be negative")
        End If
    End Sub

    Public Sub setBirthplace(sBirthplace As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sBirthplace) Then
            Me.Birthplace = GlobalMethods.CheckStringForLengthError(sBirthplace, "Birthplace", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setCourtType(sCourtType As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sCourtType) Then
            Me.CourtType = GlobalMethods.CheckStringForLengthError(sCourtType, "CourtType", 50, logs, logTemplate)
        End If
    End Sub

    Public Sub setPrevMarriageLocation(sPrevMarriageLocation As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sPrevMarriageLocation) Then
            Me.PrevMarriageLocation = GlobalMethods.CheckStringForLengthError(sPrevMarriageLocation, "PrevMarriageLocation", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setResidenceCounty(sCounty As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sCounty) Then
            ' The log label "ResCounty" differs from the field name. Search the logs for that
            ' label, not for ResidenceCounty.
            Me.ResidenceCounty = GlobalMethods.CheckStringForLengthError(sCounty, "ResCounty", 100, logs, logTemplate)
        End If
    End Sub

    Public Sub setProofDescription(sProofDescription As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sProofDescription) Then
            Me.ProofDescription = GlobalMethods.CheckStringForLengthError(sProofDescription, "ProofDescription", 250, logs, logTemplate)
        End If
    End Sub

    Public Sub setBirthName(sBirthName As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sBirthName) Then
            Me.BirthName = GlobalMethods.CheckStringForLengthError(sBirthName, "BirthName", 50, logs, logTemplate)
        End If
    End Sub

    Public Sub setAltFirstName(sAltFirstName As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sAltFirstName) Then
            Me.AltFirstName = GlobalMethods.CheckStringForLengthError(sAltFirstName, "AltFirstName", 250, logs, logTemplate)
        End If
    End Sub

    Public Sub setAltMiddleName(sAltMiddleName As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sAltMiddleName) Then
            Me.AltMiddleName = GlobalMethods.CheckStringForLengthError(sAltMiddleName, "AltMiddleName", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setAltLastName(sAltLastName As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sAltLastName) Then
            Me.AltLastName = GlobalMethods.CheckStringForLengthError(sAltLastName, "AltLastName", 150, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' Flags can only be switched on. Passing False never clears a True set earlier, so once a flag
    ''' is raised for this instance it stays raised. The same holds for each Boolean setter below.
    ''' </summary>
    Public Sub setHasFelonyConviction(bHasFelonyConviction As Boolean)
        If bHasFelonyConviction = True Then Me.HasFelonyConviction = True
    End Sub

    Public Sub setFelonyLocation(sFelonyLocation As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sFelonyLocation) Then
            Me.FelonyLocation = GlobalMethods.CheckStringForLengthError(sFelonyLocation, "FelonyLocation", 250, logs, logTemplate)
        End If
    End Sub

    Public Sub setApproximateEndDate(sApproximateEndDate As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sApproximateEndDate) Then
            ' The approximate end date is kept as free text under the label "ApproxEndDate", with
            ' no date parsing, unlike setDateEnded.
            Me.ApproximateEndDate = GlobalMethods.CheckStringForLengthError(sApproximateEndDate, "ApproxEndDate", 50, logs, logTemplate)
        End If
    End Sub

    Public Sub setSuffix(sSuffix As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(sSuffix) Then
            ' Suffix has the tightest limit of the string fields, 25 characters.
            Me.Suffix = GlobalMethods.CheckStringForLengthError(sSuffix, "Suffix", 25, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' The logs and template are accepted for a uniform call shape but are not used by this or the
    ''' other Boolean setters.
    ''' </summary>
    Public Sub setIsFirstMarriage(value As Boolean, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If value Then Me.isFirstMarriage = True
    End Sub

    Public Sub setOtherNotMarried(value As Boolean, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If value Then Me.otherNotMarried = True
    End Sub

    Public Sub setVoluntaryContribution(value As Boolean, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If value Then Me.voluntaryContribution = True
    End Sub

    Public Sub setEitherMarried(value As Boolean, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If value Then Me.eitherMarried = True
    End Sub

    Public Sub setRelatedToApplicant(value As Boolean, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If value Then Me.relatedToApplicant = True
    End Sub

    Public Sub setDelinquentSupport(value As Boolean, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If value Then Me.delinquentSupport = True
    End Sub

    Public Sub setDivorcedLast30(value As Boolean, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If value Then Me.divorcedLast30 = True
    End Sub

    Public Sub setBirthCounty(county As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(county) Then
            ' The log labels from here on contain spaces ("Birth County", "Birth City", "Email
            ' Address", "Telephone Number", "Previous Partner"), unlike the earlier labels.
            Me.birthCounty = GlobalMethods.CheckStringForLengthError(county, "Birth County", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setBirthCity(city As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(city) Then
            Me.birthCity = GlobalMethods.CheckStringForLengthError(city, "Birth City", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setEmailAddress(email As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(email) Then
            Me.emailAddress = GlobalMethods.CheckStringForLengthError(email, "Email Address", 100, logs, logTemplate)
        End If
    End Sub

    Public Sub setTelephoneNumber(phone As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(phone) Then
            ' A telephone number is allowed 20 characters, so punctuated or extended numbers count
            ' every character toward that limit.
            Me.telephone = GlobalMethods.CheckStringForLengthError(phone, "Telephone Number", 20, logs, logTemplate)
        End If
    End Sub

    Public Sub setPreviousPartner(partner As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(partner) Then
            Me.previousPartner = GlobalMethods.CheckStringForLengthError(partner, "Previous Partner", 250, logs, logTemplate)
        End If
    End Sub

    Public Sub setGender(type As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(type) Then
            ' Only the first character matters after upper-casing. "female" and "F" give 2, "10"
            ' gives 2 because it starts with "1", and "M", "male" or "0" give 1. Empty input
            ' leaves gender at 0.
            If type.ToUpper.StartsWith("F") Or type.ToUpper().StartsWith("1") Then
                Me.gender = 2
            Else
                Me.gender = 1
            End If
        End If
    End Sub

    Public Sub setClassification(num As Integer, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not IsNothing(num) Then
            ' Classification and proofAge store whatever integer arrives, including 0 and
            ' negatives, with no range check.
            Me.classification = num
        End If
    End Sub

    Public Sub setProofAge(num As Integer, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not IsNothing(num) Then
            Me.proofAge = num
        End If
    End Sub


    Public Function Validate() As ConversionStorage.Domain.MarriageParty
        ' No value checks run here; all checking happened in the setters. The method only copies
        ' the current field values, so calling it twice without setters in between yields two
        ' objects with equal content.
        If IsNothing(Me.LicenseID) Then Throw New NullReferenceException("The LicenseID cannot be null")
        Dim party As New ConversionStorage.Domain.MarriageParty
        party.LicenseID = Me.LicenseID
        ' If setType was never called, Type is copied as Nothing.
        party.Type = Me.PartyType
        party.FirstName = Me.FirstName
        party.MiddleName = Me.MiddleName
        party.LastName = Me.LastName
        party.MaidenName = Me.MaidenName
        ' The copied SSN is the encrypted form produced by setSSN, or an empty string if no usable
        ' SSN was set.
        party.SSN = Me.SSN
        party.Street = Me.Street
        party.City = Me.City
        party.State = Me.State
        party.Zip = Me.Zip
        party.POB = Me.POB
        party.DOB = Me.DOB
        ' The destination property is spelled MarrigeCount on MarriageParty, so the name differs
        ' from this field's.
        party.MarrigeCount = Me.MarriageCount
        party.DateEnded = Me.DateEnded
        party.Education = Me.Education
        party.College = Me.College
        party.EndReasonID = Me.EndReasonID
        party.RaceID = Me.RaceID
        party.ProofTypeID = Me.ProofTypeID
        party.BirthPlace = Me.Birthplace
        party.CourtType = Me.CourtType
        party.PreviousMarriageLocation = Me.PrevMarriageLocation
        party.ResidenceCounty = Me.ResidenceCounty
        party.ProofDescription = Me.ProofDescription
        party.BirthName = Me.BirthName
        party.AltFirstName = Me.AltFirstName
        party.AltMiddleName = Me.AltMiddleName
        party.AltLastName = Me.AltLastName
        party.HasFelonyConviction = Me.HasFelonyConviction
        party.FelonyLocation = Me.FelonyLocation
        party.ApproximateEndDate = Me.ApproximateEndDate
        party.IsFirstMarriage = Me.isFirstMarriage
        party.PreviousPartner = Me.previousPartner
        party.Classification = Me.classification
        party.Gender = Me.gender
        party.ProofAge = Me.proofAge
        party.RelatedToApplicant = Me.relatedToApplicant
        party.DelinquentSupport = Me.delinquentSupport
        party.DivorcedLast30 = Me.divorcedLast30
        party.EmailAddress = Me.emailAddress
        party.Telephone = Me.telephone
        party.BirthCounty = Me.birthCounty
        party.BirthCity = Me.birthCity
        party.EitherMarried = Me.eitherMarried
        party.OtherNotMarried = Me.otherNotMarried
        party.VoluntaryContribution = Me.voluntaryContribution
        party.Suffix = Me.Suffix


        ' The instance is not reset, so later setter calls followed by another Validate build on
        ' the same accumulated state.
        Return party
    End Function


End Class
