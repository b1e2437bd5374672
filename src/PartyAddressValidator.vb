''' <summary>
''' Holds a party's postal address and turns it into a ConversionStorage.Domain.PartyAddress. Each
''' text setter accepts Nothing and stores it, which replaces the empty-string default. A value that
''' is too long throws ArgumentOutOfRangeException instead of being truncated. Validate needs a
''' non-zero party ID from setPartyID.
''' </summary>
Public Class PartyAddressValidator
    Private iPartyID As Integer = 0
    Private sAddress1 As String = ""
    Private sAddress2 As String = ""
    Private sCity As String = ""
    Private sState As String = ""
    Private sZip As String = ""

    Enum Field
        PartyID
        Address1
        Address2
        City
        State
        Zip
    End Enum

    Public Sub setPartyID(ByVal PartyID As Integer)
        ' An Integer equals Nothing only when it is 0, so 0 throws ArgumentNullException.
        If PartyID = Nothing Then Throw New ArgumentNullException() Else iPartyID = PartyID
    End Sub

    Public Sub setAddress1(ByVal Address1 As String)
        ' Address1, Address2 and City allow up to 50 characters. A 51-character value throws and
        ' leaves the previous value in place.
        If Address1 Is Nothing Then
            sAddress1 = Address1
        Else
            If Address1.Length > 50 Then
                Throw New ArgumentOutOfRangeException("Address1", "The Address1 has to be 50 characters or less")
            Else
                sAddress1 = Address1
            End If
        End If
    End Sub

    Public Sub setAddress2(ByVal Address2 As String)
        If Address2 Is Nothing Then
            sAddress2 = Address2
        Else
            If Address2.Length > 50 Then
                Throw New ArgumentOutOfRangeException("Address2", "The Address2 has to be 50 characters or less")
            Else
                sAddress2 = Address2
            End If
        End If
    End Sub

    Public Sub setCity(ByVal City As String)
        If City Is Nothing Then
            sCity = City
        Else
            If City.Length > 50 Then
                Throw New ArgumentOutOfRangeException("City", "The City has to be 50 characters or less")
            Else
                sCity = City
            End If
        End If
    End Sub

    Public Sub setState(ByVal State As String)
        If State Is Nothing Then
            sState = State
        Else
            ' State must be exactly two characters: "TX" is kept, while "Tex" or an empty string
            ' throws.
            If State.Length <> 2 Then
                Throw New ArgumentOutOfRangeException("State", "The State has to be 2 characters")
            Else
                sState = State
            End If
        End If
    End Sub

    Public Sub setZip(ByVal Zip As String)
        If Zip Is Nothing Then
            sZip = Zip
        Else
            ' Allows up to 10 characters, which fits a value such as 12345-6789.
            If Zip.Length > 10 Then
                Throw New ArgumentOutOfRangeException("Zip", "The Zip has to be 10 characters or less")
            Else
                sZip = Zip
            End If
        End If
    End Sub

    Public Function Validate(ByVal docID As Integer, ByVal docNum As String) As ConversionStorage.Domain.PartyAddress
        ' Throws while the party ID is still its default of 0.
        If iPartyID = Nothing Then
            Throw New NullReferenceException("The PartyID cannot be null")
        Else

            Dim s As New ConversionStorage.Domain.PartyAddress

            s.PartyID = iPartyID
            s.Address1 = sAddress1
            s.Address2 = sAddress2
            s.City = sCity
            s.State = sState
            s.Zip = sZip
            Return s
        End If
    End Function

End Class
