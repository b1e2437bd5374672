' Helpers for a data conversion run: they read column values from OleDb, Odbc and SqlClient
' readers, turn text into nullable typed values, split legal description remarks into named parts,
' and record problems as ConversionLog entries. The Parse functions do not throw on bad input.
' They return Nothing, or False for booleans, and append an entry built from the caller's
' logTemplate to the caller's logs list. WriteConversionLog instead stores one entry at once
' through ConversionLogProvider, and FindDocumentsWithoutImages uses it for each document with no
' image row. The reader helpers hand raw values to the Parse functions when a direct cast fails or
' the provider gives text, so reader and parser failures share the same log shape and EventType
' codes.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports ConversionStorage.Domain
Imports ConversionStorage.DataController
Partial Public Module GlobalMethods

    ''' <summary>
    ''' Returns the DocNumber of the document in department dept whose DocNumberPadded comes next
    ''' after paddedNum in the column's sort order. It returns an empty string when no later
    ''' document exists. A null paddedNum is sent as an empty string, so the query then finds the
    ''' department's first document with a non-empty DocNumberPadded. The command runs on the
    ''' caller's open connection and leaves it open.
    ''' </summary>
    Public Function getNextDocNumber(ByVal con As SqlConnection, docNum As String, paddedNum As String, lngth As Integer, dept As Integer) As String
        Dim rDocNum As String
        Dim cmd As New SqlCommand
        cmd.Connection = con

        cmd.CommandText = "SELECT TOP 1 DocNumber FROM Documents WHERE DocNumberPadded > @paddedNum AND DepartmentID = @dept ORDER BY DocNumberPadded"
        cmd.Parameters.AddWithValue("@paddedNum", If(paddedNum, String.Empty))
        cmd.Parameters.AddWithValue("@dept", dept)

        ' ExecuteScalar yields Nothing when no row matches, and concatenating an empty string
        ' turns that into an empty string, so callers never receive Nothing.
        rDocNum = cmd.ExecuteScalar & ""
        cmd.Dispose()

        Return rDocNum
    End Function

    ''' <summary>
    ''' Runs the same query with the same parameter handling as the overload above, so both give the
    ''' same result for the same connection, paddedNum and dept.
    ''' </summary>
    Public Function getNextDocNumber(ByVal con As SqlConnection, docNum As String, paddedNum As String, dept As Integer) As String
        Dim rDocNum As String
        Dim cmd As New SqlCommand
        cmd.Connection = con

        cmd.CommandText = "SELECT TOP 1 DocNumber FROM Documents WHERE DocNumberPadded > @paddedNum AND DepartmentID = @dept ORDER BY DocNumberPadded"
        cmd.Parameters.AddWithValue("@paddedNum", If(paddedNum, String.Empty))
        cmd.Parameters.AddWithValue("@dept", dept)

        rDocNum = cmd.ExecuteScalar & ""
        cmd.Dispose()

        Return rDocNum
    End Function

    ''' <summary>
    ''' Asks the user to confirm, then writes one "No Image Converted" log entry per document that
    ''' has no Images row. The status display is updated after each entry.
    ''' </summary>
    Public Sub FindDocumentsWithoutImages(ByVal con As SqlConnection, ByVal status As Status)

        Dim cmd As New SqlCommand()
        cmd.Connection = con

        Dim errCount As Integer

        Dim dt As New DataTable
        Dim da As New SqlDataAdapter
        Dim dr As SqlDataReader


        ' The LEFT JOIN keeps every document and fills the Images columns with NULL where no image
        ' row matches, so the IS NULL filter leaves only documents without any Images row.
        cmd.CommandText = "SELECT a.[DocID],[DocNumber] FROM Documents a LEFT JOIN Images b ON a.DocID = b.DocID WHERE b.DocID IS NULL"
        da.SelectCommand = cmd
        ' The filled table is used only for the count shown in the prompt and the closing message.
        ' The rows that get logged come from the reader opened below, which runs the same query a
        ' second time.
        da.Fill(dt)

        Dim total As Integer = dt.Rows.Count()

        errCount = 0

        ' The reader is opened before the prompt, so both the Cancel and OK branches close it and
        ' dispose the command. The connection itself stays open for the caller.
        dr = cmd.ExecuteReader
        Dim docId As String
        Dim docNum As String

        ' Cancel writes nothing. OK walks every reader row. Any other result, such as closing the
        ' box, falls through both branches.
        Dim result As DialogResult = MessageBox.Show(String.Format("There are {0} documents without images, now creating an error message for each one.", total), "Find Documents Without Images", MessageBoxButtons.OKCancel)
        If result = DialogResult.Cancel Then
            MessageBox.Show("Cancel pressed, no errors have been created.")
            dr.Close()
            cmd.Dispose()
        ElseIf result = DialogResult.OK Then
            Do While dr.Read

                docId = GetDataField(dr, "DocID")
                docNum = GetDataField(dr, "DocNumber")

                ' docId comes back from GetDataField as text and is converted to
                ' WriteConversionLog's Integer parameter. Each entry is stored immediately, using
                ' EventType.BLAN as the conversion section.
                WriteConversionLog(docId, docNum, String.Empty, String.Empty, "This document does not have a converted image.", String.Empty, "No Image Converted", EventType.BLAN, "No Image Converted")

                errCount = errCount + 1

                status.UpdateStatus(String.Format("Checking Doc {0}({1}) for images ", docNum, docId), False)

            Loop

            dr.Close()
            cmd.Dispose()

            MessageBox.Show(String.Format("Done creating errors for the {0} documents without images.", total), "Find Documents Without Images")

        End If
    End Sub


    ''' <summary>
    ''' Converts any value to text, with Nothing becoming an empty string, and doubles each single
    ''' quote for use inside a quoted SQL literal. For example, O'Brien becomes O''Brien.
    ''' </summary>
    Public Function SqlSafe(o As Object) As String
        Dim result As String = (o & "")
        Return result.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Copies its arguments onto a new ConversionLog and stores it at once. Note the mapping: sec
    ''' goes to ConversionSection, exc to Exception, detail to InnerException, cmt to Comment and
    ''' typ to Type.
    ''' </summary>
    Public Sub WriteConversionLog(ByVal docId As Integer, ByVal docNum As String, ByVal origVal As String, ByVal newVal As String, ByVal exc As String, ByVal detail As String, ByVal cmt As String, ByVal sec As String, ByVal typ As String)
        Dim log As ConversionLog = New ConversionLog() With {
                .DocID = docId,
                .ConversionSection = sec,
                .DocNumber = docNum,
                .Exception = exc,
                .Comment = cmt,
                .InnerException = detail,
                .Type = typ,
                .NewValue = newVal,
                .OriginalValue = origVal
            }

        ConversionLogProvider.StoreConversionLog(log)

    End Sub

#Region " Data Type Parsing "

#Region " Basic Type Parsing "

    ''' <summary>
    ''' Returns Nothing without logging for null, empty or whitespace input. On a parse failure it
    ''' also returns Nothing, but first adds an Invalid_Date entry to logs that carries the source
    ''' text as its original value.
    ''' </summary>
    Public Function ParseDate(sourceText As String, fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog, Optional format As String = "") As Date?

        ParseDate = Nothing
        If Not String.IsNullOrWhiteSpace(sourceText) Then
            Try
                If String.IsNullOrEmpty(format) Then
                    ' With no format, parsing uses the invariant culture, so month-first numeric
                    ' dates and English month names are read the same way on every machine.
                    ParseDate = Date.Parse(sourceText, Globalization.CultureInfo.InvariantCulture)
                Else
                    ' With a format, the text must match that pattern exactly under the installed
                    ' UI culture. With "yyyyMMdd", for instance, anything other than eight digits
                    ' in that order throws and is logged.
                    ParseDate = Date.ParseExact(sourceText, format, Globalization.CultureInfo.InstalledUICulture)
                End If
            Catch ex As Exception
                ' The ArgumentException wraps the parser's exception and names fieldName as the
                ' parameter, so the log entry keeps both the field and the underlying cause.
                Dim iex As New ArgumentException(String.Format("Invalid " & fieldName & " : " & sourceText & " could not be converted to a valid DateTime value."), fieldName, ex)
                logs.Add(ConversionLogWriter.CreateLogEntry(logTemplate, "Invalid " & fieldName, iex, String.Empty, sourceText, EventType.Invalid_Date))
            End Try
        End If

        Return ParseDate

    End Function

    ''' <summary>
    ''' Follows the same steps and logging as ParseDate, including the culture choices.
    ''' GetDataFieldAsDateTime and the OleDb and SqlClient GetDataFieldAsDate fall back to this
    ''' function.
    ''' </summary>
    Public Function ParseDateTime(sourceText As String, fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog, Optional format As String = "") As Date?

        ParseDateTime = Nothing
        If Not String.IsNullOrWhiteSpace(sourceText) Then
            Try
                If String.IsNullOrEmpty(format) Then
                    ParseDateTime = Date.Parse(sourceText, Globalization.CultureInfo.InvariantCulture)
                Else
                    ParseDateTime = Date.ParseExact(sourceText, format, Globalization.CultureInfo.InstalledUICulture)
                End If
            Catch ex As Exception
                Dim iex As New ArgumentException(String.Format("Invalid " & fieldName & " : " & sourceText & " could not be converted to a valid DateTime value."), fieldName, ex)
                logs.Add(ConversionLogWriter.CreateLogEntry(logTemplate, "Invalid " & fieldName, iex, String.Empty, sourceText, EventType.Invalid_Date))
            End Try
        End If

        Return ParseDateTime

    End Function

    ''' <summary>
    ''' Returns Nothing for blank text with no log entry. Unparseable text also returns Nothing,
    ''' after adding an Invalid_Integer entry to logs.
    ''' </summary>
    Public Function ParseInteger(sourceText As String, fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog) As Integer?

        ParseInteger = Nothing
        If String.IsNullOrWhiteSpace(sourceText) Then
            Return ParseInteger
        End If

        Try
            ' Integer.Parse with its default style allows surrounding whitespace and a sign. So "
            ' -42 " gives -42, while "1,000" and "4.0" throw. Values beyond the Int32 range throw
            ' an OverflowException, which the Catch also logs.
            ParseInteger = Integer.Parse(sourceText)
        Catch ex As Exception
            Dim iex As New ArgumentException(String.Format("Invalid " & fieldName & ": " & sourceText & " could not be converted to a valid integer value."), fieldName, ex)
            logs.Add(ConversionLogWriter.CreateLogEntry(logTemplate, "Invalid " & fieldName, iex, String.Empty, sourceText, EventType.Invalid_Integer))
        End Try

        Return ParseInteger

    End Function

    ''' <summary>
    ''' Same contract as ParseInteger, but failures are logged as Invalid_Decimal.
    ''' </summary>
    Public Function ParseDecimal(sourceText As String, fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog) As Decimal?

        ParseDecimal = Nothing
        If String.IsNullOrWhiteSpace(sourceText) Then
            Return ParseDecimal
        End If

        Try
            ' Decimal.Parse uses the current culture's separators and allows thousands grouping
            ' and a decimal point. Under an English culture "1,234.50" gives 1234.50, while a
            ' currency symbol such as "$5" throws.
            ParseDecimal = Decimal.Parse(sourceText)
        Catch ex As Exception
            ' The message and the log's comment say "Invalid Decimal" rather than the field name;
            ' fieldName appears only as the exception's parameter name.
            Dim iex As New ArgumentException(String.Format("Invalid Decimal: " & sourceText & " could not be converted to a valid decimal value."), fieldName, ex)
            logs.Add(ConversionLogWriter.CreateLogEntry(logTemplate, "Invalid Decimal", iex, String.Empty, sourceText, EventType.Invalid_Decimal))
        End Try

        Return ParseDecimal

    End Function

    ''' <summary>
    ''' Maps fixed true and false spellings to a Boolean. When fieldName is empty, sourceText is not
    ''' inspected and the result is False. Unrecognised text is logged as Invalid_Boolean and also
    ''' returns False, so the log entry, not the return value, marks the failure.
    ''' </summary>
    Public Function ParseBoolean(sourceText As String, fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog) As Boolean?

        Dim result As Boolean = False

        If Not String.IsNullOrEmpty(fieldName) Then
            ' Matching is exact and case-sensitive. "Yes" and "1" are true, but "yes" or "t" fall
            ' through to the error branch.
            If sourceText.Equals("T") Or sourceText.Equals("Y") Or sourceText.Equals("True") Or sourceText.Equals("Yes") Or sourceText.Equals("1") Then
                result = True
            ElseIf sourceText.Equals("F") Or sourceText.Equals("N") Or sourceText.Equals("False") Or sourceText.Equals("No") Or sourceText.Equals("0") Then
                result = False
            Else
                Dim iex As New ArgumentException(String.Format("Invalid " & fieldName & ": " & sourceText & " could not be converted to a valid decimal value."), fieldName)
                logs.Add(ConversionLogWriter.CreateLogEntry(logTemplate, "Invalid " & fieldName, iex, String.Empty, sourceText, EventType.Invalid_Boolean))
            End If
        End If

        Return result

    End Function

#End Region

#Region " Legal Remark Parsing "

    ''' <summary>
    ''' Fills each ByRef part from labelled text in legalRemark. Outputs whose keys are absent keep
    ''' the caller's values. For each part, keys are tried in a fixed order and the first one
    ''' present wins; FindField then cuts the value out after that key.
    ''' </summary>
    Public Sub ParseLegalRemark(ByVal legalRemark As String, ByRef subdivision As String, ByRef lot As String, ByRef block As String, ByRef tract As String, ByRef unit As String, ByRef survey As String, ByRef [abstract] As String, ByRef section As String, ByRef township As String, ByRef range As String, ByRef qtrSecData As String, ByRef acres As String)

        Dim searchKey As String = ""
        ' Uppercasing makes key matching case-insensitive, so every extracted value comes back in
        ' upper case.
        Dim localLegalRemark As String = legalRemark.ToUpper()

        searchKey = "SUBDIVISION:"

        If localLegalRemark.Contains(searchKey) Then
            subdivision = FindField(localLegalRemark, searchKey)
        Else
            searchKey = "SUB:"

            If localLegalRemark.Contains(searchKey) Then
                subdivision = FindField(localLegalRemark, searchKey)
            End If
        End If

        searchKey = "LOT:"

        If localLegalRemark.Contains(searchKey) Then
            lot = FindField(localLegalRemark, searchKey)
        Else
            ' The bare "LOT" key is tried only when "LOTS" is absent. A remark such as "LOTS 1-3"
            ' therefore skips to the "L-" check instead of reading "S" as a lot.
            searchKey = "LOT"

            If localLegalRemark.Contains(searchKey) = True And Not localLegalRemark.Contains("LOTS") Then
                lot = FindField(localLegalRemark, searchKey)
            Else
                searchKey = "L-"

                If localLegalRemark.Contains(searchKey) Then
                    lot = FindField(localLegalRemark, searchKey)
                End If
            End If
        End If

        searchKey = "BLOCK:"

        If localLegalRemark.Contains(searchKey) Then
            block = FindField(localLegalRemark, searchKey)
        Else
            ' Block keys go from most to least specific: "BLOCK:", "BLOCK", "BLK:", "BLK-", "BLK",
            ' then "B-". A longer key found earlier stops the shorter ones from matching inside
            ' it.
            searchKey = "BLOCK"

            If localLegalRemark.Contains(searchKey) Then
                block = FindField(localLegalRemark, searchKey)
            Else
                searchKey = "BLK:"

                If localLegalRemark.Contains(searchKey) Then
                    block = FindField(localLegalRemark, searchKey)
                Else
                    searchKey = "BLK-"

                    If localLegalRemark.Contains(searchKey) Then
                        block = FindField(localLegalRemark, searchKey)
                    Else
                        searchKey = "BLK"

                        If localLegalRemark.Contains(searchKey) Then
                            block = FindField(localLegalRemark, searchKey)
                        Else
                            searchKey = "B-"

                            If localLegalRemark.Contains(searchKey) Then
                                block = FindField(localLegalRemark, searchKey)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        searchKey = "ABSTRACT:"

        If localLegalRemark.Contains(searchKey) Then
            [abstract] = FindField(localLegalRemark, searchKey)
        End If

        searchKey = "TRACT:"

        ' "ABSTRACT:" ends in "TRACT:", so tract is read only when "TRACT:" starts the remark or
        ' follows a space. Without this rule an abstract label would also fill tract.
        If localLegalRemark.StartsWith(searchKey) Then
            tract = FindField(localLegalRemark, searchKey)
        Else
            searchKey = " TRACT:"

            If localLegalRemark.Contains(searchKey) Then
                tract = FindField(localLegalRemark, searchKey)
            End If
        End If

        searchKey = "UNIT:"

        If localLegalRemark.Contains(searchKey) Then
            unit = FindField(localLegalRemark, searchKey)
        End If

        searchKey = "SURVEY:"

        If localLegalRemark.Contains(searchKey) Then
            survey = FindField(localLegalRemark, searchKey)
        End If

        searchKey = "TOWNSHIP:"

        If localLegalRemark.Contains(searchKey) Then
            township = FindField(localLegalRemark, searchKey)
        End If

        searchKey = "RANGE:"

        If localLegalRemark.Contains(searchKey) Then
            range = FindField(localLegalRemark, searchKey)
        End If

        ' Only the "SECTION:" key goes through FindField's section branch, which handles quarter
        ' fractions. The "S-" and "SEC " fallbacks use the general rules.
        searchKey = "SECTION:"

        If localLegalRemark.Contains(searchKey) Then
            section = FindField(localLegalRemark, searchKey)
        Else
            searchKey = "S-"

            If localLegalRemark.Contains(searchKey) Then
                section = FindField(localLegalRemark, searchKey)
            Else
                searchKey = "SEC "

                If localLegalRemark.Contains(searchKey) Then
                    section = FindField(localLegalRemark, searchKey)
                End If
            End If
        End If

        searchKey = "ACRES:"

        If localLegalRemark.Contains(searchKey) Then
            acres = FindField(localLegalRemark, searchKey)
        End If

        ' Changes qtrSecData only when it contains a slash. Every slash is removed, and if more
        ' than three characters remain, ampersands are dropped and spaces become commas, with one
        ' pass folding doubled commas. For example, "NE/4 & SW/4" becomes "NE4 & SW4", then "NE4
        ' SW4", then "NE4,,SW4", then "NE4,SW4".
        If qtrSecData.Contains("/") Then
            qtrSecData = qtrSecData.Replace("/", "")

            If qtrSecData.Length > 3 Then
                qtrSecData = qtrSecData.Replace("&", "")
                qtrSecData = qtrSecData.Replace(" ", ",")
                qtrSecData = qtrSecData.Replace(",,", ",")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the value that follows the first occurrence of searchKey in inputString, or an empty
    ''' string when the key is absent. How far the value extends depends on the key, as the three
    ''' branches below show.
    ''' </summary>
    Public Function FindField(ByVal inputString As String, ByVal searchKey As String) As String

        Dim finalResult As String = ""

        If inputString.Contains(searchKey) Then

            finalResult = inputString.Substring((inputString.IndexOf(searchKey)) + searchKey.Length).Trim

            ' This branch handles keys containing "SUB", which are "SUBDIVISION:" and "SUB:" as
            ' ParseLegalRemark passes them. If another label follows, the value runs up to that
            ' label's last word. For example, "SUBDIVISION: OAK HILLS LOT: 5" gives "OAK HILLS
            ' LOT: 5", then "OAK HILLS LOT", then "OAK HILLS". With no later colon, the whole
            ' remainder is kept.
            If searchKey.Contains("SUB") Then
                If finalResult.Contains(":") Then
                    finalResult = finalResult.Substring(0, finalResult.IndexOf(":"))

                    If finalResult.Contains(" ") Then
                        finalResult = finalResult.Substring(0, finalResult.LastIndexOf(" "))
                    End If
                End If
            ElseIf searchKey.Contains("SECTION") = True Then
                If finalResult.Contains(":") Then
                    finalResult = finalResult.Substring(0, finalResult.IndexOf(":"))

                    If finalResult.Contains(" ") Then
                        finalResult = finalResult.Substring(0, finalResult.LastIndexOf(" "))
                    End If
                End If
                If finalResult.Contains("/") Then

                    Dim part As String = finalResult.Substring(finalResult.LastIndexOf("/"))

                    If part.Contains(" ") Then
                        part = part.Substring(part.IndexOf(" ")).Trim
                    End If

                    If part.Contains(" ") Then
                        part = part.Substring(0, part.IndexOf(" "))
                    End If

                    finalResult = part.Trim
                End If
            Else
                ' With a following label, the value ends before that label's word. For example,
                ' key "LOT:" on "LOT: 5 BLOCK: 3" gives "5 BLOCK", then "5".
                If finalResult.Contains(":") Then
                    finalResult = finalResult.Substring(0, finalResult.IndexOf(":"))

                    If finalResult.Contains(" ") Then
                        finalResult = finalResult.Substring(0, finalResult.LastIndexOf(" "))
                    End If
                Else
                    ' With no later label, only the first word is kept. For example, key "LOT" on
                    ' "LOT 12 SEC 4" gives "12".
                    If finalResult.Contains(" ") Then
                        finalResult = finalResult.Substring(0, finalResult.IndexOf(" ")).Trim

                    Else
                        ' A single word is cut at its first comma, so "12,A" gives "12".
                        If finalResult.Contains(",") Then

                            finalResult = finalResult.Substring(0, finalResult.IndexOf(",")).Trim

                        End If
                    End If
                End If
            End If
        End If

        Return finalResult

    End Function

#End Region

#End Region

#Region " Error Reporting "

    ''' <summary>
    ''' Returns value after Cleaner.cleanText, cut to fieldLimit characters with a Truncation entry
    ''' added to logs when needed. Null or empty input returns an empty string with no cleaning and
    ''' no log.
    ''' </summary>
    Function CheckStringForLengthError(value As String, fieldName As String, fieldLimit As Integer, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog) As String

        CheckStringForLengthError = ""
        If Not String.IsNullOrEmpty(value) Then

            CheckStringForLengthError = Cleaner.cleanText(value, logs, logTemplate)

            ' The length test uses the original value, but the truncation applies to the cleaned
            ' text. For example, with a limit of 5, "ABCDEFG" becomes "ABCDE", and the log records
            ' both strings.
            If value.Length > fieldLimit Then
                Try
                    CheckStringForLengthError = CheckStringForLengthError.Substring(0, fieldLimit)
                    ConversionLogWriter.logErrorMessages(fieldName, EventType.Truncation.ToString().Replace("_", " "), "Value Too Long", fieldName & " is longer than " & fieldLimit & " characters, truncating it to " & fieldLimit & " characters", value, CheckStringForLengthError, logs, logTemplate)
                Catch ex As Exception
                    Dim iex As New ArgumentException(String.Format("Value Too Long" & value & " error trying to truncate value.", fieldName), fieldName, ex)
                    logs.Add(ConversionLogWriter.CreateLogEntry(logTemplate, "Value Too Long", iex, String.Empty, value, EventType.Truncation))
                End Try
            End If

        End If

        Return CheckStringForLengthError

    End Function

#End Region

#Region " DataReader Specific Methods "

#Region " OleDb "

    ''' <summary>
    ''' Returns the column as trimmed text, or an empty string for DBNull or an empty field name.
    ''' Unlike the Odbc and SqlClient versions, a whitespace-only name is passed to the reader
    ''' rather than treated as empty.
    ''' </summary>
    Public Function GetDataField(ByVal dataReader As OleDbDataReader, ByVal fieldName As String) As String

        GetDataField = String.Empty
        If Not String.IsNullOrEmpty(fieldName) Then
            If Not IsDBNull(dataReader(fieldName)) Then
                ' Trim converts the column value to a string and strips leading and trailing
                ' spaces. A name that is not in the result set makes the reader's indexer throw.
                GetDataField = Trim(dataReader(fieldName))
            End If
        End If

    End Function

#End Region

#Region " Odbc "

    Public Function GetDataField(ByVal dataReader As OdbcDataReader, ByVal fieldName As String) As String

        GetDataField = String.Empty
        If Not String.IsNullOrWhiteSpace(fieldName) Then
            If Not IsDBNull(dataReader(fieldName)) Then
                GetDataField = Trim(dataReader(fieldName))
            End If
        End If

    End Function

#End Region

#Region " SqlClient "

    Public Function GetDataField(ByVal dataReader As SqlDataReader, ByVal fieldName As String) As String

        GetDataField = String.Empty
        If Not String.IsNullOrWhiteSpace(fieldName) Then
            If Not IsDBNull(dataReader(fieldName)) Then
                GetDataField = Trim(dataReader(fieldName))
            End If
        End If

    End Function

#End Region

#Region " DateTime? "

    ''' <summary>
    ''' Returns Nothing for a blank field name or DBNull. Otherwise the stored value is used
    ''' directly when it converts to a date. When that cast throws, the raw value goes through
    ''' ParseDateTime, which logs any failure.
    ''' </summary>
    Public Function GetDataFieldAsDateTime(ByVal dataReader As OleDbDataReader, ByVal fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog, Optional format As String = "") As Date?

        GetDataFieldAsDateTime = Nothing
        If Not String.IsNullOrWhiteSpace(fieldName) Then
            If Not IsDBNull(dataReader(fieldName)) Then
                Try
                    GetDataFieldAsDateTime = CType(dataReader(fieldName), Date?)
                Catch ex As Exception
                    ' The value is passed to ParseDateTime's String parameter, so a non-string
                    ' value is converted to text before parsing.
                    Dim dateInput As Object = dataReader(fieldName)
                    If String.IsNullOrEmpty(format) Then
                        GetDataFieldAsDateTime = ParseDateTime(dateInput, fieldName, logs, logTemplate)
                    Else
                        GetDataFieldAsDateTime = ParseDateTime(dateInput, fieldName, logs, logTemplate, format)
                    End If
                End Try
            End If
        End If

    End Function

    ''' <summary>
    ''' Behaves exactly like the OleDb GetDataFieldAsDateTime, including its use of ParseDateTime.
    ''' </summary>
    Public Function GetDataFieldAsDate(ByVal dataReader As OleDbDataReader, ByVal fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog, Optional format As String = "") As Date?

        GetDataFieldAsDate = Nothing
        If Not String.IsNullOrWhiteSpace(fieldName) Then
            If Not IsDBNull(dataReader(fieldName)) Then
                Try
                    GetDataFieldAsDate = CType(dataReader(fieldName), Date?)
                Catch ex As Exception
                    Dim dateInput As Object = dataReader(fieldName)
                    If String.IsNullOrEmpty(format) Then
                        GetDataFieldAsDate = ParseDateTime(dateInput, fieldName, logs, logTemplate)
                    Else
                        GetDataFieldAsDate = ParseDateTime(dateInput, fieldName, logs, logTemplate, format)
                    End If
                End Try
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads the Odbc column as text and always parses it, with no direct cast first. A null column
    ''' or empty text returns Nothing without logging.
    ''' </summary>
    Public Function GetDataFieldAsDateTime(ByVal dataReader As OdbcDataReader, ByVal fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog, Optional format As String = "") As Date?

        Dim dateStr As String

        GetDataFieldAsDateTime = Nothing
        If Not String.IsNullOrWhiteSpace(fieldName) Then
            If Not IsDBNull(dataReader(fieldName)) Then
                dateStr = dataReader(fieldName)
                If Not String.IsNullOrEmpty(dateStr) Then
                    If String.IsNullOrEmpty(format) Then
                        GetDataFieldAsDateTime = ParseDateTime(dateStr, fieldName, logs, logTemplate)
                    Else
                        GetDataFieldAsDateTime = ParseDateTime(dateStr, fieldName, logs, logTemplate, format)
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Same checks as the Odbc date-time reader, but parsing goes through ParseDate, which follows
    ''' the same culture and logging rules.
    ''' </summary>
    Public Function GetDataFieldAsDate(ByVal dataReader As OdbcDataReader, ByVal fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog, Optional format As String = "") As Date?

        Dim dateStr As String

        GetDataFieldAsDate = Nothing
        If Not String.IsNullOrWhiteSpace(fieldName) Then
            If Not IsDBNull(dataReader(fieldName)) Then
                dateStr = dataReader(fieldName)
                If Not String.IsNullOrEmpty(dateStr) Then
                    If String.IsNullOrEmpty(format) Then
                        GetDataFieldAsDate = ParseDate(dataReader(fieldName), fieldName, logs, logTemplate)
                    Else
                        GetDataFieldAsDate = ParseDate(dataReader(fieldName), fieldName, logs, logTemplate, format)
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Same cast-then-parse fallback as the OleDb date-time reader.
    ''' </summary>
    Public Function GetDataFieldAsDateTime(ByVal dataReader As SqlDataReader, ByVal fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog, Optional format As String = "") As Date?

        GetDataFieldAsDateTime = Nothing
        If Not String.IsNullOrWhiteSpace(fieldName) Then
            If Not IsDBNull(dataReader(fieldName)) Then
                Try
                    GetDataFieldAsDateTime = CType(dataReader(fieldName), Date?)
                Catch ex As Exception
                    Dim dateInput As Object = dataReader(fieldName)
                    If String.IsNullOrEmpty(format) Then
                        GetDataFieldAsDateTime = ParseDateTime(dateInput, fieldName, logs, logTemplate)
                    Else
                        GetDataFieldAsDateTime = ParseDateTime(dateInput, fieldName, logs, logTemplate, format)
                    End If
                End Try
            End If
        End If

    End Function

#End Region

#Region " Integer? "

    ''' <summary>
    ''' Odbc values are always parsed as text through ParseInteger, so bad values are logged as
    ''' Invalid_Integer and return Nothing.
    ''' </summary>
    Public Function GetDataFieldAsInteger(ByVal dataReader As OdbcDataReader, ByVal fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog) As Integer?

        GetDataFieldAsInteger = Nothing
        If Not String.IsNullOrWhiteSpace(fieldName) Then
            If Not IsDBNull(dataReader(fieldName)) Then
                GetDataFieldAsInteger = ParseInteger(dataReader(fieldName), fieldName, logs, logTemplate)
            End If
        End If

    End Function


    ''' <summary>
    ''' The column is first cast straight to a nullable integer. Only when that cast throws is the
    ''' value parsed as text, with failures logged.
    ''' </summary>
    Public Function GetDataFieldAsInteger(ByVal dataReader As OleDbDataReader, ByVal fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog) As Integer?

        GetDataFieldAsInteger = Nothing
        If Not String.IsNullOrWhiteSpace(fieldName) Then
            If Not IsDBNull(dataReader(fieldName)) Then
                Try
                    GetDataFieldAsInteger = CType(dataReader(fieldName), Integer?)
                Catch ex As Exception
                    GetDataFieldAsInteger = ParseInteger(dataReader(fieldName), fieldName, logs, logTemplate)
                End Try
            End If
        End If

    End Function

#End Region

#End Region

End Module
