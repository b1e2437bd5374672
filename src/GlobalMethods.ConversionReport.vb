Imports System.Data.SqlClient
Imports System.IO
Imports ConversionStorage


Partial Public Module GlobalMethods

    ''' <summary>
    ''' Produces the post-conversion balancing report. It first deletes earlier 'Record Balancing'
    ''' log rows and empties ConvReviewMissingDocsDB, then opens BalancingReport.txt under
    ''' sLogFilePath. It then runs one query after another through a single SqlCommand on con,
    ''' writing each figure both to the text file through WriteReportEntry and to the conversion log
    ''' through WriteConversionLog. Scalar totals come first, then grouped tables (unused
    ''' instruments, counts by year and department, duplicate numbers), each filled into a fresh
    ''' DataTable by one reused SqlDataAdapter. The last pass walks every document by department and
    ''' padded number, splits each number into fixed text and digits by the department's format, and
    ''' inserts a review row wherever the next stored number skips ahead by more than one. The
    ''' connection must already be open, because commands are executed on it directly and it is
    ''' never opened or closed here.
    ''' </summary>
    Public Sub DoConversionReport(ByVal con As SqlConnection, ByVal sLogFilePath As String, ByVal status As Status)
        ' This one command object serves almost every query and insert in the method; only its
        ' CommandText and Parameters change between uses, so any parameter added must be cleared
        ' before a later statement that does not declare it.
        Dim cmd As New SqlCommand
        cmd.Connection = con

        Dim scanCmd As SqlCommand
        Dim daLocal As SqlDataAdapter
        Dim dt As DataTable
        Dim dt2 As DataTable

        Dim cities As Integer = 0
        Dim desc As String = String.Empty
        Dim SQL As String

        'Delete any previous balancing records
        SQL = "DELETE FROM ConversionLog WHERE Type = 'Record Balancing'"

        ' Runs before any new figures are logged, so rerunning the report replaces the earlier
        ' balancing rows instead of adding a second set beside them.
        cmd.CommandText = SQL
        cmd.ExecuteNonQuery()

        'clear missing doc numbers table
        SQL = "TRUNCATE TABLE ConvReviewMissingDocsDB"
        ' Empties the gap table up front; the missing-number pass at the end fills it again from
        ' scratch.
        cmd.CommandText = SQL
        cmd.ExecuteNonQuery()

        ' Called with the destination server and database typed on the main form, before any
        ' logging call is made.
        DataController.CreateConnectionString(frmMain.txtDestSql.Text, frmMain.txtDestDatabase.Text)


        ' FileMode.Create overwrites an existing BalancingReport.txt, so each run leaves only the
        ' latest report in the log folder.
        mReportFile = New System.IO.FileStream(sLogFilePath & "\BalancingReport.txt", FileMode.Create)
        mReportWriter = New StreamWriter(mReportFile)

        ' The county name comes from application settings and is upper-cased for the banner line.
        WriteReportEntry("-------------- CONVERSION STATS FOR " & My.Settings.ProjectCounty.ToUpper & " ----------------")

        status.UpdateMessage("Getting document and related record totals...", False)

        'Get total number of document records converted
        Dim docCount As Integer = 0
        desc = "Number of Index Records Converted"
        SQL = "SELECT COUNT(*) FROM Documents"
        cmd.CommandText = SQL
        ' Appending an empty string before Val turns a Nothing or DBNull scalar into an empty
        ' string, so an empty result becomes 0 instead of throwing; the same pattern is used for
        ' every count below.
        docCount = Val(cmd.ExecuteScalar & "")
        WriteReportEntry(desc & ": " & docCount & vbCrLf)
        WriteConversionLog(0, String.Empty, String.Empty, docCount.ToString, String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))

        'get first recorded doc date
        Dim firstDate As String = String.Empty
        desc = "First Recorded document date and time"
        SQL = "SELECT TOP 1 RecordDateTime FROM Documents ORDER BY RecordDateTime"
        cmd.CommandText = SQL
        ' Ascending order with TOP 1 returns the earliest RecordDateTime, which is joined to an
        ' empty string, so a NULL date (sorted first) or an empty table gives an empty string.
        firstDate = cmd.ExecuteScalar & ""

        ' DateValue keeps only the date part and TimeValue only the time part, and the two are
        ' rejoined with one space; for example, a stored 1998-03-05 14:07:09 becomes "3/5/1998
        ' 2:07:09 PM" under a US culture. The output follows the current culture's short date and
        ' long time patterns.
        If Not String.IsNullOrEmpty(firstDate) Then firstDate = DateValue(firstDate).ToShortDateString() & " " & TimeValue(firstDate).ToLongTimeString()

        If Not String.IsNullOrEmpty(firstDate) Then
            WriteReportEntry(desc & ": " & firstDate)

            WriteConversionLog(0, String.Empty, String.Empty, firstDate, String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
        End If
        ' Each section flushes the writer so the file already holds everything written so far
        ' while the later, slower queries run.
        mReportWriter.Flush()

        'get last recorded doc date
        Dim lastDate As String = String.Empty
        desc = "Last Recorded document date and time"

        SQL = "SELECT TOP 1 RecordDateTime FROM Documents ORDER BY RecordDateTime DESC"

        cmd.CommandText = SQL
        lastDate = cmd.ExecuteScalar & ""

        ' Same date and time split as for the first date, applied to the latest RecordDateTime
        ' found by the descending sort.
        If Not String.IsNullOrEmpty(lastDate) Then lastDate = DateValue(lastDate).ToShortDateString & " " & TimeValue(lastDate).ToLongTimeString

        If Not String.IsNullOrEmpty(lastDate) Then
            WriteReportEntry(desc & ":  " & lastDate & vbCrLf)
            WriteConversionLog(0, String.Empty, String.Empty, lastDate, String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
        End If

        'TOTAL INSTRUMENT TYPES
        Dim instCount As Integer = 0
        desc = "Instrument types converted"
        SQL = "SELECT COUNT(*) FROM Instruments"
        cmd.CommandText = SQL
        ' Counts every row in Instruments, whether or not any document uses it; the unused ones
        ' are listed separately further down.
        instCount = Val(cmd.ExecuteScalar & "")
        WriteReportEntry(desc & ": " & instCount)
        WriteReportEntry("")
        WriteConversionLog(0, String.Empty, String.Empty, instCount.ToString, String.Empty, String.Empty, desc, ConversionSections.Instruments.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
        mReportWriter.Flush()

        'Total Receipt count
        Dim totRecpt As Integer = 0
        desc = "Total Receipts"
        SQL = "SELECT COUNT(*) FROM Receipts"
        cmd.CommandText = SQL
        totRecpt = Val(cmd.ExecuteScalar & "")
        WriteReportEntry(desc & ": " & totRecpt)
        ' Receipt totals are logged under the Documents section, not a separate receipts section.
        WriteConversionLog(0, String.Empty, String.Empty, totRecpt.ToString, String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))


        Dim recNoReceipt As Integer = 0
        desc = "Records with no receipts"
        ' Only a ReceiptID of exactly 0 counts as having no receipt; under SQL comparison rules a
        ' NULL ReceiptID does not match this condition.
        SQL = "SELECT COUNT(*) FROM Documents WHERE ReceiptID = 0"
        cmd.CommandText = SQL
        recNoReceipt = Val(cmd.ExecuteScalar & "")
        WriteReportEntry(desc & ": " & recNoReceipt & vbCrLf)
        mReportWriter.Flush()
        WriteConversionLog(0, String.Empty, String.Empty, recNoReceipt.ToString, String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))

        'TOTAL LEGALS
        Dim totLegals As Integer = 0
        desc = "Total Legals"
        SQL = "SELECT COUNT(*) FROM Legals"
        cmd.CommandText = SQL
        totLegals = Val(cmd.ExecuteScalar & "")
        WriteReportEntry(desc & ": " & totLegals)
        WriteConversionLog(0, String.Empty, String.Empty, totLegals.ToString, String.Empty, String.Empty, desc, ConversionSections.Legals.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))

        Dim recNoLegal As Integer = 0
        desc = "Records with no Legals"
        ' A document counts here when its DocID appears on no row of Legals at all.
        SQL = "SELECT COUNT(*) FROM Documents WHERE DocID NOT IN(SELECT DocID FROM Legals)"
        cmd.CommandText = SQL
        recNoLegal = Val(cmd.ExecuteScalar & "")
        WriteReportEntry(desc & ": " & recNoLegal)
        WriteConversionLog(0, String.Empty, String.Empty, recNoLegal.ToString, String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))

        'TOTAL SUBDIVISIONS
        Dim totSubs As Integer = 0
        desc = "Number of Subdivisions converted"
        SQL = "SELECT COUNT(*) FROM Subdivisions"
        cmd.CommandText = SQL
        totSubs = Val(cmd.ExecuteScalar & "")
        WriteReportEntry(desc & ": " & totSubs)
        WriteConversionLog(0, String.Empty, String.Empty, totSubs.ToString, String.Empty, String.Empty, desc, ConversionSections.Lookups.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))

        'Total cities 
        desc = "Number of Cities converted"
        SQL = "SELECT COUNT(*) FROM Cities"
        cmd.CommandText = SQL
        cities = Val(cmd.ExecuteScalar & "")
        WriteReportEntry(desc & ": " & cities & vbCrLf)
        WriteConversionLog(0, String.Empty, String.Empty, cities.ToString, String.Empty, String.Empty, desc, ConversionSections.Lookups.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
        ' The lookup tables (subdivisions and cities) are logged under the Lookups section.
        mReportWriter.Flush()

        WriteReportEntry("")
        mReportWriter.Flush()

        'Total related docs
        Dim totRelDocs As Integer = 0
        desc = "Total Related Docs"
        SQL = "SELECT COUNT(*) FROM RelatedDocs"
        cmd.CommandText = SQL
        totRelDocs = Val(cmd.ExecuteScalar & "")
        ' For this figure the log entry is written before the report line, the reverse of the
        ' earlier sections.
        WriteConversionLog(0, String.Empty, String.Empty, totRelDocs.ToString, String.Empty, String.Empty, desc, ConversionSections.Related.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
        WriteReportEntry(desc & ": " & totRelDocs)
        WriteReportEntry("")
        mReportWriter.Flush()

        'TOTAL GRANTORS, GRANTEES
        Dim totGrantors As Integer = 0
        Dim totGrantees As Integer = 0
        ' PartyType 1 is counted as a grantor and PartyType 2, below, as a grantee; other
        ' PartyType values enter neither total.
        SQL = "SELECT COUNT(*) FROM Parties WHERE PartyType = 1"
        cmd.CommandText = SQL
        totGrantors = Val(cmd.ExecuteScalar & "")
        desc = "Total Grantors"
        WriteConversionLog(0, String.Empty, String.Empty, totGrantors.ToString, String.Empty, String.Empty, desc, ConversionSections.Parties.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
        WriteReportEntry(desc & ": " & totGrantors)

        SQL = "SELECT COUNT(*) FROM Parties WHERE PartyType = 2"
        cmd.CommandText = SQL
        totGrantees = Val(cmd.ExecuteScalar & "")
        desc = "Total Grantees"
        WriteConversionLog(0, String.Empty, String.Empty, totGrantees.ToString, String.Empty, String.Empty, desc, ConversionSections.Parties.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
        WriteReportEntry(desc & ": " & totGrantees & vbCrLf)
        mReportWriter.Flush()

        'REC'S NO PARTIES, GRANTORS, GRANTEES
        Dim noParty As Integer = 0
        Dim noGrantor As Integer = 0
        Dim noGrantee As Integer = 0

        ' Counts documents with no Parties row of any type. A document holding only grantees is
        ' missing from this count but still appears in the no-grantors count below, so the three
        ' figures overlap and need not add up.
        SQL = "SELECT COUNT(*) FROM Documents WHERE DocID NOT IN (SELECT DocID FROM Parties)"
        cmd.CommandText = SQL
        noParty = Val(cmd.ExecuteScalar & "")
        desc = "Records with no parties"
        WriteConversionLog(0, String.Empty, String.Empty, noParty.ToString, String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
        WriteReportEntry(desc & ": " & noParty)

        SQL = "SELECT COUNT(*) FROM Documents WHERE DocID NOT IN (SELECT DocID FROM Parties WHERE PartyType = 1)"
        cmd.CommandText = SQL
        noGrantor = Val(cmd.ExecuteScalar & "")
        desc = "Records with no grantors"
        WriteConversionLog(0, String.Empty, String.Empty, noGrantor.ToString, String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))

        WriteReportEntry(desc & ": " & noGrantor)

        SQL = "SELECT COUNT(*) FROM Documents WHERE DocID NOT IN (SELECT DocID FROM Parties WHERE PartyType = 2)"
        cmd.CommandText = SQL
        noGrantee = Val(cmd.ExecuteScalar & "")
        desc = "Records with no grantees"
        WriteConversionLog(0, String.Empty, String.Empty, noGrantee.ToString, String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
        WriteReportEntry(desc & ": " & noGrantee & vbCrLf)
        mReportWriter.Flush()

        status.UpdateMessage("Getting image counts...", False)

        'TOTAL IMAGE COUNT
        Dim totImgs As Integer = 0
        SQL = "SELECT COUNT(*) FROM Images"
        cmd.CommandText = SQL
        ' Counts image rows, not documents; one document can own many images.
        totImgs = Val(cmd.ExecuteScalar & "")
        desc = "Total Images"
        WriteConversionLog(0, String.Empty, String.Empty, totImgs.ToString, String.Empty, String.Empty, desc, ConversionSections.Images.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
        WriteReportEntry(desc & ": " & totImgs)

        'Docs with no images count
        Dim noImgCount As Integer = 0
        desc = "Number of Records without Images"
        SQL = "SELECT COUNT(*) FROM Documents WHERE DocID NOT IN (SELECT DocID FROM Images)"
        cmd.CommandText = SQL
        noImgCount = Val(cmd.ExecuteScalar & "")
        WriteConversionLog(0, String.Empty, String.Empty, noImgCount.ToString, String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
        WriteReportEntry(desc & ": " & noImgCount & vbCrLf)
        mReportWriter.Flush()

        'WHICH INSTRUMENTS ARE NOT USED
        daLocal = New SqlDataAdapter
        dt = New DataTable

        ' Lists instruments whose InstrumentID never occurs in DocInstruments, sorted by name, so
        ' the report shows which converted types nothing refers to.
        SQL = "SELECT InstrumentID, Name, Code From Instruments WHERE InstrumentID NOT IN (SELECT InstrumentID FROM DocInstruments) ORDER BY Name"
        cmd.CommandText = SQL
        ' The adapter runs the shared command, so the select uses the same connection and text
        ' just set; every later Fill follows the same pattern with a new DataTable.
        daLocal.SelectCommand = cmd
        daLocal.Fill(dt)

        ' An empty result writes nothing at all, not even the section heading; each grouped
        ' section below follows the same rule.
        If dt.Rows.Count > 0 Then
            desc = "Instruments not used on Documents"
            WriteReportEntry(desc & ":")
            WriteReportEntry("Code      Name")
            For Each dr As Object In dt.Rows
                Dim instName As String = dr("Name")
                Dim instCode As String = dr("Code")
                ' The code is right-padded to 10 characters, the width of "Code" plus the spacing
                ' before "Name" in the header, so names start in one column; the padding is
                ' trimmed again for the log entry.
                instCode = instCode.PadRight(10, " ")

                WriteConversionLog(0, String.Empty, Trim(instCode), instName, String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
                WriteReportEntry(instCode & instName)
            Next
            WriteReportEntry("")
            mReportWriter.Flush()
            dt.Clear()
        End If

        status.UpdateMessage("Getting counts by year...", False)

        'Doc counts by year
        dt = New DataTable

        ' Groups documents by calendar year of RecordDateTime, in ascending year order, giving one
        ' report line per year.
        SQL = "SELECT DATEPART([YEAR] , RecordDateTime) AS Year, COUNT(Documents.DocID) AS DocCount " & _
        "FROM Documents GROUP BY DATEPART([YEAR], RecordDateTime) ORDER BY DATEPART([YEAR], RecordDateTime)"

        cmd.CommandText = SQL
        daLocal.SelectCommand = cmd
        daLocal.Fill(dt)

        If dt.Rows.Count > 0 Then

            desc = "Record counts by year"
            WriteReportEntry(desc & ":")
            WriteReportEntry("Year     Total Records")
            For Each dr As Object In dt.Rows
                Dim yr As String = dr("Year") & ""
                ' Each count is normalised through Val and then right-aligned in a 12-character
                ' field after the year.
                Dim cnt As String = Val(dr("DocCount") & "").ToString()
                cnt = cnt.PadLeft(12, " ")

                WriteConversionLog(0, String.Empty, yr, Trim(cnt), String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
                WriteReportEntry(yr & cnt)
            Next
            WriteReportEntry("")
            mReportWriter.Flush()
        End If

        'Image counts by year
        dt = New DataTable

        ' The inner join keeps only documents that have images, so a year whose documents have no
        ' images at all produces no line in this table, while it still shows in the year table
        ' above.
        SQL = "SELECT DATEPART([YEAR], RecordDateTime) AS Year, COUNT(ImageID) AS ImageCount " & _
        "FROM Documents INNER JOIN Images ON Documents.DocID = Images.DocID " & _
        "GROUP BY DATEPART([YEAR], RecordDateTime) " & _
        "ORDER BY DATEPART([YEAR], RecordDateTime)"

        cmd.CommandText = SQL
        daLocal.SelectCommand = cmd
        daLocal.Fill(dt)

        ' These columns are added empty after the Fill so each year row can also hold the three
        ' per-year figures computed in the loop below.
        dt.Columns.Add("DocsWithImages")
        dt.Columns.Add("DocsWithoutImages")
        dt.Columns.Add("TotalDocs")

        If dt.Rows.Count > 0 Then

            desc = "Image counts by year"
            WriteReportEntry(desc & ":")
            WriteReportEntry("Year     Total Records    Docs w/ Images    Docs w/o Images    Total Images")
            For Each dr As Object In dt.Rows
                Dim yr As String = dr("Year") & ""
                Dim imgCount As String = Val(dr("ImageCount") & "").ToString()

                cmd.Parameters.Clear()
                ' The parameter list is cleared and @Year is bound once per row; all three
                ' per-year queries below reuse that one binding.
                cmd.Parameters.AddWithValue("@Year", yr)

                Dim docWithImgs As String
                SQL = "SELECT COUNT(Documents.DocID) FROM Documents " & _
                "WHERE DocID IN(SELECT DocID FROM Images) " & _
                "AND DATEPART([YEAR], RecordDateTime) = @Year"

                cmd.CommandText = SQL

                ' Counts documents of that year with at least one image; the next query counts the
                ' rest, so for any year the two figures add up to the total fetched third.
                docWithImgs = Val(cmd.ExecuteScalar & "").ToString()

                dr("DocsWithImages") = docWithImgs

                Dim docWithoutImgs As String
                SQL = "SELECT COUNT(Documents.DocID) FROM Documents " & _
                "WHERE DocID NOT IN(SELECT DocID FROM Images) " & _
                "AND DATEPART([YEAR], RecordDateTime) = @Year"

                cmd.CommandText = SQL

                docWithoutImgs = Val(cmd.ExecuteScalar & "").ToString()


                dr("DocsWithoutImages") = docWithoutImgs

                Dim totalDocs As String

                SQL = "SELECT COUNT(Documents.DocID) as DocCount FROM Documents " & _
                "WHERE DATEPART([Year], RecordDateTime) = @Year"

                cmd.CommandText = SQL

                totalDocs = Val(cmd.ExecuteScalar & "").ToString()
                dr("TotalDocs") = totalDocs

                ' Field widths 18, 19, 20 and 18 right-align each figure under the header; for
                ' example, a total of 250 becomes 15 spaces followed by "250".
                totalDocs = totalDocs.PadLeft(18, " ")
                docWithImgs = docWithImgs.PadLeft(19, " ")
                docWithoutImgs = docWithoutImgs.PadLeft(20, " ")
                imgCount = imgCount.PadLeft(18, " ")

                ' Only the year and its image total reach the log; the document counts appear in
                ' the text report only.
                WriteConversionLog(0, String.Empty, yr, Trim(imgCount), String.Empty, String.Empty, desc, ConversionSections.Images.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
                WriteReportEntry(yr & totalDocs & docWithImgs & docWithoutImgs & imgCount)
            Next
            ' Cleared after the loop so later statements on the shared command carry no leftover
            ' @Year parameter.
            cmd.Parameters.Clear()
            WriteReportEntry("")
            mReportWriter.Flush()
        End If

        status.UpdateMessage("Getting counts by department...", False)

        'Doc counts by department
        dt = New DataTable
        ' Groups by DeptName and DepartmentID together and sorts by name; the inner join leaves
        ' out documents whose DepartmentID matches no Departments row.
        SQL = "SELECT COUNT(*) AS DocCount, DeptName, DepartmentID FROM Documents " & _
        "INNER JOIN Departments ON Documents.DepartmentID = Departments.DeptID GROUP BY DeptName, DepartmentID ORDER BY DeptName"

        cmd.CommandText = SQL
        daLocal.SelectCommand = cmd
        daLocal.Fill(dt)

        dt.Columns.Add("DocsWithImages")
        dt.Columns.Add("DocsWithoutImages")
        dt.Columns.Add("TotalImages")

        If dt.Rows.Count > 0 Then
            desc = "Record counts by department"
            WriteReportEntry(desc & ":")
            WriteReportEntry("Department       Records       Docs w/ Images   Docs w/o Images   Total Images")
            For Each dr As Object In dt.Rows
                Dim cnt As String = Val(dr("DocCount") & "").ToString()
                Dim dept As String = dr("DeptName")
                Dim deptId As Integer = Val(dr("DepartmentID") & "")

                Dim docWithImgs As String
                SQL = "SELECT COUNT(Documents.DocID) FROM Documents " & _
                "WHERE DocID IN(SELECT DocID FROM Images) AND DepartmentID = " & deptId
                cmd.CommandText = SQL
                docWithImgs = Val(cmd.ExecuteScalar & "").ToString()
                dr("DocsWithImages") = docWithImgs

                Dim docWoImgs As String
                SQL = "SELECT COUNT(Documents.DocID) FROM Documents " & _
                "WHERE DocID NOT IN(SELECT DocID FROM Images) AND DepartmentID = " & deptId
                cmd.CommandText = SQL
                docWoImgs = Val(cmd.ExecuteScalar & "").ToString()
                dr("DocsWithoutImages") = docWoImgs

                Dim deptTotImgs As String
                ' Counts image rows for the department, so a document with three images adds three
                ' here but only one to the docs-with-images figure.
                SQL = "SELECT COUNT(Images.ImageID) as ImageCount FROM Images " & _
                "INNER JOIN Documents ON Documents.DocID = Images.Docid WHERE DepartmentID = " & deptId
                cmd.CommandText = SQL
                deptTotImgs = Val(cmd.ExecuteScalar & "").ToString()
                dr("TotalImages") = deptTotImgs

                ' Widths 16, 21, 18 and 15 right-align the figures after the department name; the
                ' name itself is not padded, so columns shift with name length.
                cnt = cnt.PadLeft(16, " ")
                docWithImgs = docWithImgs.PadLeft(21, " ")
                docWoImgs = docWoImgs.PadLeft(18, " ")
                deptTotImgs = deptTotImgs.PadLeft(15, " ")

                ' Unlike the other sections, the count goes in the third slot and the department
                ' name in the fourth.
                WriteConversionLog(0, String.Empty, Trim(cnt), dept, String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))

                WriteReportEntry(dept & cnt & docWithImgs & docWoImgs & deptTotImgs)

            Next
            WriteReportEntry("")
            mReportWriter.Flush()
        End If

        'Get counts by department
        dt = New DataTable

        ' Joins departments to their documents and images, so a department without any images does
        ' not appear in this table.
        SQL = "SELECT DeptName, COUNT(ImageID) AS ImageCount " & _
        "FROM Departments " & _
        "INNER JOIN Documents ON Departments.DeptID = Documents.DepartmentID " & _
        "INNER JOIN Images ON Documents.DocID = Images.DocID " & _
        "GROUP BY DeptName ORDER BY DeptName"

        cmd.CommandText = SQL
        daLocal.SelectCommand = cmd
        daLocal.Fill(dt)

        If dt.Rows.Count > 0 Then
            desc = "Image counts by department"
            WriteReportEntry(desc & ":")

            WriteReportEntry("Images        Department")
            For Each dr As Object In dt.Rows
                Dim cnt As String = Val(dr("ImageCount") & "").ToString()
                Dim dept As String = dr("DeptName")
                ' The count stays padded to 8 characters in both the report and the log entry; it
                ' is not trimmed for the log.
                cnt = cnt.PadLeft(8, " ")

                WriteConversionLog(0, String.Empty, cnt, dept, String.Empty, String.Empty, desc, ConversionSections.Images.ToString(), EventType.Record_Balancing.ToString().Replace("_", " "))
                WriteReportEntry(cnt & "       " & dept)
            Next
            WriteReportEntry("")
            mReportWriter.Flush()
        End If

        status.UpdateMessage("Getting duplicate doc numbers...", False)

        'Query for possible duplicate doc numbers
        dt = New DataTable

        ' Duplicates are found per DocNumber within one department name: "1001" twice under the
        ' same department gives a row with dupes 2, while "1001" once in each of two departments
        ' is not listed.
        SQL = "SELECT DocNumber, DeptName, COUNT(DocNumber) AS dupes FROM DOCUMENTS " & _
        "INNER JOIN Departments ON Documents.DepartmentID = Departments.DeptID " & _
        "GROUP BY DocNumber, DeptName " & _
        "HAVING COUNT(DocNumber) > 1 " & _
        "ORDER BY DocNumber"

        cmd.CommandText = SQL
        daLocal.SelectCommand = cmd
        daLocal.Fill(dt)

        If dt.Rows.Count > 0 Then
            desc = "Duplicate doc numbers"
            WriteReportEntry(desc & ":")
            WriteReportEntry("DocNumber           Department          Duplicates")
            For Each dr As Object In dt.Rows
                Dim docNum As String = dr("DocNumber")
                Dim deptName As String = dr("DeptName")
                Dim dupes As String = Val(dr("dupes") & "").ToString()

                docNum = docNum.PadRight(20, " ")
                deptName = deptName.PadRight(20, " ")
                ' The duplicate count is right-aligned in 3 characters after the two 20-character
                ' left-aligned columns.
                dupes = dupes.PadLeft(3, " ")

                ' These rows are logged with the event type "Duplicate Doc Numbers" instead of
                ' "Record Balancing", and the document number goes in the second slot.
                WriteConversionLog(0, Trim(docNum), Trim(deptName), dupes, String.Empty, String.Empty, desc, ConversionSections.Documents.ToString(), EventType.Duplicate_Doc_Numbers.ToString().Replace("_", " "))

                WriteReportEntry(docNum & deptName & dupes)
            Next
            WriteReportEntry("")
            mReportWriter.Flush()
        End If

        ' One fixed entry with section 0 and "Add Notes", written once after the duplicate
        ' section.
        WriteConversionLog(0, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, "Conversion Notes", 0, "Add Notes")

        status.UpdateMessage("Getting missing doc numbers...", False)

        dt2 = New DataTable
        ' A second command on the same connection runs the gap scan query, while the shared
        ' command is kept for the inserts inside the loop.
        scanCmd = New SqlCommand
        scanCmd.Connection = con
        SQL = "TRUNCATE TABLE ConvReviewMissingDocsDB"

        scanCmd.CommandText = SQL
        ' The gap table is emptied again right before the scan, so it holds only the rows this
        ' pass inserts.
        scanCmd.ExecuteNonQuery()
        ' Sorting by DepartmentID and then DocNumberPadded puts each department's numbers in
        ' padded order; the left join keeps documents that have no matching department row.
        SQL = "SELECT DocID, DocNumber, DepartmentID, RecordDateTime, DeptName, DocNumberPadded FROM Documents " & _
       "LEFT JOIN Departments ON Documents.DepartmentID = Departments.DeptID ORDER BY DepartmentID, DocNumberPadded"

        scanCmd.CommandText = SQL
        daLocal.SelectCommand = scanCmd
        ' The adapter fills the whole table before the loop starts, so no reader is left open
        ' while the loop executes inserts on the same connection.
        daLocal.Fill(dt2)

        Dim newNum As String

        'Put missing doc numbers in the ConvReviewMissingDocsDB table.
        status = New Status(dt2.Rows.Count)

        For Each dr As DataRow In dt2.Rows
            Dim missNum As String = dr("DocNumber") 'The doc num with the gap in it.

            status.incrementCount()
            status.UpdateStatus("Missing Doc# Check Doc#: " & missNum, False)

            ' Rows with an empty document number are counted for progress but not checked for
            ' gaps.
            If Not String.IsNullOrEmpty(missNum) Then
                Dim paddedNum = Trim(dr("DocNumberPadded"))

                Dim DocID As Integer = Val(dr("DocID") & "")
                Dim dept As Integer = Val(dr("DepartmentID") & "")
                Dim recdate As DateTime? = Nothing 'Date and time
                If Not IsDBNull(dr("RecordDateTime")) Then
                    recdate = dr("RecordDateTime")
                End If

                ' The department's number format decides how each number is split into fixed text
                ' and a numeric part below.
                Dim format As String = GetDocNumberFormat(con, dept)

                Dim minLeft As Integer = 0
                Dim beginText As String = String.Empty
                Dim nextNumber As String
                Dim newMissingDocNumber As String = String.Empty
                Dim digitText As String = String.Empty
                Dim fixedText As String = String.Empty
                Dim nextDigitText As String = String.Empty
                Dim nextFixedText As String = String.Empty
                Dim lenChars As String

                Try

                    ' For a format such as "AB[inc]" (longer than 5 characters and ending in "]"),
                    ' beginText is the text before the first "[" and minLeft is whatever remains
                    ' of the number after it; for "AB1023", beginText is "AB" and minLeft is 4.
                    If format.Contains("[inc]") Then
                        If format.Length > 5 AndAlso format.EndsWith("]") Then
                            beginText = format.Substring(0, format.IndexOf("["))
                            minLeft = missNum.Length - beginText.Length
                        End If
                    ElseIf format.Contains("[inc:") Then
                        If format.EndsWith("]") Then
                            lenChars = format.Substring(format.LastIndexOf(":") + 1, format.Length - format.LastIndexOf(":") - 2)
                            minLeft = Val(lenChars)
                        End If
                    End If

                    ' Numbers shorter than minLeft are skipped; with minLeft 0 every number is
                    ' checked, and in the prefix case the test always passes because minLeft was
                    ' taken from this number's own length.
                    If missNum.Length >= minLeft Then

                        'Only check Doc numbers equal to or longer the the standard format.
                        newMissingDocNumber = String.Empty

                        'nextnumber is the expected next document number in sequence
                        nextNumber = getNextDocNumber(con, missNum, paddedNum, dept)

                        'The expected next doc number must be there.
                        If Not String.IsNullOrEmpty(nextNumber) Then
                            'See if the Doc number text and the next doc # text match.
                            If Not String.IsNullOrEmpty(beginText) Then
                                ' With a prefix, both numbers are split at the prefix length:
                                ' "AB1023" gives fixed text "AB" and digits "1023", and a next
                                ' number "AB1027" gives "AB" and "1027".
                                fixedText = missNum.Substring(0, beginText.Length)
                                nextFixedText = nextNumber.Substring(0, beginText.Length)
                                digitText = Strings.Right(missNum, missNum.Length - beginText.Length)
                                nextDigitText = Strings.Right(nextNumber, nextNumber.Length - beginText.Length)
                            Else
                                ' Without a prefix, the split point is the last hyphen when one
                                ' exists: "2020-15" gives fixed text "2020-" and digits "15".
                                ' Otherwise the last minLeft characters are taken as digits: with
                                ' minLeft 6, "R000123" gives "R" and "000123". With minLeft 0, the
                                ' digit text is empty and the IsNumeric test below rejects the
                                ' row.
                                If missNum.Contains("-") Then
                                    fixedText = missNum.Substring(0, missNum.LastIndexOf("-") + 1)
                                    digitText = missNum.Substring((missNum.LastIndexOf("-") + 1), missNum.Length - (missNum.LastIndexOf("-") + 1))
                                Else
                                    digitText = Strings.Right(missNum, minLeft)
                                    fixedText = Strings.Left(missNum, missNum.Length - minLeft)
                                End If
                                If nextNumber.Contains("-") Then
                                    nextFixedText = nextNumber.Substring(0, nextNumber.LastIndexOf("-") + 1)
                                    nextDigitText = nextNumber.Substring((nextNumber.LastIndexOf("-") + 1), nextNumber.Length - (nextNumber.LastIndexOf("-") + 1))
                                Else
                                    nextDigitText = Strings.Right(nextNumber, minLeft)
                                    nextFixedText = Strings.Left(nextNumber, nextNumber.Length - minLeft)
                                End If
                            End If

                            Dim newDigits As Integer = 0

                            'If both sets of digits are numbers...
                            If IsNumeric(digitText) AndAlso IsNumeric(nextDigitText) Then

                                'If the doc number texts are the same and the next digits are more than one above the doc number digits...
                                If fixedText = nextFixedText AndAlso Val(nextDigitText) - Val(digitText) > 1 Then

                                    'increment the doc number digits, start a new doc number (newNum)
                                    newDigits = Val(digitText) + 1
                                    ' Only the first missing value is built, by adding one to the
                                    ' numeric part: 1023 gives "1024", so the expected number is
                                    ' "AB1024". The stored next number ("AB1027") shows how far
                                    ' the gap runs, and one review row covers the whole gap.
                                    newNum = (Val(digitText) + 1).ToString

                                    If newNum.Length < minLeft Then newNum = newNum.PadLeft(minLeft, "0")

                                    newMissingDocNumber = fixedText & newNum

                                    ' DocID and the department are Integers from Val and are
                                    ' appended as text; the numbers and the date go in as
                                    ' parameters, and Book, Page and VolCert are always stored as
                                    ' empty strings.
                                    SQL = "INSERT INTO ConvReviewMissingDocsDB (DocNumber, ExpectedNextDocNumber, NextDocNumber, RecordingDate, Book, Page, VolCert, DocID, DepartmentID) " &
                                    "VALUES (@DocNumber, @ExpectedNextDocNumber, @NextDocNumber, @RecordingDate, '', '', '', " & DocID & ", " & dept & ")"

                                    cmd.CommandText = SQL
                                    ' The shared command still carries parameters from the
                                    ' previous insert, so they are cleared before the four new
                                    ' ones are added.
                                    cmd.Parameters.Clear()
                                    cmd.Parameters.AddWithValue("@DocNumber", missNum)
                                    cmd.Parameters.AddWithValue("@ExpectedNextDocNumber", newMissingDocNumber)
                                    cmd.Parameters.AddWithValue("@NextDocNumber", nextNumber)
                                    ' A missing RecordDateTime is stored as an empty string;
                                    ' otherwise the date is converted with CStr in the current
                                    ' culture.
                                    cmd.Parameters.AddWithValue("@RecordingDate", If(recdate.HasValue, CStr(recdate.Value), String.Empty))
                                    cmd.ExecuteNonQuery()

                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
        Next

        ' Closing the StreamWriter also closes the FileStream under it, so the report file is
        ' released only here, after the gap scan has finished.
        mReportWriter.Close()
        cmd.Dispose()

        ' The confirmation appears only after all sections and the gap scan have finished, because
        ' the whole method runs on the calling thread.
        MessageBox.Show("Report Written")

    End Sub

End Module
