''' <summary>
''' Collects the fields of one marriage-license witness through setter calls and, in Validate,
''' copies them into a ConversionStorage.Domain.MarriageWitness. The text setters skip null or empty
''' input, so any earlier value stays. Other input goes to GlobalMethods.CheckStringForLengthError
''' with a field label and a length limit, along with the caller's log list and template, and the
''' setter stores whatever that call returns. State is set either as a numeric ID or by name through
''' a database lookup. setLicenseID must receive a non-zero ID before Validate, and at least one of
''' the full name, first name, last name or title must be filled for a witness to be produced.
''' </summary>
Public Class MarriageWitnessesValidator

    ''' <summary>
    ''' Role of the witness. None is the first member and so has the value zero, which
    ''' setWitnessType rejects. Default is bracketed because it is a Visual Basic keyword.
    ''' </summary>
    Enum Type
        None
        Witness
        Bride
        [Default]
        Officiant
    End Enum

    Dim WitnessID As Integer?
    ''' <summary>
    ''' Zero stands for unset: setLicenseID refuses it, and Validate throws while it stays zero.
    ''' </summary>
    Dim LicenseID As Integer = 0
    Dim Name As String = ""
    Dim FirstName As String = ""
    Dim LastName As String = ""
    Dim WitnessType As Type = Type.None
    Dim Title As String = ""
    Dim County As String = ""
    Dim Street As String = ""
    Dim City As String = ""
    Dim defaultState As Integer = 0
    Dim State As Integer = 0
    Dim Zip As String = ""
    Dim Credentials As String = ""
    Dim TelephoneNumber As String = ""

    Public Sub setLicenseID(ByVal iLicenseID As Integer)
        ' Comparing an Integer to Nothing compares it to 0, so an ID of 0 throws
        ' ArgumentNullException and any other value, negatives included, is stored.
        If iLicenseID = Nothing Then Throw New ArgumentNullException() Else LicenseID = iLicenseID
    End Sub

    Public Sub setWitnessType(ByVal type As Type)
        ' Nothing for an enum is its zero value, Type.None, so only Witness, Bride, Default or
        ' Officiant are accepted.
        If type = Nothing Then Throw New ArgumentNullException() Else WitnessType = type
    End Sub

    Public Sub setFirstName(ByVal sFirstName As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sFirstName) Then
            ' First name, last name, full name, title, street and city use a 100-character limit,
            ' county uses 50 and zip uses 20.
            FirstName = GlobalMethods.CheckStringForLengthError(sFirstName, "WitnessFirstName", 100, logs, logTemplate)
        End If
    End Sub

    Public Sub setLastName(ByVal sLastName As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sLastName) Then
            LastName = GlobalMethods.CheckStringForLengthError(sLastName, "WitnessLastName", 100, logs, logTemplate)
        End If
    End Sub

    Public Sub setFullName(ByVal sName As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sName) Then
            Name = GlobalMethods.CheckStringForLengthError(sName, "WitnessName", 100, logs, logTemplate)
        End If
    End Sub

    Public Sub setCounty(ByVal sCounty As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sCounty) Then
            County = GlobalMethods.CheckStringForLengthError(sCounty, "WitnessCounty", 50, logs, logTemplate)
        End If
    End Sub

    Public Sub setTitle(ByVal sTitle As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sTitle) Then
            Title = GlobalMethods.CheckStringForLengthError(sTitle, "WitnessTitle", 100, logs, logTemplate)
        End If
    End Sub

    Public Sub setStreet(ByVal sStreet As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sStreet) Then
            Street = GlobalMethods.CheckStringForLengthError(sStreet, "WitnessStreet", 100, logs, logTemplate)
        End If
    End Sub

    Public Sub setCity(ByVal sCity As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sCity) Then
            City = GlobalMethods.CheckStringForLengthError(sCity, "WitnessCity", 100, logs, logTemplate)
        End If
    End Sub

    Public Sub setState(ByVal iState As Integer, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        ' The given ID is stored as is, zero included, because an Integer boxed for IsNothing is
        ' never Nothing.
        If Not IsNothing(iState) Then
            State = iState
        Else
            State = 0
        End If
    End Sub
    Public Sub setState(ByVal con As SqlClient.SqlConnection, ByVal sState As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sState) Then
            ' Resolves the state name to its ID with GlobalMethods.GetStateID over the caller's
            ' connection. An empty name leaves State unchanged.
            State = GlobalMethods.GetStateID(con, sState)
        End If

    End Sub

    Public Sub setZip(ByVal sZip As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sZip) Then
            Zip = GlobalMethods.CheckStringForLengthError(sZip, "WitnessZip", 20, logs, logTemplate)
        End If
    End Sub

    Public Function Validate() As ConversionStorage.Domain.MarriageWitness
        ' LicenseID = Nothing is true for 0, so a validator whose setLicenseID was never called
        ' throws here.
        If LicenseID = Nothing Then
            Throw New NullReferenceException("The LicenseID cannot be null")
        Else

            ' Any one non-empty name field is enough. With only City and Zip set, for example,
            ' nothing is built and Nothing is returned.
            If Not String.IsNullOrEmpty(Name) Or _
            Not String.IsNullOrEmpty(FirstName) Or _
            Not String.IsNullOrEmpty(LastName) Or _
            Not String.IsNullOrEmpty(Title) Then

                Dim s As New ConversionStorage.Domain.MarriageWitness

                s.LicenseID = LicenseID
                s.Type = WitnessType
                s.FirstName = FirstName
                s.LastName = LastName
                s.Name = Name
                s.CredentialsRecorded = Credentials
                s.Street = Street
                s.City = City
                s.State = State
                s.Zip = Zip
                s.Title = Title
                s.County = County
                s.TelephoneNumber = TelephoneNumber
                Return s
            End If
        End If
        ' Reached only when all four name fields are empty, so callers must handle a Nothing
        ' result.
        Return Nothing
    End Function
End Class
