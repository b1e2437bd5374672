''' <summary>
''' Drives the main window's Convert button against the documents sample folder and checks the
''' destination tables and the two text logs each run writes. The first test converts Documents
''' alone with a fee column set on modMain, and blanks it again in a Finally so later conversions do
''' not pick it up. The second converts Documents, then ticks Parties and Legals for a second press
''' into the same database, which works because Convert returns that database and the window keeps
''' its database and log folder boxes between presses. Rows flattens query results to strings so a
''' whole table compares in one Assert.Equal.
''' </summary>
Public Class DocumentsTests

    ''' <summary>Each row as its values joined by "|", dates as yyyy-MM-dd HH:mm, amounts with two decimals, NULL as "".</summary>
    Private Shared Function Rows(ByVal database As String, ByVal sql As String) As String()
        ' Each value is formatted by its runtime type: a Date such as 14 March 2020 10:15 becomes
        ' "2020-03-14 10:15", a Decimal 25.5 becomes "25.50", and a DBNull prints as "", so a NULL
        ' column shows as an empty field between two bars.
        Return Query(database, sql).Rows.Cast(Of DataRow).Select(
            Function(r) String.Join("|", r.ItemArray.Select(Function(v) If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd HH:mm"), If(TypeOf v Is Decimal, CDec(v).ToString("0.00"), v.ToString))))).ToArray
    End Function

    Private Shared Function LogText(ByVal form As BrilaLio.frmMain, ByVal name As String) As String
        ' Reads from the log folder the latest Convert put in txtLogFolder, so it must run before
        ' another Convert replaces that folder.
        Return IO.File.ReadAllText(IO.Path.Combine(form.txtLogFolder.Text, name))
    End Function

    ' IN_INST.txt: WD and MARLIC are translated by PelrinorDocTranslations.txt, ZZZ is not and
    ' falls back to MISC; the first row's Book 0012 and Volume 5 go to Book and VolCert; the last
    ' row has no filing date and an InstDate not in MM/dd/yyyy.
    <Fact>
    Public Sub DocumentsConvertWithTranslatedTypesFeesAndLoggedProblems()
        Dim form = Open()
        ' feeField is a shared module variable, so it stays set for every conversion until the
        ' Finally sets it back to an empty string.
        modMain.feeField = "Fee1"
        Dim database As String
        Try
            database = Convert(DataFolder("documents"), form.chkDocs)
        Finally
            modMain.feeField = ""
        End Try

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        ' Blank fields are NULL columns; the third document, having no filing date, gets
        ' 1800-01-01 as its RecordDateTime.
        Assert.Equal({"2020000101|MISC|2020-03-10 00:00|2020-03-14 10:15||2020-03-20 00:00|TX|2|25.50|1|12|34|5",
                      "2020000102|MLI|2020-03-15 00:00|2020-03-15 11:00||||1|0.00|0|||",
                      "2020000103|MISC||1800-01-01 00:00||||0|0.00|0|||"},
                     Rows(database, "SELECT d.DocNumber, i.Code, d.DocumentDate, d.RecordDateTime, d.ValidatedDate, d.DateReturned, d.ReturnState, d.Pages, d.Paid, d.ReceiptID, di.Book, di.Page, di.VolCert " &
                                    "FROM Documents d JOIN DocInstruments di ON di.DocID = d.DocID JOIN Instruments i ON i.InstrumentID = di.InstrumentID ORDER BY d.DocNumber"))
        Assert.Equal({"1|2020000101", "2|2020000102", "3|2020000103"}, Rows(database, "SELECT DocID, DocumentID FROM ConversionKey ORDER BY DocID"))
        Assert.Equal({"CO000001|25.50|1"}, Rows(database, "SELECT r.ReceiptNumber, r.Amount, t.DocID FROM Receipts r JOIN Transactions t ON t.ReceiptID = r.ReceiptID"))
        Assert.Equal({"2020000102|2|1|PETER|ROE", "2020000102|2|2|ANNA|ROE"},
                     Rows(database, "SELECT l.LicenseNumber, l.RecordedDocID, p.Type, p.FirstName, p.LastName FROM MarriageLicenses l JOIN MarriageParties p ON p.LicenseID = l.LicenseID ORDER BY p.Type"))
        ' ConversionLog brackets the run and its section with start and end rows, and only the
        ' third document's two problems fall between them, each with its original source value.
        Assert.Equal({"|Start Conversion|", "|Start Section|", "2020000103|Invalid DocType|ZZZ", "2020000103|Invalid Date|3/5/2020", "|End Section|", "|End Conversion|"},
                     Rows(database, "SELECT DocNumber, Type, OriginalValue FROM ConversionLog ORDER BY LogId"))
        ' The blank filing date is written to the text log only, and Contains is used because the
        ' fallback date follows the matched text.
        Assert.Contains("Doc#: 2020000103 DocType: MISC Blank Filing Date using: ", LogText(form, "ConversionLog.txt"))
        ' RemoveEmptyEntries drops the trailing newline and any blank lines, so the file compares
        ' line by line.
        Assert.Equal({"Line 3 Blank Source Doc Type Old:  New: MISC",
                      "Doc#: 2020000101 DocType Translated from: WD to MISC",
                      "Doc#: 2020000102 DocType Translated from: MARLIC to MLI",
                      "Doc#: 2020000103 Invalid DocType with no translation value: ZZZ"},
                     LogText(form, "DocumentsConversionLog.txt").Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    ' The documents are converted first, then Parties and Legals are ticked alone on a second run
    ' against the same database.
    <Fact>
    Public Sub PartiesAndLegalsConvertForDocumentsConvertedBefore()
        Dim form = Open()
        ' Convert has already unticked chkDocs, so the second press runs Parties and Legals alone
        ' into the same database and log folder.
        Dim database = Convert(DataFolder("documents"), form.chkDocs)
        form.chkNames.Checked = True
        form.chkLegal.Checked = True
        Try
            form.btnConvert.PerformClick()
        Finally
            form.chkNames.Checked = False
            form.chkLegal.Checked = False
        End Try

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        ' Document 1 has two parties of type 1, sorted 1 and 2, and one of type 2; document 2 has
        ' one of each.
        Assert.Equal({"1|SMITH JOHN-TR|1|1", "1|SMITH MARY|1|2", "1|DOE JANE|2|1", "2|ROE ANNA|1|1", "2|ROE PETER|2|1"},
                     Rows(database, "SELECT DocID, PartyName, PartyType, SortOrder FROM Parties ORDER BY DocID, PartyType, SortOrder"))
        Assert.Equal({"1|1|5|3|||OAK HEIGHTS", "1|2|||4N|12|", "3|1|7|1234|||", "3|2|||||OAK HEIGHTS"},
                     Rows(database, "SELECT l.DocID, l.Sort, l.Lot, l.Block, l.Twp, l.Sec, s.SubdivisionName FROM Legals l LEFT JOIN Subdivisions s ON s.SubdivisionID = l.SubdivisionID ORDER BY l.LegalID"))
        ' OAK HEIGHTS is named on two legals yet is stored once, so both legals share
        ' SubdivisionID 1.
        Assert.Equal({"1|OAK HEIGHTS"}, Rows(database, "SELECT SubdivisionID, SubdivisionName FROM Subdivisions"))
        ' Excluding the Documents section leaves just the second run's section rows, Parties
        ' before Legals.
        Assert.Equal({"Start Section|Parties", "End Section|Parties", "Start Section|Legals", "End Section|Legals"},
                     Rows(database, "SELECT Type, ConversionSection FROM ConversionLog WHERE Type LIKE '% Section' AND ConversionSection <> 'Documents' ORDER BY LogId"))
        Dim log = LogText(form, "ConversionLog.txt")
        Assert.Contains("Converting parties...", log)
        ' The Legals assertion above still expects a row for document 3 with Block 1234, while the
        ' log names the five-character value 12345.
        Assert.Contains("Doc#: 2020000103 Block Longer than 4 Characters: 12345", log)
    End Sub

End Class
