''' <summary>
''' Collects a subdivision's city ID, name, code and description and returns them in a
''' ConversionStorage.Domain.Subdivision. Each text field has a short setter that forwards to a
''' longer overload with logging off, so an overlong value throws. The longer overload instead
''' truncates the value and appends a warning to the caller's log list when logging is requested and
''' both the list and the template are present. Validate performs no checks and always returns a new
''' object, with empty strings and a city ID of 0 for anything never set.
''' </summary>
Public Class SubdivisionsValidator

    Private iCityID As Integer = 0
    Private sSubdivisionName As String = String.Empty
    Private sSubCode As String = String.Empty
    Private sTwp As String = ""
    Private sRge As String = ""
    Private sSec As String = ""
    Private bCondo As Boolean = False
    Private iJurisdictionId As Integer = 0
    Private sDescription As String = String.Empty


    Enum Field
        CityID
        SubdivisionName
        SubCode
        Twp
        Rge
        Sec
        Condo
        JurisdictionID
        Description
    End Enum
    Public Sub setCityID(ByVal CityID As Integer)
        ' Zero is accepted and matches the unset default, and only negative values throw.
        If CityID < 0 Then
            Throw New ArgumentOutOfRangeException("CityID", "CityID cannot be a negative number")
        Else
            iCityID = CityID
        End If
    End Sub

    Public Sub setSubdivisionName(ByVal SubdivisionName As String)
        ' Passing False and Nothing means an overlong name always throws through this overload.
        setSubdivisionName(SubdivisionName, False, Nothing, Nothing)
    End Sub
    Public Sub setSubdivisionName(ByVal SubdivisionName As String, ByVal logMessage As Boolean, ByVal logs As List(Of ConversionStorage.Domain.ConversionLog), ByVal logTemplate As ConversionStorage.Domain.ConversionLog)
        ' A Nothing name fails on .Length before any check.
        If SubdivisionName.Length > 70 Then
            ' All three conditions must hold for truncation. For an 85-character name with logging
            ' on, the first 70 characters are kept and a Warning entry records the original and
            ' truncated values, with DocNumber and ConversionSection copied from the template. The
            ' list is passed ByVal, but because it is a reference type the added entry is visible
            ' to the caller.
            If logMessage And Not logs Is Nothing And Not logTemplate Is Nothing Then
                sSubdivisionName = SubdivisionName.Substring(0, 70)
                logs.Add(New ConversionStorage.Domain.ConversionLog With {.DocNumber = logTemplate.DocNumber, .ConversionSection = logTemplate.ConversionSection, .Type = CStr(ConversionStorage.enumStore.ErrorType.Warning), .Comment = "Truncating Subdivision Name", .Exception = "Subdivision Name value is longer than 70 characters, truncating this value", .OriginalValue = SubdivisionName, .NewValue = sSubdivisionName})
            Else
                Throw New ArgumentException("Subdivision Name value is longer than 70 characters", "SubdivisionName")
            End If
        Else
            sSubdivisionName = SubdivisionName
        End If
    End Sub

    Public Sub setSubdivisionCode(ByVal SubdivisionCode As String)
        setSubdivisionCode(SubdivisionCode, False, Nothing, Nothing)
    End Sub
    Public Sub setSubdivisionCode(ByVal SubdivisionCode As String, ByVal logMessage As Boolean, ByVal logs As List(Of ConversionStorage.Domain.ConversionLog), ByVal logTemplate As ConversionStorage.Domain.ConversionLog)
        ' Follows the same pattern as the name with a 10-character limit. When logging applies, a
        ' 12-character code is cut to its first 10 characters.
        If SubdivisionCode.Length > 10 Then
            If logMessage And Not logs Is Nothing And Not logTemplate Is Nothing Then
                sSubCode = SubdivisionCode.Substring(0, 10)
                logs.Add(New ConversionStorage.Domain.ConversionLog With {.DocNumber = logTemplate.DocNumber, .ConversionSection = logTemplate.ConversionSection, .Type = CStr(ConversionStorage.enumStore.ErrorType.Warning), .Comment = "Truncating Subdivision Code", .Exception = "Subdivision Code value is longer than 10 characters, truncating this value", .OriginalValue = SubdivisionCode, .NewValue = sSubCode})
            Else
                Throw New ArgumentException("Subdivision Code value is longer than 10 characters", "SubdivisionCode")
            End If
        Else
            sSubCode = SubdivisionCode
        End If
    End Sub

    Public Sub setSubdivisionDescription(ByVal SubdivisionDescription As String)
        setSubdivisionDescription(SubdivisionDescription, False, Nothing, Nothing)
    End Sub
    Public Sub setSubdivisionDescription(ByVal SubdivisionDescription As String, ByVal logMessage As Boolean, ByVal logs As List(Of ConversionStorage.Domain.ConversionLog), ByVal logTemplate As ConversionStorage.Domain.ConversionLog)
        If SubdivisionDescription.Length > 50 Then
            If logMessage And Not logs Is Nothing And Not logTemplate Is Nothing Then
                sDescription = SubdivisionDescription.Substring(0, 50)
                logs.Add(New ConversionStorage.Domain.ConversionLog With {.DocNumber = logTemplate.DocNumber, .ConversionSection = logTemplate.ConversionSection, .Type = CStr(ConversionStorage.enumStore.ErrorType.Warning), .Comment = "Truncating Subdivision Description", .Exception = "Subdivision Description value is longer than 50 characters, truncating this value", .OriginalValue = SubdivisionDescription, .NewValue = sDescription})
            Else
                ' Unlike the name and code setters, an overlong description without logging throws
                ' ArgumentOutOfRangeException rather than ArgumentException, which matters to
                ' callers that catch by exception type.
                Throw New ArgumentOutOfRangeException("SubdivisionDescription", "Subdivision Description value is longer than 50 characters")
            End If
        Else
            sDescription = SubdivisionDescription
        End If
    End Sub

    Public Function Validate() As ConversionStorage.Domain.Subdivision
        Dim s As New ConversionStorage.Domain.Subdivision

        s.Name = sSubdivisionName
        s.Code = sSubCode
        s.Description = sDescription
        s.CityID = iCityID
        Return s
    End Function

End Class
