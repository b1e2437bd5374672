''' <summary>
''' Builds a ConversionStorage.Domain.Party from a document ID, name, type and sort order supplied
''' through setters. Validate requires a non-zero DocID and leaves type and sort order as Nothing
''' when their setters were not called.
''' </summary>
Public Class PartiesValidator
    Private iDocID As Integer = 0
    Private sPartyName As String = String.Empty
    Private tPartyType As PartyType?
    Private iSortOrder As Integer?

    Public Sub setDocID(ByVal DocID As Integer)
        iDocID = DocID
    End Sub

    Public Sub setPartyName(ByVal PartyName As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), ByVal logTemplate As ConversionStorage.Domain.ConversionLog)
        ' The name passes through Cleaner.cleanText before the 70-character check, and both steps
        ' share the caller's log list and template.
        sPartyName = GlobalMethods.CheckStringForLengthError(Cleaner.cleanText(PartyName, logs, logTemplate), "PartyName", 70, logs, logTemplate)
    End Sub

    Public Sub setPartyType(ByVal PartyType As PartyType)
        tPartyType = PartyType
    End Sub

    Public Sub setSortOrder(ByVal SortOrder As Integer, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), ByVal logTemplate As ConversionStorage.Domain.ConversionLog)
        ' Zero and negative values throw. For example, 0 gives "SortOrder needs to be positive:
        ' 0".
        If SortOrder > 0 Then
            iSortOrder = SortOrder
        Else
            Throw New ArgumentException("SortOrder needs to be positive: " & SortOrder)
        End If
    End Sub

    Public Function Validate() As ConversionStorage.Domain.Party
        If iDocID = 0 Then
            Throw New ArgumentException("DocID needs to be set to a value")
        Else
            Dim party As New ConversionStorage.Domain.Party

            party.DocumentID = iDocID
            party.PartyName = sPartyName
            party.PartyType = tPartyType
            party.SortOrder = iSortOrder

            Return party
        End If
    End Function

    Public Enum PartyType
        Grantor = 1
        Grantee = 2
    End Enum
End Class
