''' <summary>
''' Exercises the main window's menu items and browse buttons: the reports, the check for documents
''' without images, the log viewer, the destination check, the browse dialogs, the date box and
''' Exit. Most tests share one destination built on first use by Converted, which runs the
''' instruments conversion and then inserts documents, an image, titles, a lien and a marriage
''' license with fixed numbers and dates, so the report counts are known in advance. OpenConverted
''' points the window at that database with a new log folder and saves the county the reports read.
''' Each click runs inside Answer, which presses OK on the message boxes it raises and returns their
''' captions and texts for comparison.
''' </summary>
Public Class MenuTests

    ''' <summary>
    ''' A destination converted once for the report and log tests: the instruments of
    ''' tests/data/instruments through Convert, then the rows the reports count, stored with INSERTs
    ''' so that their numbers and dates are exact (titles and liens have no section): three OPR
    ''' documents numbered R[inc:6] with a gap after R000101, one image, two titles, a lien and a
    ''' marriage license with both parties.
    ''' </summary>
    Private Shared ReadOnly Converted As New Lazy(Of String)(
        Function()
            ' Convert unticks chkInst again, so only the instruments section runs here.
            Dim database = Convert(DataFolder("instruments"), Open().chkInst)
            ' The OPR number format lets the balancing report expect R000102 after R000101;
            ' R000105 comes next instead, which gives the one missing-number row.
            Execute(database, "UPDATE Departments SET DocNumberFormat = @p0 WHERE DeptName = 'OPR'", "R[inc:6]")
            For Each doc In {({"R000100", #1/2/2020 10:00#, "WD"}), ({"R000101", #1/3/2020#, "MTG"}), ({"R000105", #3/4/2021 9:30#, "WD"})}
                ' Padding to 20 characters with zeros turns "R000100" into thirteen zeros followed
                ' by R000100. Every document goes to department 1 with ReceiptID 0.
                Execute(database, "INSERT INTO Documents (DocNumber, DocNumberPadded, RecordDateTime, DepartmentID, ReceiptID) VALUES (@p0, @p1, @p2, 1, 0)", doc(0), CStr(doc(0)).PadLeft(20, "0"c), doc(1))
                ' MAX(DocID) picks the document just inserted, since each document's instrument
                ' row is written before the next document; MIN(InstrumentID) chooses a single
                ' instrument when a code occurs more than once.
                Execute(database, "INSERT INTO DocInstruments (DocID, InstrumentID) SELECT MAX(DocID), (SELECT MIN(InstrumentID) FROM Instruments WHERE Code = @p0) FROM Documents", doc(2))
            Next
            ' Only DocID 1, R000100, has an image, which leaves two of the three documents without
            ' one.
            Execute(database, "INSERT INTO Images (DocID, PageNumber, FileName) VALUES (1, 1, @p0)", "R000100_1.tif")
            ' One title is cancelled and one is not, giving two titles with one cancelled.
            Execute(database, "INSERT INTO Titles (IssueDate, Cancelled) VALUES (@p0, 0), (@p1, 1)", #5/6/2019#, #7/8/2020#)
            Execute(database, "INSERT INTO TitleLiens DEFAULT VALUES")
            Execute(database, "INSERT INTO MarriageLicenses (LicenseNumber) VALUES (@p0)", "ML1")
            Execute(database, "INSERT INTO MarriageParties (LicenseID, Type, LastName) VALUES (1, 1, @p0), (1, 2, @p1)", "Groom", "Bride")
            Return database
        End Function)

    Private Shared Sub Execute(ByVal database As String, ByVal sql As String, ParamArray values() As Object)
        ' Each call opens its own connection with Windows authentication and runs a single
        ' statement.
        Using con As New SqlClient.SqlConnection($"Data Source={Server};Initial Catalog={database};Integrated Security=SSPI;"), cmd As New SqlClient.SqlCommand(sql, con)
            For i = 0 To values.Length - 1
                ' The values bind in order as @p0, @p1 and so on, with the parameter type inferred
                ' from each .NET value, so Date values go in as dates.
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Points the window at the converted destination and a new log folder, and keeps the county
    ''' for the reports (they read My.Settings) through File › SaveServer Settings.
    ''' </summary>
    Private Shared Function OpenConverted() As BrilaLio.frmMain
        ' The first access runs the whole conversion and its inserts; later tests reuse the same
        ' database.
        Dim database = Converted.Value
        Dim form = Open()
        form.txtDestSql.Text = Server
        form.txtDestDatabase.Text = database
        form.txtLogFolder.Text = NewFolder()
        form.txtProjectCounty.Text = "Adams"
        ' The saved county appears uppercased in the report headers, as ADAMS.
        form.SaveServerSettingsToolStripMenuItem1.PerformClick()
        Return form
    End Function

    Private Shared Function Report(ByVal form As BrilaLio.frmMain, ByVal name As String) As String
        ' OpenConverted gives each test a new log folder, so the report read here was written by
        ' this test.
        Return IO.File.ReadAllText(IO.Path.Combine(form.txtLogFolder.Text, name))
    End Function

    <Fact>
    Public Sub DocsWithoutImagesLogsEachDocumentThatHasNoImage()
        Dim form = OpenConverted()
        Dim shown = Answer(Sub() form.miDocsWithoutImages.PerformClick())

        ' The check shows one message box before it logs and one after, both counting the two
        ' documents without images.
        Assert.Equal({"Find Documents Without Images: There are 2 documents without images, now creating an error message for each one.",
                      "Find Documents Without Images: Done creating errors for the 2 documents without images."}, shown)
        Dim rows = Query(Converted.Value, "SELECT DocNumber FROM ConversionLog WHERE Comment = 'No Image Converted' ORDER BY DocNumber")
        Assert.Equal({"R000101", "R000105"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r(0)))
    End Sub

    <Fact>
    Public Sub BalancingReportWritesCountsAndTheMissingDocNumbers()
        Dim form = OpenConverted()
        Dim shown = Answer(Sub() form.BalancingReportToolStripMenuItem.PerformClick())

        ' The message box has an empty caption, so only ": " precedes its text.
        Assert.Equal({": Report Written"}, shown)
        Dim text = Report(form, "BalancingReport.txt")
        Assert.StartsWith("-------------- CONVERSION STATS FOR ADAMS ----------------", text)
        Assert.Contains("Number of Index Records Converted: 3", text)
        Assert.Contains("Number of Records without Images: 2", text)
        Dim logged = Query(Converted.Value, "SELECT NewValue FROM ConversionLog WHERE Type = 'Record Balancing' AND Comment = 'Total Images'")
        ' Exactly one Total Images row is logged, holding the single inserted image.
        Assert.Equal("1", logged.Rows.Cast(Of DataRow).Single()(0))
        Dim missing = Query(Converted.Value, "SELECT DocNumber, ExpectedNextDocNumber, NextDocNumber FROM ConvReviewMissingDocsDB").Rows.Cast(Of DataRow).Single()
        ' The gap after R000101 is recorded with the expected number R000102 and the number found
        ' next, R000105.
        Assert.Equal({"R000101", "R000102", "R000105"}, missing.ItemArray)
    End Sub

    <Fact>
    Public Sub BalancingReportOfADestinationWithoutDocumentsCountsNone()
        Dim form = Open()
        ' A new database holding only instruments has no documents, so the report counts zero; the
        ' messages are answered and ignored.
        Convert(DataFolder("instruments"), form.chkInst)
        Answer(Sub() form.BalancingReportToolStripMenuItem.PerformClick())

        Assert.Contains("Number of Index Records Converted: 0", Report(form, "BalancingReport.txt"))
    End Sub

    <Fact>
    Public Sub BalancingReportCountsADocumentWithoutARecordingDate()
        Dim form = Open()
        Dim database = Convert(DataFolder("instruments"), form.chkInst)
        ' The undated document sorts first and, with its image, falls in a year of its own.
        Execute(database, "INSERT INTO Documents (DocNumber, DocNumberPadded, RecordDateTime, DepartmentID, ReceiptID) VALUES (@p0, @p1, NULL, 1, 0), (@p2, @p3, @p4, 1, 0)",
                "R000200", "R000200".PadLeft(20, "0"c), "R000201", "R000201".PadLeft(20, "0"c), #6/7/2020#)
        ' The image goes to DocID 1, the first document in this new database, which is the undated
        ' one.
        Execute(database, "INSERT INTO Images (DocID, PageNumber, FileName) VALUES (1, 1, @p0)", "R000200_1.tif")
        Dim shown = Answer(Sub() form.BalancingReportToolStripMenuItem.PerformClick())

        Assert.Equal({": Report Written"}, shown)
        ' Splitting on both CRLF and LF makes the comparison independent of the line endings, and
        ' Contains on the array matches whole lines, so the bare "           1" is the line whose
        ' year label is empty.
        Dim lines = Report(form, "BalancingReport.txt").Split({vbCrLf, vbLf}, StringSplitOptions.None)
        Assert.Contains("Number of Index Records Converted: 2", lines)
        Assert.Contains("2020           1", lines)
        Assert.Contains("           1", lines)
    End Sub

    <Fact>
    Public Sub DocCountReportCountsDocumentsByInstrument()
        Dim form = OpenConverted()
        Dim shown = Answer(Sub() form.DocCountReportToolStripMenuItem.PerformClick())

        Assert.Equal({": Report Written"}, shown)
        Dim lines = Report(form, "DocCountsReport.txt").Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal("------------------- DOC COUNTS FOR ADAMS ------------------", lines(0))
        ' Skip(4) passes over the heading lines; the first and last words of each remaining line
        ' give the instrument code and its count, MTG 1 and WD 2 from the three inserted
        ' documents.
        Assert.Equal({"MTG 1", "WD 2"}, lines.Skip(4).Select(Function(l) l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)).Select(Function(w) w.First & " " & w.Last))
    End Sub

    <Fact>
    Public Sub MarriageLicenseReportCountsLicensesAndParties()
        Dim form = OpenConverted()
        Dim shown = Answer(Sub() form.MarriageLicenseReportToolStripMenuItem.PerformClick())

        Assert.Equal({": Marriage License Report Written"}, shown)
        Dim lines = Report(form, "MarriageLicenseBalancingReport.txt").Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal("------------------- MARRIAGE LICENSE COUNTS FOR ADAMS  ------------------", lines(0))
        ' Collapsing the column padding to single spaces makes the fifth nonempty line compare as
        ' three counts of 1.
        Assert.Equal("1 1 1", String.Join(" ", lines(4).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)))
    End Sub

    <Fact>
    Public Sub TitlesReportCountsTitlesAndLiens()
        Dim form = OpenConverted()
        Dim shown = Answer(Sub() form.TitlesReportToolStripMenuItem.PerformClick())

        Assert.Equal({": Titles Balancing Report Written"}, shown)
        Dim text = Report(form, "TitlesBalancingReport.txt")
        Assert.StartsWith("------------------- TITLES AND LIENS COUNTS FOR ADAMS ------------------", text)
        Assert.Contains("Number of Titles: 2", text)
        Assert.Contains("Number of cancelled titles: 1", text)
        Assert.Contains("Number of liens for titles: 1", text)
    End Sub

    <Fact>
    Public Sub ViewConversionLogShowsTheDestinationsLogRows()
        Dim form = OpenConverted()
        Dim shown As Integer
        ' The look action runs while the log window is still shown, before Answer closes it, so
        ' the grid's row count can be read.
        Answer(Sub() form.ViewConversionLogToolStripMenuItem.PerformClick(),
               Sub(log) shown = CType(log, Conversions.frmLog).grdLog.Rows.Count)

        ' The count is taken when asserting, so log rows other tests added to the shared database
        ' are counted on both sides.
        Assert.Equal(Query(Converted.Value, "SELECT COUNT(*) FROM ConversionLog").Rows(0)(0), shown)
        Assert.True(shown > 0)
    End Sub

    <Fact>
    Public Sub CheckDestinationTellsWhetherItConnects()
        Dim form = Open()
        form.txtDestSql.Text = Server
        form.txtDestDatabase.Text = NewDatabase()
        Dim good = Answer(Sub() form.CheckDestinationToolStripMenuItem1.PerformClick())
        ' A database name that cannot be found makes the same menu item show the failure message
        ' instead.
        form.txtDestDatabase.Text = "No/Such"
        Dim bad = Answer(Sub() form.CheckDestinationToolStripMenuItem1.PerformClick())

        Assert.Equal({"Connection successful: Successfully connected to database"}, good)
        Assert.Equal({"Database or server not found: Could not connect to database"}, bad)
    End Sub

    <Fact>
    Public Sub BrowseButtonsFillTheirBoxesFromTheDialogs()
        Dim form = Open()
        Dim folder = NewFolder()
        Dim file = IO.Path.Combine(folder, "IN_INST.txt")
        IO.File.WriteAllText(file, "InstNum")
        ' Both dialogs are preset, so pressing OK returns this folder and this file.
        form.dlgFolder.SelectedPath = folder
        form.dlgFile.FileName = file
        For Each button In {form.btnSrcBrowse, form.btnImageBrowse, form.btnDestImage, form.btnLog, form.btnFile}
            ' Each button's tab is selected before it is clicked.
            form.TabControl1.SelectedTab = CType(button.Parent, Windows.Forms.TabPage)
            Answer(Sub() button.PerformClick())
        Next

        ' The file button keeps only the file name in txtDataFile, not its full path.
        Assert.Equal({folder, folder, folder, folder, "IN_INST.txt"},
                     {form.txtSrcFiles.Text, form.txtSrcImages.Text, form.txtDestImages.Text, form.txtLogFolder.Text, form.txtDataFile.Text})
    End Sub

    <Fact>
    Public Sub DateBoxIsFormattedOnLeavingIt()
        Dim form = Open()
        ' Moving ActiveControl away from the date box makes it lose focus, which formats the eight
        ' digits 07041999 as 07/04/1999.
        form.ActiveControl = form.txtDate
        form.txtDate.Text = "07041999"
        form.ActiveControl = form.txtProjectCounty

        Assert.Equal("07/04/1999", form.txtDate.Text)
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        Dim form = Open()
        ' Exit closes and disposes the default instance, so the next Open receives a new one and
        ' runs its Load again.
        form.ExitToolStripMenuItem1.PerformClick()

        Assert.True(form.IsDisposed)
    End Sub

End Class
