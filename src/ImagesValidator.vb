' Gathers one page image's fields and builds an Image from them. Unlike DocumentsValidator it does
' no logging. Instead, setDocID, setFileName, setPageNumber and setRelativePath throw
' ArgumentOutOfRangeException on bad input and keep the old value. Validate returns an Image only
' after those four have stored values, and otherwise returns Nothing.
Imports ConversionStorage.Domain
Public Class ImagesValidator
    Dim iDocID As Integer
    Dim sFileName As String
    Dim iID As Integer
    Dim iPageNumber As Integer
    Dim sRelativePath As String

    Public Sub setDocID(ByVal DocID As Integer)
        If DocID > 0 Then
            iDocID = DocID
        Else
            Throw New ArgumentOutOfRangeException("Images", "DocID must be greater than zero")
        End If
    End Sub
    ''' <summary>
    ''' Null or empty input throws first, so the length check never sees null. Thirty characters
    ''' pass and 31 throw; setRelativePath uses the same rule.
    ''' </summary>
    Public Sub setFileName(ByVal FileName As String)
        If String.IsNullOrEmpty(FileName) Then Throw New ArgumentOutOfRangeException("FileName", "FileName must have a value")
        If FileName.Length > 30 Then
            Throw New ArgumentOutOfRangeException("FileName", "FileName must be 30 characters or fewer")
        End If
        sFileName = FileName
    End Sub
    Public Sub setID(ByVal ID As Integer)
        iID = ID
    End Sub
    Public Sub setPageNumber(ByVal PageNumber As Integer)
        If PageNumber > 0 Then
            iPageNumber = PageNumber
        Else
            Throw New ArgumentOutOfRangeException("PageNumber", "PageNumber must be greater than zero")
        End If
    End Sub
    Public Sub setRelativePath(ByVal RelativePath As String)
        If String.IsNullOrEmpty(RelativePath) Then Throw New ArgumentOutOfRangeException("RelativePath", "RelativePath must have a value")
        If RelativePath.Length > 30 Then
            Throw New ArgumentOutOfRangeException("RelativePath", "RelativePath must be 30 characters or fewer")
        End If
        sRelativePath = RelativePath
    End Sub

    ''' <summary>
    ''' iID is not checked and may be 0 here.
    ''' </summary>
    Public Function Validate() As Image
        If iDocID > 0 AndAlso iPageNumber > 0 AndAlso Not String.IsNullOrEmpty(sFileName) AndAlso Not String.IsNullOrEmpty(sRelativePath) Then
            Dim I As New Image
            I.ID = iID
            I.DocID = iDocID
            I.FileName = sFileName
            I.PageNumber = iPageNumber
            I.RelativePath = sRelativePath
            Return I
        End If
        Return Nothing
    End Function

End Class
