''' <summary>
''' Gathers the link from a document to a related document and returns it as a
''' ConversionStorage.Domain.RelatedDocument. The setters enforce ranges and lengths by throwing
''' ArgumentOutOfRangeException, never by truncating. Validate copies the document ID, related ID,
''' number, book and page. It returns Nothing instead of throwing when no positive document ID was
''' set.
''' </summary>
Public Class RelatedDocsValidator
    Private iRelatedDocID As Integer = 0
    Private iDocID As Integer = 0
    Private iRelationID As Integer = 0
    Private sRelatedDocNumber As String = String.Empty
    Private sRelatedBook As String = String.Empty
    Private sRelatedPage As String = String.Empty
    Private bPartialRelease As Boolean = False
    Private bFullRelease As Boolean = False
    Private bReleased As Boolean = False
    Private iSortOrder As Integer = 0
    Private sRelatedVolCert As String = String.Empty

    Enum Fields
        RelatedDocID
        DocID
        RelationID
        RelatedDocNumber
        RelatedBook
        RelatedPage
        PartialRelease
        FullRelease
        Released
        SortOrder
        RelatedVolCert
    End Enum

    Public Sub setDocID(ByVal docID As Integer)
        ' Only positive IDs are kept, and 0 or below throws, so the default of 0 marks an unset
        ' ID.
        If docID > 0 Then
            iDocID = docID
        Else
            Throw New ArgumentOutOfRangeException("DocID", "DocID must be a positive integer")
        End If
    End Sub
    Public Sub setRelatedDocID(ByVal relDoc As Integer)
        ' Zero is accepted here, unlike in setDocID, and only negative values throw.
        If relDoc < 0 Then
            Throw New ArgumentOutOfRangeException("RelatedDocID", "RelatedDocID cannot be a negative number")
        Else
            iRelatedDocID = relDoc
        End If
    End Sub
    Public Sub setRelatedDocNumber(ByVal RelatedDoc As String, ByVal logMessage As Boolean, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), ByVal logTemplate As ConversionStorage.Domain.ConversionLog)
        ' A Nothing argument fails on .Length, so callers must pass a string. The limit here is
        ' 20, while book allows 30 and page allows 10.
        If RelatedDoc.Length > 20 Then
            Throw New ArgumentOutOfRangeException("RelatedDocNumber", "RelatedDocNumber must be 20 characters or fewer")
        Else
            sRelatedDocNumber = RelatedDoc
        End If
    End Sub
    Public Sub setRelatedBook(ByVal Book As String)
        If Book.Length > 30 Then
            Throw New ArgumentOutOfRangeException("RelatedBook", "RelatedBook must be 30 characters or fewer")
        Else
            sRelatedBook = Book
        End If
    End Sub
    Public Sub setRelatedPage(ByVal Page As String)
        If Page.Length > 10 Then
            Throw New ArgumentOutOfRangeException("RelatedPage", "RelatedPage must be 10 characters or fewer")
        Else
            sRelatedPage = Page
        End If
    End Sub

    Public Function Validate() As ConversionStorage.Domain.RelatedDocument
        ' Returns Nothing when setDocID was never called, so callers must check the result.
        If iDocID > 0 Then
            Dim s As New ConversionStorage.Domain.RelatedDocument
            s.DocID = iDocID
            s.RelatedDocID = iRelatedDocID
            s.RelatedDocNumber = sRelatedDocNumber
            s.RelatedBook = sRelatedBook
            s.RelatedPage = sRelatedPage
            Return s
        Else
            Return Nothing
        End If
    End Function

End Class
