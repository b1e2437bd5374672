' Fills one BirthAndDeath that lives as long as the validator. Each setter passes its value
' through a check and writes the result straight into that object, so the setters can be called in
' any order, and calling one again overwrites the earlier value. Text goes to
' GlobalMethods.CheckStringForLengthError with the column's name and limit, and dates go to
' CheckDate. Both add their entries to the caller's logs list using logTemplate. Validate is
' called last and hands back the filled object.
Imports ConversionStorage.Domain

''' <summary>
''' Gathers one birth or death record of a converted document through setters, as the validators
''' beside it do: text is cleaned and cut to its column's length (both logged), and a date before
''' 1/1/1753 is logged and left unset. Validate returns the BirthAndDeath to store.
''' </summary>
Public Class BirthAndDeathValidator
    ''' <summary>
    ''' Created with the validator and never replaced; every setter writes into this same instance,
    ''' and Validate returns it.
    ''' </summary>
    Private ReadOnly record As New BirthAndDeath

    ''' <summary>
    ''' The only setter with no check and no log: the id is stored as given.
    ''' </summary>
    Public Sub setDocID(ByVal DocID As Integer)
        record.DocID = DocID
    End Sub
    Public Sub setRecordType(ByVal RecordType As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        ' Each text setter names its column and that column's limit for the check: 10 here, as for
        ' Suffix and Gender; 50 for the name parts, City, County and Plot; 100 for the parent
        ' names, PlaceOfDeath, Cemetery and Informant.
        record.RecordType = GlobalMethods.CheckStringForLengthError(RecordType, "RecordType", 10, logs, logTemplate)
    End Sub
    Public Sub setLastName(ByVal LastName As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.LastName = GlobalMethods.CheckStringForLengthError(LastName, "LastName", 50, logs, logTemplate)
    End Sub
    Public Sub setFirstName(ByVal FirstName As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.FirstName = GlobalMethods.CheckStringForLengthError(FirstName, "FirstName", 50, logs, logTemplate)
    End Sub
    Public Sub setMiddleName(ByVal MiddleName As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.MiddleName = GlobalMethods.CheckStringForLengthError(MiddleName, "MiddleName", 50, logs, logTemplate)
    End Sub
    Public Sub setSuffix(ByVal Suffix As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.Suffix = GlobalMethods.CheckStringForLengthError(Suffix, "Suffix", 10, logs, logTemplate)
    End Sub
    Public Sub setFatherName(ByVal FatherName As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.FatherName = GlobalMethods.CheckStringForLengthError(FatherName, "FatherName", 100, logs, logTemplate)
    End Sub
    Public Sub setMotherName(ByVal MotherName As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.MotherName = GlobalMethods.CheckStringForLengthError(MotherName, "MotherName", 100, logs, logTemplate)
    End Sub
    Public Sub setGender(ByVal Gender As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.Gender = GlobalMethods.CheckStringForLengthError(Gender, "Gender", 10, logs, logTemplate)
    End Sub
    Public Sub setCity(ByVal City As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.City = GlobalMethods.CheckStringForLengthError(City, "City", 50, logs, logTemplate)
    End Sub
    Public Sub setCounty(ByVal County As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.County = GlobalMethods.CheckStringForLengthError(County, "County", 50, logs, logTemplate)
    End Sub
    Public Sub setPlaceOfDeath(ByVal PlaceOfDeath As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.PlaceOfDeath = GlobalMethods.CheckStringForLengthError(PlaceOfDeath, "PlaceOfDeath", 100, logs, logTemplate)
    End Sub
    Public Sub setCemetery(ByVal Cemetery As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.Cemetery = GlobalMethods.CheckStringForLengthError(Cemetery, "Cemetery", 100, logs, logTemplate)
    End Sub
    Public Sub setPlot(ByVal Plot As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.Plot = GlobalMethods.CheckStringForLengthError(Plot, "Plot", 50, logs, logTemplate)
    End Sub
    Public Sub setInformant(ByVal Informant As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.Informant = GlobalMethods.CheckStringForLengthError(Informant, "Informant", 100, logs, logTemplate)
    End Sub
    Public Sub setSSN(ByVal SSN As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        ' A limit of 11 characters leaves room for nine digits and two dashes.
        record.SSN = GlobalMethods.CheckStringForLengthError(SSN, "SSN", 11, logs, logTemplate)
    End Sub
    Public Sub setBirthDate(ByVal BirthDate As Date?, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        ' A date the check rejects leaves BirthDate empty rather than raising, and the rejection
        ' shows only in logs.
        record.BirthDate = CheckDate(BirthDate, "BirthDate", logs, logTemplate)
    End Sub
    Public Sub setDeathDate(ByVal DeathDate As Date?, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog)
        record.DeathDate = CheckDate(DeathDate, "DeathDate", logs, logTemplate)
    End Sub

    ''' <summary>
    ''' 1753 is the lower bound of SQL Server's datetime type.
    ''' </summary>
    Private Shared Function CheckDate(ByVal value As Date?, ByVal fieldName As String, ByRef logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog) As Date?
        ' An empty value passes unlogged. The comparison is strict, so 1/1/1753 itself is kept,
        ' while 12/31/1752 is logged and dropped.
        If value.HasValue AndAlso value.Value < DateValue("1/1/1753") Then
            ' The event type text is the enum name with its underscore turned into a space, so
            ' Invalid_Date gives Invalid Date; the rejected date goes in as the original value and
            ' an empty string as the new one.
            ConversionLogWriter.logErrorMessages(fieldName, GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid Date", fieldName & " is prior to 1/1/1753 and will not be set", CStr(value), "", logs, logTemplate)
            Return Nothing
        End If
        Return value
    End Function

    ''' <summary>
    ''' Does no checking of its own, since everything was checked in the setters. The same instance
    ''' is returned each time, so a setter called afterwards also changes an object already handed
    ''' out.
    ''' </summary>
    Public Function Validate() As BirthAndDeath
        Return record
    End Function
End Class
