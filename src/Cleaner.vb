Imports ConversionStorage.Domain

''' <summary>
''' Takes out of source text what the destination cannot store or show: control characters (a tab
''' or line break becomes a space) and blanks at either end. A change beyond the trimming is added
''' to logs, when a list is given, with the value before and after.
''' </summary>
Public NotInheritable Class Cleaner

    Public Shared Function cleanText(ByVal text As String, ByVal logs As List(Of ConversionLog), ByVal logTemplate As ConversionLog) As String
        If String.IsNullOrEmpty(text) Then Return text
        Dim cleaned As String = System.Text.RegularExpressions.Regex.Replace(text, "[\t\r\n]", " ")
        cleaned = System.Text.RegularExpressions.Regex.Replace(cleaned, "[\x00-\x1F\x7F]", "")
        If cleaned.Trim <> text.Trim AndAlso logs IsNot Nothing Then
            ConversionLogWriter.logErrorMessages("", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Text Cleaned", "Characters that cannot be stored were removed", text, cleaned.Trim, logs, logTemplate)
        End If
        Return cleaned.Trim
    End Function

End Class
