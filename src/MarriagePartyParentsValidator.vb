''' <summary>
''' Gathers the data for one parent or guardian of a marriage party through setter calls, then
''' copies it into a ConversionStorage.Domain.MarriagePartyParent in Validate. String setters skip
''' null or empty input and otherwise store what GlobalMethods.CheckStringForLengthError returns for
''' each field's limit, with the log list and template optional here. setPartyID must receive a
''' non-zero ID before Validate, because a PartyID of 0 makes Validate throw.
''' </summary>
Public Class MarriagePartyParentsValidator

    Public Enum Type
        ''' <summary>
        ''' Father is 1, Mother is 2 and Guardian is 3. None is 0, which is the value setType
        ''' rejects.
        ''' </summary>
        Mother = 2
        Father = 1
        Guardian = 3
    End Enum
    Private ParentID As Integer = 0
    Private PartyID As Integer = 0
    Private partyParentType As Integer = 0
    Private FirstName As String = ""
    Private MiddleName As String = ""
    Private LastName As String = ""
    Private FullName As String = ""
    Private MaidenName As String = ""

    Private defaultPOB As Int32 = 0
    ''' <summary>
    ''' POB and State take their starting 0 from defaultPOB and defaultState, which are declared
    ''' just above them so their values are already set when these initializers run.
    ''' </summary>
    Private POB As Integer = defaultPOB
    Private POBText As String = String.Empty
    Private Location As String = ""
    Private Address As String = ""
    Private City As String = ""
    Private defaultState As Int32 = 0
    Private State As Integer = defaultState
    Private Zip As String = ""

    Public Sub setPartyID(iPartyID As Integer)
        ' Nothing compared with an Integer means 0, so a PartyID of 0 throws ArgumentNullException
        ' and any other value, including a negative one, is stored.
        If iPartyID = Nothing Then Throw New ArgumentNullException
        Me.PartyID = iPartyID
    End Sub

    Public Sub setType(type As Type)
        ' A zero enum value throws. Father, Mother and Guardian are stored as 1, 2 and 3.
        If type = Nothing Then Throw New ArgumentNullException
        Me.partyParentType = type
    End Sub

    Public Sub setFirstName(sFirstName As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        ' Parent name parts allow 50 characters, while FullName allows 150 and MaidenName allows
        ' 100. When logs is omitted, Nothing is passed on to CheckStringForLengthError.
        If Not String.IsNullOrEmpty(sFirstName) Then Me.FirstName = GlobalMethods.CheckStringForLengthError(sFirstName, "ParentFirstName", 50, logs, logTemplate)
    End Sub

    Public Sub setMiddleName(sMiddleName As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sMiddleName) Then Me.MiddleName = GlobalMethods.CheckStringForLengthError(sMiddleName, "ParentMiddeName", 50, logs, logTemplate)
    End Sub

    Public Sub setLastName(sLastName As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sLastName) Then Me.LastName = GlobalMethods.CheckStringForLengthError(sLastName, "ParentLastName", 50, logs, logTemplate)
    End Sub

    Public Sub setFullName(sFullName As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sFullName) Then Me.FullName = GlobalMethods.CheckStringForLengthError(sFullName, "ParentFullName", 150, logs, logTemplate)
    End Sub

    Public Sub setMaidenName(sMaidenName As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sMaidenName) Then Me.MaidenName = GlobalMethods.CheckStringForLengthError(sMaidenName, "ParentMaidenName", 100, logs, logTemplate)
    End Sub

    ''' <summary>
    ''' Stores the integer unchanged. The connection and logs are not used, and 0 simply stays 0.
    ''' </summary>
    Public Sub setPOB(iState As Integer, con As SqlClient.SqlConnection, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not IsNothing(iState) Then
            POB = iState
        Else
            POB = Nothing
        End If
    End Sub

    Public Sub setLocation(sLocation As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sLocation) Then Me.Location = GlobalMethods.CheckStringForLengthError(sLocation, "ParentLocation", 50, logs, logTemplate)
    End Sub


    Public Sub setAddress(sAddress As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sAddress) Then Me.Address = GlobalMethods.CheckStringForLengthError(sAddress, "ParentAddress", 150, logs, logTemplate)
    End Sub


    Public Sub setCity(sCity As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sCity) Then Me.City = GlobalMethods.CheckStringForLengthError(sCity, "ParentCity", 50, logs, logTemplate)
    End Sub


    ''' <summary>
    ''' Stores the state code as given, with no lookup on the connection.
    ''' </summary>
    Public Sub setState(iState As Integer, con As SqlClient.SqlConnection, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        If Not IsNothing(iState) Then
            State = iState
        Else
            State = Nothing
        End If
    End Sub

    Public Sub setZip(sZip As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionStorage.Domain.ConversionLog = Nothing)
        ' A parent's zip allows 20 characters, fewer than the party's 50.
        If Not String.IsNullOrEmpty(sZip) Then Me.Zip = GlobalMethods.CheckStringForLengthError(sZip, "ParentZip", 20, logs, logTemplate)
    End Sub

    Public Function Validate() As ConversionStorage.Domain.MarriagePartyParent
        ' A PartyID still at 0, because setPartyID was never called, throws here before any
        ' copying. Otherwise every field is copied as set.
        If Me.PartyID = Nothing Then Throw New NullReferenceException("The PartyID cannot be null")
        Dim parent As New ConversionStorage.Domain.MarriagePartyParent

        parent.PartyID = Me.PartyID
        parent.Type = Me.partyParentType
        parent.FirstName = Me.FirstName
        parent.MiddleName = Me.MiddleName
        parent.LastName = Me.LastName
        parent.FullName = Me.FullName
        parent.MaidenName = Me.MaidenName
        parent.POB = Me.POB
        parent.Location = Me.Location
        parent.Address = Me.Address
        parent.City = Me.City
        parent.State = Me.State
        parent.Zip = Me.Zip

        Return parent
    End Function

End Class
