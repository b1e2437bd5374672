' Drives the ConversionStorage providers against a fresh SQL Server database per test and reads
' the stored rows back as text for comparison. Connect names the new database as the providers'
' destination and opens a second connection that the GlobalMethods lookups use. Row flattens a
' query result into one comparable string. Child rows link through IDs read back after each Store
' call, so each test stores parents before their children. The last two tests check the
' ConversionLog table of a database made by Convert and the tables of one made by NewDatabase
' alone.
Imports System.Data.SqlClient
Imports ConversionStorage
Imports ConversionStorage.Domain

''' <summary>
''' Each group of ConversionStorage providers, used as the conversion uses them: Store* on the
''' providers' own connections, the new ID read back through GetNewRecordID on the program's
''' connection, then Get*, UpdateExisting*Fields and Update* as the "Update Records" mode does.
''' </summary>
Public Class StorageTests

    ''' <summary>A new database, set as the providers' destination, and an open connection to it.</summary>
    Private Function Connect(ByRef database As String) As SqlConnection
        ' The name goes back through ByRef so the test can query the database with Row after this
        ' connection has been disposed.
        database = NewDatabase()
        ' This must run before any Store call, because the providers open their own connections
        ' from this destination rather than using the returned connection.
        DataController.CreateConnectionString(Server, database)
        Dim con As New SqlConnection($"Data Source={Server};Initial Catalog={database};Integrated Security=SSPI;")
        con.Open()
        Return con
    End Function

    Private Function Row(ByVal database As String, ByVal sql As String) As String
        ' Rows are joined by "|" and columns by ",". Dates are cut to minutes, and a DBNull prints
        ' as nothing. For example, two party rows give "5,SMITH JOHN,1,1|5,BANK OF ADAMS,,".
        Return String.Join("|", Query(database, sql).Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray.Select(Function(v) If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd HH:mm"), v)))))
    End Function

    <Fact>
    Public Sub DocumentWithReceiptAndInstrumentIsStoredThenUpdated()
        Dim db As String = Nothing
        Using con = Connect(db)
            ' The receipt is stored first because the document row needs its ReceiptID.
            DataController.receipt.StoreReceipt(New Receipt With {.ReceiptNumber = "CO000001", .ReceiptDateTime = #3/4/2001#, .Amount = 12.5D})
            Dim receiptID = GlobalMethods.GetNewRecordID(con, "Receipts")
            Dim doc As New Document With {.DocNumber = "2001-7", .RecordDateTime = #3/4/2001 10:30:00 AM#, .DepartmentID = 1, .ReceiptID = receiptID,
                .Consideration = 100.25D, .Pages = 2, .CreateDateTime = #3/5/2001#, .LastModDateTime = #3/5/2001#, .eRecorded = True}
            DataController.Documents.StoreDocument(doc)
            Dim docID = GlobalMethods.GetNewRecordID(con, "Documents")
            DataController.DocumentInstruments.StoreDocumentInstrument(New DocumentInstrument With {.DocumentId = docID, .InstrumentId = 1, .Book = "12", .Page = "34"})

            ' The rerun's record: the stored receipt link stays, Notes and Consideration are taken.
            doc.ReceiptID = 0 : doc.Notes = "second run" : doc.Consideration = Nothing
            ' The stored document is fetched by number and department 1, the rerun's values are
            ' merged into it, and the merged record is written back.
            DataController.Documents.UpdateDocument(GlobalMethods.UpdateExistingDocFields(DataController.Documents.GetDocument("2001-7", 1), doc))
            ' GetDocInstrumentID finds the DocInstruments row that was stored for docID.
            Dim instrument = DataController.DocumentInstruments.GetDocInstrument(GlobalMethods.GetDocInstrumentID(con, docID))
            ' The incoming instrument carries no DocumentId. After the merge the row still belongs
            ' to document 1, while its InstrumentID becomes 2 and its Page becomes 35.
            DataController.DocumentInstruments.UpdateDocumentInstrument(GlobalMethods.UpdateExistingDocInstrumentFields(instrument,
                New DocumentInstrument With {.InstrumentId = 2, .Book = "12", .Page = "35"}))
        End Using
        ' DocNumberPadded is "2001-7" left-filled with zeros to 20 characters. The empty fourth
        ' column is the Consideration that the update cleared.
        Assert.Equal("1,000000000000002001-7,2001-03-04 10:30,,second run,2,True,CO000001,12.5,1,2,12,35",
                     Row(db, "SELECT d.DocID, DocNumberPadded, RecordDateTime, Consideration, Notes, Pages, eRecorded, ReceiptNumber, Amount, i.DocID, InstrumentID, Book, Page " &
                             "FROM Documents d JOIN Receipts r ON r.ReceiptID = d.ReceiptID JOIN DocInstruments i ON i.DocID = d.DocID"))
    End Sub

    <Fact>
    Public Sub PartiesAreStoredWithTypeAndOrder()
        Dim db As String = Nothing
        Using Connect(db)
            DataController.Parties.StoreParty(New Party With {.DocumentID = 5, .PartyName = "SMITH JOHN", .PartyType = 1, .SortOrder = 1})
            ' PartyType and SortOrder are left unset here, so they are stored as NULL and print as
            ' the two empty columns.
            DataController.Parties.StoreParty(New Party With {.DocumentID = 5, .PartyName = "BANK OF ADAMS"})
        End Using
        ' Ordering by PartyID keeps the order in which the parties were stored.
        Assert.Equal("5,SMITH JOHN,1,1|5,BANK OF ADAMS,,", Row(db, "SELECT DocID, PartyName, PartyType, SortOrder FROM Parties ORDER BY PartyID"))
    End Sub

    <Fact>
    Public Sub LegalIsStoredWithTheSubdivisionFoundByName()
        Dim db As String = Nothing
        Using con = Connect(db)
            DataController.Subdivisions.StoreSubdivision(New Subdivision With {.Name = "OAK HILLS", .Code = "OH"})
            ' The ID is looked up by the subdivision's name, so the join in the assert only
            ' matches if that lookup found the stored subdivision.
            Dim subID = GlobalMethods.GetSubID(con, "OAK HILLS")
            DataController.legals.StoreLegal(New Legal With {.DocID = 5, .LegalSort = 1, .Notes = "LOT 5 BLK 2 OAK HILLS", .Lot = "5", .Block = "2",
                .SubdivisionID = subID, .LegalCompare = 5000000002L})
        End Using
        Assert.Equal("5,1,LOT 5 BLK 2 OAK HILLS,5,2,5000000002,OAK HILLS,OH",
                     Row(db, "SELECT DocID, Sort, Notes, Lot, Block, LegalCompare, SubdivisionName, SubCode FROM Legals l JOIN Subdivisions s ON s.SubdivisionID = l.SubdivisionID"))
    End Sub

    <Fact>
    Public Sub MarriageLicenseWithPartiesParentsAndWitnessesIsStoredThenUpdated()
        Dim db As String = Nothing
        Using con = Connect(db)
            Dim license As New MarriageLicense With {.LicenseNumber = "M-12", .DocID = 5, .MarriageDate = #6/1/1990#, .CeremonyState = 3, .LastModDateTime = Now}
            DataController.MarriageLicense.StoreLicense(license)
            Dim licID = GlobalMethods.GetNewRecordID(con, "MarriageLicenses")
            Dim bride As New MarriageParty With {.LicenseID = licID, .Type = 2, .FirstName = "ANN", .LastName = "LEE", .DOB = #2/2/1970#}
            ' GetNewRecordID next returns the ID of the bride, because she is the last party
            ' stored. That is why both parents attach to ANN.
            GlobalMethods.StoreMarriageParties({New MarriageParty With {.LicenseID = licID, .Type = 1, .FirstName = "BOB", .LastName = "RAY"}, bride})
            Dim partyID = GlobalMethods.GetNewRecordID(con, "MarriageParties")
            ' The parents are given different Types so that ORDER BY pp.Type DESC in the assert
            ' lists MARY LEE before TOM LEE.
            GlobalMethods.StoreMarriagePartyParents(New List(Of MarriagePartyParent) From {
                New MarriagePartyParent With {.PartyID = partyID, .Type = 2, .FullName = "MARY LEE"},
                New MarriagePartyParent With {.PartyID = partyID, .Type = 1, .FullName = "TOM LEE"}})
            Dim witness As New MarriageWitness With {.LicenseID = licID, .Type = 1, .Name = "JO KING"}
            DataController.MarriageWitness.StoreMarriageWitnesses({witness})

            license.MarriageDate = #6/2/1990#
            ' The stored license is fetched by its number, and only MarriageDate differs from it;
            ' the assert expects 1990-06-02.
            DataController.MarriageLicense.UpdateLicense(GlobalMethods.UpdateExistingMarriageLicenseFields(DataController.MarriageLicense.GetLicense("M-12"), license))
            bride.MaidenName = "LEE" : bride.LastName = "RAY"
            ' The party is fetched by license and Type 2, so only the bride's row takes the new
            ' LastName and MaidenName.
            DataController.MarriageParty.UpdateMarriageParty(GlobalMethods.UpdateExistingMarriagePartyFields(DataController.MarriageParty.GetMarriageParty(licID, 2), bride))
            witness.Title = "CLERK"
            ' The witness is found by license, name and Type before its new Title is merged in.
            DataController.MarriageWitness.UpdateMarriageWitness(GlobalMethods.UpdateExistingMarriageWitnessFields(DataController.MarriageWitness.GetMarriageWitness(licID, "JO KING", 1), witness))
        End Using
        Assert.Equal("M-12,1990-06-02 00:00,3,ANN,RAY,LEE,1970-02-02 00:00,MARY LEE|M-12,1990-06-02 00:00,3,ANN,RAY,LEE,1970-02-02 00:00,TOM LEE",
                     Row(db, "SELECT LicenseNumber, MarriageDate, CeremonyState, p.FirstName, p.LastName, p.MaidenName, DOB, FullName FROM MarriageLicenses l " &
                             "JOIN MarriageParties p ON p.LicenseID = l.LicenseID JOIN MarriagePartyParents pp ON pp.PartyID = p.PartyID ORDER BY pp.Type DESC"))
        ' Both parties now read RAY: the groom was stored as RAY, and the bride was updated to
        ' RAY.
        Assert.Equal("1,RAY|2,RAY", Row(db, "SELECT Type, LastName FROM MarriageParties ORDER BY Type"))
        ' LicenseID 1 is the first license in the fresh database. The update changed Title and
        ' kept the witness's other fields.
        Assert.Equal("1,1,JO KING,CLERK", Row(db, "SELECT LicenseID, Type, Name, Title FROM MarriageWitnesses"))
    End Sub

    <Fact>
    Public Sub BirthAndDeathRecordIsStored()
        Dim db As String = Nothing
        Using Connect(db)
            DataController.BirthAndDeath.StoreBirthAndDeath(New BirthAndDeath With {.DocID = 5, .RecordType = "Death", .LastName = "LEE", .DeathDate = #1/9/1950#})
        End Using
        ' BirthDate was never set, so it is stored as NULL and prints empty.
        Assert.Equal("5,Death,LEE,,1950-01-09 00:00", Row(db, "SELECT DocID, RecordType, LastName, BirthDate, DeathDate FROM BirthAndDeath"))
    End Sub

    <Fact>
    Public Sub ImageIsStoredAndCountsAsAPageOfItsDocument()
        Dim db As String = Nothing
        Using con = Connect(db)
            DataController.Images.StoreImage(New Image With {.DocID = 5, .PageNumber = 1, .FileName = "00000001.tif", .RelativePath = "2001\03"})
            ' The image row is visible through the program's own connection straight after
            ' StoreImage, and it gives document 5 a page count of 1.
            Assert.True(GlobalMethods.ImageExists(con, 5, 1))
            Assert.Equal(1, GlobalMethods.GetDocPages(con, 5))
        End Using
        Assert.Equal("5,1,00000001.tif,2001\03", Row(db, "SELECT DocID, PageNumber, FileName, RelativePath FROM Images"))
    End Sub

    <Fact>
    Public Sub ConversionLogListGoesIntoTheTableConvertCreates()
        ' Convert returns the name of the database it filled, whose ConversionLog table the logs
        ' below are written into.
        Dim db = Convert(NewFolder())
        ' CStr of the enum value stores its number, which the assert reads as 1. The second log
        ' has no DocID, and the assert expects it stored as 0.
        DataController.ConversionLogProvider.StoreConversionLogs({
            New ConversionLog With {.DocID = 5, .DocNumber = "2001-7", .ConversionSection = "Documents", .Type = CStr(enumStore.ErrorType.Warning), .Comment = "Invalid date", .OriginalValue = "20011399"},
            New ConversionLog With {.DocNumber = "", .ConversionSection = "Legals", .Type = "Exception", .Exception = "boom"}})
        ' The filter drops the rows that Convert logged itself: only these two rows have the
        ' Documents and Legals sections with an EventTime.
        Assert.Equal("5,2001-7,Documents,1,Invalid date,20011399,|0,,Legals,Exception,,,boom",
                     Row(db, "SELECT DocID, DocNumber, ConversionSection, Type, Comment, OriginalValue, Exception FROM ConversionLog WHERE EventTime IS NOT NULL AND ConversionSection IN ('Documents', 'Legals') ORDER BY LogId"))
    End Sub

    <Fact>
    Public Sub NewDatabaseHasEveryTableTheProgramsSqlNames()
        Dim tables = Query(NewDatabase(), "SELECT table_name FROM information_schema.tables").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)))
        Dim named = "BookTypes BookVault Cities Customers Departments DeptInstruments DocInstruments Documents EventLogs FeeStructures " &
            "HistoricalIndexListings Images Instruments Legals MarriageEndReasons MarriageLicenses MarriageParties MarriagePartyParents MarriageProofTypes " &
            "MarriageRaces MarriageWitnesses Options Parties ReceiptItems Receipts RelatedDocs States Subdivisions TitleLiens Titles Transactions Users " &
            "ZipCodes BirthAndDeath CustomFieldValues"
        ' Except with a case-insensitive comparer leaves only the named tables that are missing,
        ' so extra tables in the database do not fail the test.
        Assert.Empty(named.Split(" "c).Except(tables, StringComparer.OrdinalIgnoreCase))
    End Sub

End Class
