' Shared helpers that run one SQL statement each against a SqlConnection the caller supplies and
' must already have open, plus string parsers that normalize typed or packed dates, times and
' quarter codes such as NE. Lookups build their SQL by concatenation, passing text values through
' SqlSafe, and read a single scalar, so a missing row and a NULL column come back the same way: 0
' for numeric results and an empty string for text. The update subs change the Documents and
' DocInstruments rows that match a DocID. The date helpers are not tied to the database.
Imports System.Data.SqlClient
Public Module GlobalMethods

    ''' <summary>
    ''' Returns the PartyID of the party with PartyType 2 at the given SortOrder on a document, or 0
    ''' when there is none.
    ''' </summary>
    Public Function GetPartyID(con As SqlConnection, doc As Integer, sort As Integer) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT PartyID FROM Parties WHERE DocID = " & doc & _
                        " AND SortOrder = " & sort & " AND PartyType = 2"
        cmd.CommandText = qry
        ' ExecuteScalar gives Nothing for no row and DBNull for a NULL value; concatenating with
        ' "" turns both into "", which Val reads as 0, so 0 is the not-found result here and in
        ' the other numeric lookups.
        Dim ret As Integer = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' Turns a full state name into its abbreviation; input of two characters or fewer is returned
    ''' unchanged without a query, and null or empty input gives "".
    ''' </summary>
    Public Function GetStateCode(con As SqlConnection, inputState As String) As String
        Dim retval As String = ""
        Dim cmd As New SqlCommand
        cmd.Connection = con
        If Not String.IsNullOrEmpty(inputState) Then
            If inputState.Length > 2 Then
                Dim qry As String = "SELECT [Abbreviation] FROM States WHERE [Name] = '" & SqlSafe(inputState) & "'"
                cmd.CommandText = qry
                retval = cmd.ExecuteScalar & ""
            End If
            ' A name with no match in States falls back to the caller's own text instead of "".
            If String.IsNullOrEmpty(retval) Then retval = inputState
        End If

        Return retval
    End Function

    ''' <summary>
    ''' Accepts either "state" or "state/country" and returns the matching StateID, or 0 when null
    ''' or empty input or no lookup matches.
    ''' </summary>
    Public Function GetStateID(con As SqlConnection, stateCountry As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim ret As Integer
        If Not String.IsNullOrEmpty(stateCountry) Then
            Dim qry As String = ""
            Dim state As String = ""
            Dim country As String = ""
            If stateCountry.Contains("/") Then
                ' Only the first two pieces are used, so "A/B/C" looks up A and then B.
                Dim parts() As String = stateCountry.Split("/"c)
                state = parts(0)
                country = parts(1)
            Else
                state = stateCountry
            End If
            ' A two-character value is matched against Abbreviation and anything longer against
            ' Name; the same rule is applied to the country part below.
            If state.Length = 2 Then
                qry = "SELECT StateID FROM States WHERE [Abbreviation] = '" & SqlSafe(state) & "'"
            Else
                qry = "SELECT StateID FROM States WHERE [Name] = '" & SqlSafe(state) & "'"
            End If
            cmd.CommandText = qry
            ret = Val(cmd.ExecuteScalar & "")
            ' The country part is tried only when the state part found nothing, since States holds
            ' both kinds of entry in this lookup.
            If ret = 0 Then
                If country.Length = 2 Then
                    qry = "SELECT StateID FROM States WHERE [Abbreviation] = '" & SqlSafe(country) & "'"
                Else
                    qry = "SELECT StateID FROM States WHERE [Name] = '" & SqlSafe(country) & "'"
                End If
            End If
            cmd.CommandText = qry
            ' When the first lookup succeeded, qry still holds the state query, so this second run
            ' returns the same StateID.
            ret = Val(cmd.ExecuteScalar & "")
        End If

        cmd.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' Maps marriage proof text to its ProofTypeID, giving 0 when the text is not in
    ''' MarriageProofTypes; the race and end-reason lookups below follow the same pattern.
    ''' </summary>
    Public Function GetProofTypeID(con As SqlConnection, proof As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT ProofTypeID FROM MarriageProofTypes WHERE [Proof] = '" & SqlSafe(proof) & "'"
        cmd.CommandText = qry
        Dim ret As Integer = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
        Return ret
    End Function

    Public Function GetRaceID(con As SqlConnection, race As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT RaceID FROM MarriageRaces WHERE [Race] = '" & SqlSafe(race) & "'"
        cmd.CommandText = qry
        Dim ret As Integer = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
        Return ret
    End Function

    Public Function GetEndReasonID(con As SqlConnection, status As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT ReasonID FROM MarriageEndReasons WHERE [Reason] = '" & SqlSafe(status) & "'"
        cmd.CommandText = qry
        Dim ret As Integer = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' The DocNumberFormat text for a department, or "" when the DeptID is unknown or the column is
    ''' NULL.
    ''' </summary>
    Public Function GetDocNumberFormat(con As SqlConnection, id As Integer) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT DocNumberFormat FROM Departments WHERE DeptID = " & id
        cmd.CommandText = qry
        Dim ret As String = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
        Return ret
    End Function

    Public Function GetDeptName(con As SqlConnection, id As Integer) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT DeptName FROM Departments WHERE DeptID = " & id
        cmd.CommandText = qry
        Dim ret As String = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' Only the DocID selects the row; the number is read from Documents as stored.
    ''' </summary>
    Public Function GetDocNumber(con As SqlConnection, id As Integer, dept As Integer) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT DocNumber FROM Documents WHERE DocID = " & id
        cmd.CommandText = qry
        Dim ret As String = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' Counts every row in Receipts, with no filter.
    ''' </summary>
    Public Function GetReceiptCount(con As SqlConnection) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT COUNT(ReceiptID) FROM Receipts"
        cmd.CommandText = qry
        Dim ret As Integer = Val(cmd.ExecuteScalar & String.Empty)
        cmd.Dispose()
        Return ret
    End Function

    Public Function GetRecordDate(con As SqlConnection, docid As Integer) As Date?
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT RecordDateTime FROM Documents WHERE DocID = " & docid
        cmd.CommandText = qry
        Dim value As Object = cmd.ExecuteScalar
        ' A NULL column comes back as DBNull, which cannot convert to Date, so it is tested before
        ' the value is stored in the nullable result.
        Dim ret As Date? = If(IsDBNull(value), Nothing, value)
        cmd.Dispose()
        ' No matching row or a NULL RecordDateTime leaves ret as Nothing, so the caller gets an
        ' empty Date?.
        Return ret
    End Function

    Public Function GetFileNumber(con As SqlConnection, docID As Integer) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT FileNumber FROM Documents WHERE DocID = " & docID
        cmd.CommandText = qry
        Dim ret As String = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
        Return ret
    End Function

    Public Function GetUCCDesc(con As SqlConnection, docID As Integer) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT UCCDesc FROM Documents WHERE DocID = " & docID
        cmd.CommandText = qry
        Dim ret As String = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' Val reads the leading numeric text of the stored value, so "12.50" becomes 12.5, and the
    ''' Double is widened to Decimal on return.
    ''' </summary>
    Public Function GetConsideration(con As SqlConnection, docID As Integer) As Decimal
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT Consideration FROM Documents WHERE DocID = " & docID
        cmd.CommandText = qry
        Dim ret As Decimal = Val(cmd.ExecuteScalar & String.Empty)
        cmd.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' A parseable date counts as valid only when its year lies strictly between 1800 and 2100;
    ''' out-of-range dates are logged as "docNo&gt; Invalid fld: dt" through frmMain.WriteLogEntry.
    ''' </summary>
    Public Function IsDateValid(docNo As String, dt As String, fld As String) As Boolean
        If IsDate(dt) Then
            If Year(DateValue(dt)) > 1800 And Year(DateValue(dt)) < 2100 Then
                Return True
            Else
                frmMain.WriteLogEntry(docNo & "> Invalid " & fld & ": " & dt)
                Return False
            End If
        End If
        ' Nothing converts to False for a Boolean, so unparseable text also yields False, but
        ' without a log entry.
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads every row of CCAXREP.txt into a DataTable and scans it in memory for the municipality
    ''' code.
    ''' </summary>
    Public Function GetCityName(con As SqlConnection, code As String) As String
        Dim cmd As New SqlCommand
        Dim sqlstr As String = Nothing
        Dim cityName As String = Nothing
        Dim dataadapter = New SqlDataAdapter
        Dim datatable = New DataTable

        cmd.Connection = con
        sqlstr = "SELECT * FROM CCAXREP.txt"
        cmd.CommandText = SqlSafe(sqlstr)
        dataadapter.SelectCommand = cmd

        dataadapter.Fill(datatable)

        ' The first matching row ends the scan; with rows but no match the result is "", and with
        ' no rows it stays Nothing.
        For Each row As DataRow In datatable.Rows()
            If row("Municipality Code") = code Then
                cityName = row("Municipality Description") & ""
                Exit For
            Else
                cityName = ""
            End If
        Next

        cmd.Dispose()
        Return cityName
    End Function

    ''' <summary>
    ''' Returns "" when the full name is not found, unlike GetStateCode, which falls back to its
    ''' input.
    ''' </summary>
    Public Function GetStateAbbrev(con As SqlConnection, st As String) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim Qry As String = "SELECT Abbreviation FROM States WHERE [Name] = '" & SqlSafe(st) & "'"
        cmd.CommandText = Qry
        Dim ret As String = cmd.ExecuteScalar & ""
        cmd.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' The state and city lookups read ZipCodes by exact text match on Zip, so the caller's
    ''' formatting of the code must match the stored form.
    ''' </summary>
    Public Function GetStateFromZip(con As SqlConnection, zip As String) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT State FROM ZipCodes WHERE Zip = '" & SqlSafe(zip) & "'"
        cmd.CommandText = qry
        Dim ret As String = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
        Return ret
    End Function

    Public Function GetCityFromZip(con As SqlConnection, zip As String) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT City FROM ZipCodes WHERE Zip = '" & SqlSafe(zip) & "'"
        cmd.CommandText = qry
        Dim ret As String = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' The page count is the number of Images rows attached to the document, which UpdateDocPages
    ''' can store in Documents.Pages.
    ''' </summary>
    Public Function GetDocPages(con As SqlConnection, doc As Integer) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT COUNT(ImageID) FROM Images WHERE DocID = " & doc
        cmd.CommandText = qry
        Dim ret As Integer = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
        Return ret
    End Function

    Public Sub UpdateDocPages(con As SqlConnection, docID As Integer, pages As Integer)
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "UPDATE Documents SET Pages = " & pages & " WHERE DocID = " & docID
        cmd.CommandText = qry
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

    Public Sub UpdateDocNotes(con As SqlConnection, docID As Integer, notes As String)
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "UPDATE Documents SET Notes = '" & SqlSafe(notes) & "' WHERE DocID = " & docID
        cmd.CommandText = qry
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

    Public Sub UpdateDocInst(con As SqlConnection, dID As Integer, inst As Integer, bk As String, pg As String, vl As String)
        Dim cmd As New SqlCommand
        cmd.Connection = con
        ' Sets all four instrument fields on every DocInstruments row with this DocID.
        Dim qry As String = "UPDATE DocInstruments SET Book = '" & SqlSafe(bk) & "', Page = '" & SqlSafe(pg) & "', VolCert = '" & SqlSafe(vl) & "', Instrumentid = " & inst & " WHERE DocID = " & dID
        cmd.CommandText = qry
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

    Public Function GetDocNotes(con As SqlConnection, docID As Integer) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim qry As String = "SELECT Notes FROM Documents WHERE DocID = " & docID
        cmd.CommandText = qry
        Dim ret As String = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' Checks only the first two characters, case-insensitively, so "JR.", "Sr" and "IVY" all
    ''' count; str must have at least two characters or Substring throws.
    ''' </summary>
    Public Function IsSuffix(str As String) As Boolean
        Dim retval As Boolean = False
        Dim strSuffix As String = str.Substring(0, 2).ToUpper

        Select Case strSuffix
            Case "JR"
                retval = True
            Case "SR"
                retval = True
            Case "II"
                retval = True
            Case "IV"
                retval = True
            Case Else
                retval = False
        End Select

        Return retval
    End Function

    ''' <summary>
    ''' Normalizes quick-entry date text to MM/dd/yyyy, or returns "" when nothing parses.
    ''' </summary>
    Public Function AutoFormatDate(sIn As String) As String
        Dim newDate As String = ""
        If sIn = "" Then
            Return newDate
        Else
            ' Weekday keywords pick a day in the current Sunday-to-Saturday week because DayOfWeek
            ' numbers Sunday as 0: on a Wednesday (3), MON adds 1 - 3 = -2 days and SAT adds 3
            ' days.
            Select Case sIn.ToUpper
                Case "T", "TODAY"
                    newDate = Now.ToShortDateString
                Case "Y", "YESTERDAY"
                    newDate = Now.AddDays(-1).ToShortDateString
                Case "SUN"
                    newDate = Now.AddDays(0 - Now.DayOfWeek).ToShortDateString
                Case "MON"
                    newDate = Now.AddDays(1 - Now.DayOfWeek).ToShortDateString
                Case "TUE"
                    newDate = Now.AddDays(2 - Now.DayOfWeek).ToShortDateString
                Case "WED"
                    newDate = Now.AddDays(3 - Now.DayOfWeek).ToShortDateString
                Case "THU"
                    newDate = Now.AddDays(4 - Now.DayOfWeek).ToShortDateString
                Case "FRI"
                    newDate = Now.AddDays(5 - Now.DayOfWeek).ToShortDateString
                Case "SAT"
                    newDate = Now.AddDays(6 - Now.DayOfWeek).ToShortDateString
            End Select
        End If
        ' Slash input replaces any keyword result with CDate's own parse; a failed parse leaves
        ' newDate as it was, and the IsDate check below then decides.
        If InStr(1, sIn, "/") > 0 Then
            Try
                newDate = CDate(sIn)
            Catch ex As Exception
            End Try
        Else
            ' Digit-only shapes are split into slash form, so "1231" becomes 12/31 of the current
            ' year, "123124" becomes 12/31/24 and "12312024" becomes 12/31/2024; keyword lengths
            ' such as 1, 3 or 5 fall through untouched.
            If Len(sIn) = 4 Then    'MMDD
                newDate = Mid(sIn, 1, 2) & "/" & Mid(sIn, 3, 2) & "/" & Str(Year(Today))
            ElseIf Len(sIn) = 6 Then
                newDate = Mid(sIn, 1, 2) & "/" & Mid(sIn, 3, 2) & "/" & Mid(sIn, 5, 2)
            ElseIf Len(sIn) = 8 Then
                newDate = Mid(sIn, 1, 2) & "/" & Mid(sIn, 3, 2) & "/" & Mid(sIn, 5, 4)
            End If
        End If
        If IsDate(newDate) Then
            Return Format(DateValue(newDate), "MM/dd/yyyy")
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Appends 2 to a one-letter quarter part and 4 to a two-letter part, so "N" gives "N2", "NE"
    ''' gives "NE4", and both "NE NW" and "NENW" give "NE4NW4".
    ''' </summary>
    Public Function FormatQuarters(lglPart As String) As String
        Dim returnVal As String = String.Empty
        Dim FirstQ As String = String.Empty
        Dim LastQ As String = String.Empty
        If Trim(lglPart).Contains(" ") Then
            ' Only the first space splits the text; everything after it becomes the second part.
            FirstQ = lglPart.Substring(0, lglPart.IndexOf(" "))
            LastQ = lglPart.Substring(lglPart.IndexOf(" ") + 1, lglPart.Length - (lglPart.IndexOf(" ") + 1))
            If FirstQ.Length = 1 Then
                FirstQ = FirstQ & "2"
            Else
                FirstQ = FirstQ & "4"
            End If
            If LastQ.Length = 1 Then
                LastQ = LastQ & "2"
            Else
                LastQ = LastQ & "4"
            End If
            returnVal = FirstQ & LastQ
        Else
            ' Without a space, lengths other than 1, 2 or 4 return "".
            If lglPart.Length = 1 Then
                lglPart = lglPart & "2"
                returnVal = lglPart
            ElseIf lglPart.Length = 2 Then 'Just NE
                lglPart = lglPart & "4"
                returnVal = lglPart
            ElseIf lglPart.Length = 4 Then ' NENW
                FirstQ = lglPart.Substring(0, 2) & "4"
                LastQ = lglPart.Substring(2, 2) & "4"
                returnVal = FirstQ & LastQ
            End If
        End If
        Return returnVal
    End Function

    ''' <summary>
    ''' Combines a date in yyyyMMdd or MM/dd/yyyy form with a time and an A/P suffix into one Date.
    ''' </summary>
    Public Function FormatDateTimeFromString(dt As String, tm As String, suffix As String) As Date
        Dim year As String = String.Empty
        Dim month As String = String.Empty
        Dim day As String = String.Empty
        Dim hour As String = String.Empty
        Dim mins As String = String.Empty
        Dim sec As String = String.Empty
        Dim dDate As Date = Nothing
        Dim timeSuffix As String = String.Empty

        If dt.Length = 8 AndAlso Not dt.Contains("/") Then
            year = dt.Substring(0, 4)
            month = dt.Substring(4, 2)
            day = dt.Substring(6, 2)
        ElseIf dt.Length = 10 AndAlso dt.Contains("/") Then
            year = dt.Substring(6, 4)
            month = dt.Substring(0, 2)
            day = dt.Substring(3, 2)
        End If

        ' Times are read as "930", "0930", "9:30" or "09:30", with seconds always 00; any other
        ' shape becomes 12:00:00.
        If tm.Length = 3 Then
            hour = tm.Substring(0, 1)
            mins = tm.Substring(1, 2)
            sec = "00"
        ElseIf tm.Length = 4 AndAlso Not tm.Contains(":") Then
            hour = tm.Substring(0, 2)
            mins = tm.Substring(2, 2)
            sec = "00"
        ElseIf (tm.Length = 4 OrElse tm.Length = 5) AndAlso tm.Contains(":") Then
            hour = tm.Substring(0, tm.IndexOf(":"))
            mins = tm.Substring(tm.IndexOf(":") + 1, tm.Length - (tm.IndexOf(":") + 1))
            sec = "00"
        Else
            hour = "12"
            mins = "00"
            sec = "00"
        End If

        ' Any A or P in the suffix, in either case, selects AM or PM; without one, the hour is
        ' read on a 24-hour clock.
        If suffix.Contains("A") Or suffix.Contains("a") Then
            timeSuffix = "AM"
        ElseIf suffix.Contains("P") Or suffix.Contains("p") Then
            timeSuffix = "PM"
        End If

        ' hour is always filled by the branches above, so this test hinges on the date shape; an
        ' unrecognized date returns the default Date value.
        If Not String.IsNullOrEmpty(year) AndAlso Not String.IsNullOrEmpty(hour) Then
            ' Val drops leading zeros, so month "03" and day "05" become 3/5 before CDate parses
            ' the string.
            dDate = CDate(Val(month).ToString & "/" & Val(day).ToString & "/" & year & " " & hour & ":" & mins & ":" & sec & " " & timeSuffix)
        End If

        Return dDate
    End Function

    ''' <summary>
    ''' Parses yyyyMMdd, or a packed form whose last four digits are month and day, into a Date.
    ''' </summary>
    Public Function FormatDateFromString(d As String) As Date
        Dim num As String = String.Empty
        Dim dt As String = String.Empty
        Dim yr As String = String.Empty
        Dim mo As String = String.Empty
        Dim da As String = String.Empty
        If d.Length = 8 Then
            yr = d.Substring(0, 4)
            mo = d.Substring(4, 2)
            da = d.Substring(6, 2)
            dt = Val(mo).ToString & "/" & Val(da).ToString & "/" & yr
        Else
            num = d
            ' The packed form is read from the right: "1230415" gives day 15, month 04 and prefix
            ' 123.
            da = Right(num, 2)
            num = num.Substring(0, num.Length - da.Length)
            mo = Right(num, 2)
            num = num.Substring(0, num.Length - mo.Length)
            ' A two-digit prefix is read as 19xx; a three-digit prefix becomes 20 plus its last
            ' two digits, so 123 becomes 2023.
            If num.Length = 2 Then
                yr = "19" & num
            ElseIf num.Length = 3 Then
                yr = "20" & Right(num, 2)
            End If
            ' Day 00 becomes month-year text such as "04-2023", which CDate reads as the first of
            ' that month.
            If da = "00" Then
                dt = mo & "-" & yr
            Else
                dt = Val(mo).ToString & "/" & Val(da).ToString & "/" & yr
            End If
        End If
        Return CDate(dt)
    End Function

End Module
