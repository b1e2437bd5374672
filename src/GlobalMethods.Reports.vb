' Provides small database and formatting helpers plus three balancing reports that write
' plain-text summaries of record counts. Each report sub creates its own output file in the given
' folder, then assigns the module-level mReportFile and mReportWriter, which WriteReportEntry uses
' for every line. Each report then runs SQL on the caller's open connection, shows progress
' through a Status object and closes the writer. Last, it shows a message box. WriteReportEntry
' therefore only produces output between a report opening its file and closing it.
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient

Partial Public Module GlobalMethods


    ''' <summary>
    ''' Expects at least eight characters in year, month, day order and reorders them to
    ''' month/day/year; shorter input makes Substring throw, and the digits are not validated.
    ''' </summary>
    Public Function FormatDateString(ByVal d As String) As String
        Dim year As String = d.Substring(0, 4)
        Dim month As String = d.Substring(4, 2)
        Dim day As String = d.Substring(6, 2)

        Return month & "/" & day & "/" & year

    End Function
    ''' <summary>
    ''' The name goes through SqlSafe and is then embedded in the query text. With no matching table
    ''' ExecuteScalar returns Nothing, and appending String.Empty turns that into "" so the
    ''' IsNullOrEmpty test covers the no-match case.
    ''' </summary>
    Public Function HasConversionTable(ByVal con As SqlConnection, ByVal tbl As String) As Boolean
        Dim cmd As New SqlCommand
        cmd.Connection = con
        cmd.CommandText = "SELECT table_name 'TableName' FROM information_schema.tables WHERE table_name = '" & GlobalMethods.SqlSafe(tbl) & "'"
        Dim checkName As String = cmd.ExecuteScalar & String.Empty

        If Not String.IsNullOrEmpty(checkName) Then
            HasConversionTable = True
        Else
            HasConversionTable = False
        End If

        cmd.Dispose()

    End Function
    Public Sub SetOption(ByVal OptionKey As String, ByVal sValue As String, Optional ByVal con As SqlConnection = Nothing, Optional ByVal trans As SqlTransaction = Nothing)
        Dim cmd As New SqlCommand
        Dim sql As String = "SELECT OptionID FROM Options WHERE OptionKey = @OptionKey"

        cmd.Connection = con
        If Not trans Is Nothing Then
            cmd.Transaction = trans
        End If
        cmd.Parameters.AddWithValue("@OptionKey", If(OptionKey, String.Empty))

        cmd.CommandText = sql
        ' No matching row gives Val("") = 0, so the insert branch is taken; an existing OptionID
        ' of 0 would take the same branch.
        If Val(cmd.ExecuteScalar & "") <> 0 Then
            sql = "UPDATE Options SET OptionValue = '" & SqlSafe(sValue) & "' WHERE OptionKey = @OptionKey"
        Else
            sql = "INSERT INTO Options (OptionKey, OptionValue) VALUES (@OptionKey, '" & SqlSafe(sValue) & "')"
        End If

        cmd.CommandText = sql
        cmd.ExecuteNonQuery()
        cmd.Dispose()

    End Sub

    ''' <summary>
    ''' Uses the CLIENTNAME environment variable unless it is missing, empty or "Console", and
    ''' otherwise falls back to the local machine name.
    ''' </summary>
    Public Function GetMachineName() As String
        Try
            GetMachineName = System.Environment.GetEnvironmentVariable("CLIENTNAME")
            If GetMachineName = "Console" Then GetMachineName = "" 'not using remote desktop or terminal services
        Catch ex As Exception
            GetMachineName = ""
        End Try
        ' GetEnvironmentVariable returns Nothing for an absent variable, and in VB Nothing = "" is
        ' True, so the fallback covers that case too.
        If GetMachineName = "" Then
            GetMachineName = System.Environment.MachineName
        End If

    End Function

    ''' <summary>
    ''' DocID and page are integers concatenated into the query. The result is True only when the
    ''' returned ImageID is positive; no row gives Val("") = 0 and therefore False.
    ''' </summary>
    Public Function ImageExists(ByVal con As SqlConnection, ByVal doc As Integer, ByVal page As Integer) As Boolean
        Dim cmd As New SqlCommand
        cmd.Connection = con

        cmd.CommandText = "SELECT ImageID FROM Images WHERE DocID = " & doc & " AND PageNumber = " & page

        Dim imageId As Integer = CInt(Val(cmd.ExecuteScalar & ""))

        ImageExists = (imageId > 0)
        cmd.Dispose()

    End Function
    ''' <summary>
    ''' Depends on a report sub having set mReportFile and mReportWriter. After the writer is
    ''' closed, the file stream reports CanWrite False, so late calls only print a debug line.
    ''' </summary>
    Public Sub WriteReportEntry(ByVal msg As String)

        If mReportFile.CanWrite Then
            mReportWriter.WriteLine(msg)
        Else
            Debug.WriteLine("Can't write to report")
        End If

    End Sub
    Public Sub DoMarriageLicenseBalanceReport(ByVal con As SqlConnection, ByVal sLogFolderPath As String)
        Dim cmd As New SqlCommand
        cmd.Connection = con

        ' FileMode.Create overwrites any existing report of the same name.
        mReportFile = New System.IO.FileStream(sLogFolderPath & "\" & "MarriageLicenseBalancingReport.txt", IO.FileMode.Create)
        mReportWriter = New System.IO.StreamWriter(mReportFile)

        WriteReportEntry("------------------- " & "MARRIAGE LICENSE COUNTS FOR " & My.Settings.ProjectCounty.ToUpper & "  ------------------")

        Dim dt As New DataTable
        Dim adss As New SqlDataAdapter
        ' MarriageParties is joined twice, and the grouping by both Type columns plus the HAVING
        ' clause keep the single group where one side is Type 1 and the other Type 2. Each license
        ' adds (type-1 parties × type-2 parties) join rows to that group. For example, a license
        ' with one party of each type adds 1 to all three counts. Licenses lacking either type
        ' fall into other groups and are excluded.
        Dim sql As String = "SELECT COUNT(MarriageLicenses.LicenseID) AS Licenses, COUNT(MarriageParties.PartyID) AS Party1, COUNT(MarriageParties_1.PartyID) AS Party2 FROM MarriageLicenses LEFT JOIN MarriageParties AS MarriageParties_1 ON MarriageLicenses.LicenseID = MarriageParties_1.LicenseID LEFT JOIN MarriageParties ON MarriageLicenses.LicenseID = MarriageParties.LicenseID GROUP BY MarriageParties.Type, MarriageParties_1.Type HAVING MarriageParties.Type = 1 AND MarriageParties_1.Type = 2"

        cmd.CommandText = sql
        adss.SelectCommand = cmd
        adss.Fill(dt)

        ' Status is sized from the row count, and the loop increments it once per row.
        Dim stat As New Status(dt.Rows.Count)
        stat.UpdateMessage("Running Marriage License Report...", False)

        If dt.Rows.Count > 0 Then
            WriteReportEntry("Marriage License totals")
            WriteReportEntry("Licenses         Party 1 Count   Party 2 Count")
            WriteReportEntry("--------------   --------------- -------------")
            For Each row In dt.Rows
                stat.incrementCount()
                stat.UpdateStatus("Marriage License Report", False)
                Dim licCount = Val(row("Licenses") & "")
                ' Pad widths of 14, 18 and 14 right-align the three numbers under the header
                ' columns.
                Dim sLic As String = licCount.ToString.PadLeft(14, " "c)
                Dim party1Count = Val(row("Party1") & "")
                Dim sParty1 As String = party1Count.ToString.PadLeft(18, " "c)

                Dim party2Count = Val(row("Party2") & "")
                Dim sparty2 As String = party2Count.ToString.PadLeft(14, " "c)

                WriteReportEntry(sLic & sParty1 & sparty2)

            Next
            WriteReportEntry("")
            mReportWriter.Flush()
            dt.Clear()
        End If

        ' Closing the writer also closes mReportFile. This happens even when the query returns no
        ' rows, leaving only the header in the file.
        mReportWriter.Close()
        cmd.Dispose()
        MessageBox.Show("Marriage License Report Written")

    End Sub
    ''' <summary>
    ''' Runs four scalar queries one after another on a single command, replacing CommandText each
    ''' time. Status starts at 0 because only its message is updated here.
    ''' </summary>
    Public Sub DoTitlesBalancingReport(ByVal con As SqlConnection, ByVal sLogFolderPath As String)

        Dim cmd As New SqlCommand
        Dim minTime As String
        Dim maxTime As String
        Dim sql As String
        Dim numTitles As Integer
        Dim numCancelledTitles As Integer
        Dim numTitleLiens As Integer
        Dim stat As New Status(0)

        cmd.Connection = con

        mReportFile = New System.IO.FileStream(sLogFolderPath & "\" & "TitlesBalancingReport.txt", IO.FileMode.Create)
        mReportWriter = New System.IO.StreamWriter(mReportFile)

        WriteReportEntry("------------------- " & "TITLES AND LIENS COUNTS FOR " & My.Settings.ProjectCounty.ToUpper & " ------------------")

        numTitles = 0
        stat.UpdateMessage("Getting Title counts...", False)
        sql = "SELECT COUNT(*) FROM Titles"
        cmd.CommandText = sql
        ' An empty result becomes Val("") = 0, which is then stored as an Integer.
        numTitles = Val(cmd.ExecuteScalar & "")
        WriteReportEntry("Number of Titles: " & numTitles & vbCrLf)

        'check for first and last issue times
        minTime = String.Empty
        stat.UpdateMessage("Getting earliest Title issue date", False)
        sql = "SELECT TOP 1 IssueDate FROM Titles WHERE IssueDate IS NOT NULL ORDER BY IssueDate"
        cmd.CommandText = sql

        ' The IS NOT NULL filter rules out DBNull, so an empty table yields Nothing. The implicit
        ' conversion to String turns that into an empty value and the line is skipped. Otherwise
        ' DateValue and TimeValue reparse the text into a short date and a long time.
        minTime = cmd.ExecuteScalar()
        If Not String.IsNullOrEmpty(minTime) Then
            minTime = DateValue(minTime).ToShortDateString & " " & TimeValue(minTime).ToLongTimeString
            WriteReportEntry("Earliest issued title date and time: " & minTime & vbCrLf)
        End If

        maxTime = String.Empty
        stat.UpdateMessage("Getting latest Title issue date", False)
        sql = "SELECT TOP 1 IssueDate FROM Titles WHERE IssueDate IS NOT NULL ORDER BY IssueDate DESC"
        cmd.CommandText = sql

        maxTime = cmd.ExecuteScalar()
        If Not String.IsNullOrEmpty(maxTime) Then
            maxTime = DateValue(maxTime).ToShortDateString & " " & TimeValue(maxTime).ToLongTimeString
            WriteReportEntry("Latest issued title date and time: " & maxTime & vbCrLf)
        End If
        ' Flushing after each section puts the lines written so far into the file before the next
        ' query runs.
        mReportWriter.Flush()

        numCancelledTitles = 0
        stat.UpdateMessage("Getting Title cancelled count", False)
        sql = "SELECT COUNT(*) FROM Titles WHERE Cancelled = 1"
        cmd.CommandText = sql
        numCancelledTitles = Val(cmd.ExecuteScalar & "")
        WriteReportEntry("Number of cancelled titles: " & numCancelledTitles & vbCrLf)
        mReportWriter.Flush()

        numTitleLiens = 0
        stat.UpdateMessage("Getting Title Liens count", False)
        sql = "SELECT COUNT(*) FROM TitleLiens"
        cmd.CommandText = sql
        numTitleLiens = Val(cmd.ExecuteScalar & "")
        WriteReportEntry("Number of liens for titles: " & numTitleLiens & vbCrLf)
        mReportWriter.Flush()

        mReportWriter.Close()
        cmd.Dispose()
        MessageBox.Show("Titles Balancing Report Written")

    End Sub
    ''' <summary>
    ''' Counts DocInstruments links per instrument code and name, so a document with several
    ''' instruments counts once for each. A code paired with two different names appears as two
    ''' rows. MIN and MAX of RecordDateTime give each group's date range.
    ''' </summary>
    Public Sub DoDocCountsReport(ByVal con As SqlConnection, ByVal sLogFolderPath As String)
        Dim cmd As New SqlCommand
        cmd.Connection = con

        mReportFile = New System.IO.FileStream(sLogFolderPath & "\" & "DocCountsReport.txt", IO.FileMode.Create)
        mReportWriter = New System.IO.StreamWriter(mReportFile)

        WriteReportEntry("------------------- " & "DOC COUNTS FOR " & My.Settings.ProjectCounty.ToUpper & " ------------------")

        Dim dt As New DataTable
        Dim adss As New SqlDataAdapter
        Dim sql As String = "SELECT Code AS Type, [Name] AS Instrument, MIN(RecordDateTime) AS MINRECDATE, MAX(RecordDateTime) AS MAXRECDATE, COUNT(Code) AS [Count] FROM Instruments INNER JOIN DocInstruments ON Instruments.InstrumentID = DocInstruments.InstrumentID INNER JOIN Documents ON Documents.DocID = DocInstruments.DocID GROUP BY Code, [Name] ORDER BY Code"

        cmd.CommandText = sql
        adss.SelectCommand = cmd
        adss.Fill(dt)
        Dim stat As New Status(dt.Rows.Count)
        stat.UpdateMessage("Getting Doc counts...", False)

        If dt.Rows.Count > 0 Then
            WriteReportEntry("Doc counts by instrument code:")
            WriteReportEntry("TYPE                      MINRECDATE               MAXRECDATE                     COUNT")
            WriteReportEntry("------------------------- ------------------------ ------------------------ -----------")
            For Each row In dt.Rows
                Dim sType As String = String.Empty
                Dim minRecDate As String = String.Empty
                Dim maxRecDate As String = String.Empty
                Dim sCount As String = String.Empty
                Dim sName As String = String.Empty

                stat.incrementCount()
                stat.UpdateStatus("Calculating Doc Counts ", False)

                ' The name is cut or padded to exactly 26 characters and is only used when the
                ' code is missing.
                If Not IsDBNull(row("Instrument")) Then
                    sName = CStr(row("Instrument"))
                    If sName.Length > 26 Then sName = sName.Substring(0, 26)
                    sName = sName.PadRight(26, " "c)
                End If

                If Not IsDBNull(row("Type")) Then
                    sType = row("Type").ToString.PadRight(26, " "c)
                End If

                ' A present code is padded to 26 characters, so a blank code becomes all spaces
                ' and is caught by IsNullOrWhiteSpace; the name then takes its place.
                If String.IsNullOrWhiteSpace(sType) Or String.IsNullOrEmpty(sType) Then
                    sType = sName
                End If

                If Not IsDBNull(row("MINRECDATE")) Then
                    minRecDate = row("MINRECDATE").ToString.PadRight(26, " "c)
                End If
                If Not IsDBNull(row("MAXRECDATE")) Then
                    maxRecDate = row("MAXRECDATE").ToString.PadRight(26, " "c)
                End If
                ' "COUNT" finds the "Count" alias because DataRow column lookup falls back to a
                ' case-insensitive match.
                If Not IsDBNull(row("COUNT")) Then
                    sCount = row("COUNT").ToString.PadLeft(10, " "c)
                End If

                ' A row is written only when it has a code or a name; rows lacking both are
                ' dropped.
                If Not String.IsNullOrEmpty(sType) Then
                    WriteReportEntry(sType & minRecDate & maxRecDate & sCount)
                End If

            Next
            WriteReportEntry("")
            mReportWriter.Flush()
            dt.Clear()
        End If

        ' As in the other reports, the writer closes even when no rows came back, leaving only the
        ' header.
        mReportWriter.Close()
        cmd.Dispose()
        MessageBox.Show("Report Written")

    End Sub

End Module
