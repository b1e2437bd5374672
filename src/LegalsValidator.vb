' Collects the fields of one legal description, applies length and format rules to each text field
' as it is set, then builds a ConversionStorage.Domain.Legal from them. Text setters ignore null
' or empty input, so the field keeps its empty default. Other text is passed to
' GlobalMethods.CheckStringForLengthError with a field label and a maximum length, along with the
' caller's log list and logTemplate, and the returned string is stored. Range and township must
' start with a numeric character, or an error is logged and the value is not stored. setDocID must
' be called with a positive value before Validate, which throws otherwise. setNotes appends
' instead of replacing.
Option Explicit On
Option Strict On
Public Class LegalsValidator

    Private iDocID As Integer = 0
    Private iAbstractNumber As Integer = 0
    Private sBlock As String = String.Empty
    Private iCityID As Integer = 0
    Private sCustom1 As String = String.Empty
    Private sCustom2 As String = String.Empty
    Private sCustom3 As String = String.Empty
    Private sLegal As String = String.Empty
    Private lLegalCompare As Long = 0
    Private iLegalSort As Integer = 0
    Private sLot As String = String.Empty
    Private sNotes As String = String.Empty
    Private iPage As Integer = 0
    Private sRange As String = String.Empty
    Private sSection As String = String.Empty
    Private iSubdivisionID As Integer = 0
    Private sSurveyName As String = String.Empty
    Private sTownship As String = String.Empty

    ''' <summary>
    ''' Rejecting zero and negatives means a stored DocID is always positive. That lets Validate
    ''' treat zero as never set.
    ''' </summary>
    Public Sub setDocID(DocID As Integer)
        If (DocID <= 0) Then
            Throw New ArgumentOutOfRangeException("DocID", "DocID must be greater than zero")
        End If
        iDocID = DocID
    End Sub

    Public Sub setAbstractNumber(AbstractNumber As Integer)
        iAbstractNumber = AbstractNumber
    End Sub

    ''' <summary>
    ''' Empty input leaves any earlier Block in place and logs nothing. The limits used by the text
    ''' setters are: Block 4, each Custom 20, Lot 10, Range and Township 7, Section 2, SurveyName
    ''' 256, Legal 1024.
    ''' </summary>
    Public Sub setBlock(Block As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Block) Then
            sBlock = GlobalMethods.CheckStringForLengthError(Block, "Legal Block", 4, logs, logTemplate)
        End If
    End Sub

    Public Sub setCityID(CityID As Integer)
        iCityID = CityID
    End Sub

    Public Sub setCustom1(Custom1 As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Custom1) Then
            sCustom1 = GlobalMethods.CheckStringForLengthError(Custom1, "Legal Custom1", 20, logs, logTemplate)
        End If
    End Sub

    Public Sub setCustom2(Custom2 As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Custom2) Then
            sCustom2 = GlobalMethods.CheckStringForLengthError(Custom2, "Legal Custom2", 20, logs, logTemplate)
        End If
    End Sub

    Public Sub setCustom3(Custom3 As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Custom3) Then
            sCustom3 = GlobalMethods.CheckStringForLengthError(Custom3, "Legal Custom3", 20, logs, logTemplate)
        End If
    End Sub

    Public Sub setLegal(Legal As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Legal) Then
            sLegal = GlobalMethods.CheckStringForLengthError(Legal, "Legal", 1024, logs, logTemplate)
        End If
    End Sub

    Public Sub setLegalCompare(LegalCompare As Long)
        lLegalCompare = LegalCompare
    End Sub

    Public Sub setLegalSort(LegalSort As Integer)
        iLegalSort = LegalSort
    End Sub

    Public Sub setLot(Lot As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Lot) Then
            sLot = GlobalMethods.CheckStringForLengthError(Lot, "Legal Lot", 10, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' The check is on the stored notes, not the new text. The first call stores Notes as is, and
    ''' later calls add a line break before it. For example, "A" then "B" gives "A", a newline and
    ''' "B". An empty Notes after existing text still adds a line break.
    ''' </summary>
    Public Sub setNotes(Notes As String)
        If Not String.IsNullOrEmpty(sNotes) Then
            sNotes = sNotes & System.Environment.NewLine & Notes
        Else
            sNotes = sNotes & Notes
        End If
    End Sub

    Public Sub setPage(Page As Integer)
        iPage = Page
    End Sub

    Public Sub setRange(Range As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Range) Then
            Dim errorField As String = "Legal Range"

            ' Only the first character is tested. For example, "12W" goes on to the length check.
            ' "W12" is logged as an error, and sRange keeps its earlier value.
            If Not IsNumeric(Range.Substring(0, 1)) Then
                ' The event name has its underscores turned into spaces, so Invalid_Range is
                ' logged as "Invalid Range". The empty argument takes the place of a new value,
                ' since nothing is stored.
                ConversionLogWriter.logErrorMessages(errorField, GlobalMethods.EventType.Invalid_Range.ToString.Replace("_", " "), "Range Must Start with a numeric value", errorField & " must begin with a numeric value", Range, "", logs, logTemplate)
            Else
                sRange = GlobalMethods.CheckStringForLengthError(Range, errorField, 7, logs, logTemplate)
            End If
        End If
    End Sub

    Public Sub setSection(Section As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Section) Then
            ' The length limit is checked before padding, so the result has at most two characters
            ' as long as the check enforces the limit.
            sSection = GlobalMethods.CheckStringForLengthError(Section, "Legal Section", 2, logs, logTemplate)
            ' The test uses the raw input, not the checked result. So only one-character input is
            ' padded, for example "5" becomes "05".
            If Section.Length < 2 Then
                sSection = sSection.PadLeft(2, "0"c)
            End If
        End If
    End Sub

    Public Sub setSubdivisionID(SubdivisionID As Integer)
        iSubdivisionID = SubdivisionID
    End Sub

    Public Sub setSurveyName(SurveyName As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(SurveyName) Then
            sSurveyName = GlobalMethods.CheckStringForLengthError(SurveyName, "Legal SurveyName", 256, logs, logTemplate)
        End If
    End Sub

    Public Sub setTwp(Township As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Township) Then
            Dim errorField As String = "Legal Towhship"

            ' Same rule as setRange. "4N" is checked for length, while "N4" logs Invalid Township
            ' and leaves sTownship as it was.
            If Not IsNumeric(Township.Substring(0, 1)) Then
                ConversionLogWriter.logErrorMessages(errorField, GlobalMethods.EventType.Invalid_Township.ToString.Replace("_", " "), "Township Must Start with a numeric value", errorField & " must begin with a numeric value", Township, "", logs, logTemplate)
            Else
                sTownship = GlobalMethods.CheckStringForLengthError(Township, errorField, 7, logs, logTemplate)
            End If
        End If
    End Sub

    Public Function Validate() As ConversionStorage.Domain.Legal
        ' For an Integer, Nothing is 0, so this is true only when setDocID was never called.
        ' setDocID throws before it can store zero or less.
        If iDocID = Nothing Then
            Throw New ArgumentException("DocID needs to be set!")
        End If
        ' Fields whose setters were never called keep their defaults: empty strings and zeros.
        Dim legal As New ConversionStorage.Domain.Legal
        With legal
            .DocID = iDocID
            .AbstractNumber = iAbstractNumber
            .Block = sBlock
            .CityID = iCityID
            .Custom1 = sCustom1
            .Custom2 = sCustom2
            .Custom3 = sCustom3
            .LegalCompare = lLegalCompare
            .LegalSort = iLegalSort
            .Lot = sLot
            .Notes = sNotes
            .Page = iPage
            .Rge = sRange
            .Sec = sSection
            .SubdivisionID = iSubdivisionID
            .SurveyName = sSurveyName
            .Twp = sTownship
            .Legal = sLegal
        End With
        Return legal
    End Function

End Class
