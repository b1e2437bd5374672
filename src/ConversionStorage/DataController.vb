' Turns each Domain object into a flat array of values whose order matches a fixed column list,
' and hands both to Insert or Update. These build the statement with bracketed column names and
' @p0, @p1, ... placeholders; NewCommand binds the values, and Execute runs the statement on a
' fresh connection. Reads go the other way: Fetch fills a DataTable from a parameterised SELECT
' and returns its first row, and the Get* methods copy that row into a new object, using Field so
' that NULL columns become Nothing. The only state the providers share is the connection string
' kept by CreateConnectionString.
Imports System.Data.SqlClient
Imports ConversionStorage.Domain

''' <summary>
''' Stores the Domain objects in the destination database through SqlClient. CreateConnectionString
''' must be called first; every call after that opens a connection of its own, runs one statement
''' and closes it again. Store* only inserts: callers read the new identity afterwards with
''' IDENT_CURRENT on their own connection. Update* writes every column back by the row's key, so
''' the object should come from the matching Get*.
''' The providers are Shared instances, not nested types, because files that import both this
''' class and ConversionStorage.Domain say "New MarriageParty" and must get the Domain type.
''' </summary>
Public Class DataController

    ''' <summary>
    ''' Stays empty until CreateConnectionString runs; a statement issued before then fails when its
    ''' connection is opened, because SqlConnection cannot open with no connection string.
    ''' </summary>
    Private Shared sConnectionString As String = String.Empty

    ''' <summary>
    ''' The providers hold no instance state, only constants and Shared helpers, so one instance of
    ''' each serves every caller.
    ''' </summary>
    Public Shared ReadOnly Documents As New DocumentStore
    Public Shared ReadOnly DocumentInstruments As New DocumentInstrumentStore
    Public Shared ReadOnly Parties As New PartyStore
    Public Shared ReadOnly legals As New LegalStore
    Public Shared ReadOnly relatedDocs As New RelatedDocStore
    Public Shared ReadOnly Images As New ImageStore
    Public Shared ReadOnly Instruments As New InstrumentStore
    Public Shared ReadOnly Subdivisions As New SubdivisionStore
    Public Shared ReadOnly Customers As New CustomerStore
    Public Shared ReadOnly receipt As New ReceiptStore
    Public Shared ReadOnly MarriageLicense As New MarriageLicenseStore
    Public Shared ReadOnly MarriageParty As New MarriagePartyStore
    Public Shared ReadOnly MarriageWitness As New MarriageWitnessStore
    Public Shared ReadOnly BirthAndDeath As New BirthAndDeathStore
    Public Shared ReadOnly CustomFieldValue As New CustomFieldValueStore
    Public Shared ReadOnly ConversionLogProvider As New ConversionLogStore
    Public Shared ReadOnly ConversionKeyProvider As New ConversionKeyStore

    ''' <summary>
    ''' Remembers the destination, in the same form as GlobalMethods.SQLCLIENT_CONSTR (Windows
    ''' authentication).
    ''' </summary>
    Public Shared Sub CreateConnectionString(ByVal server As String, ByVal database As String)
        ' The database is put in first and then the server; for server SQL01 and database Records
        ' the result is Data Source=SQL01;Initial Catalog=Records;Integrated Security=SSPI;.
        sConnectionString = Replace(Replace("Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;", "[database]", database), "[server]", server)
    End Sub

#Region " SQL helpers "

    ''' <summary>
    ''' Makes a command whose values are the parameters @p0, @p1, ... in order. Nothing (also an
    ''' empty Nullable) is sent as NULL.
    ''' </summary>
    Private Shared Function NewCommand(ByVal sql As String, ByVal values() As Object) As SqlCommand
        ' The connection belongs to the command but is not opened here; whoever uses the command
        ' opens and disposes it, as Execute and Fetch do.
        Dim cmd As New SqlCommand(sql, New SqlConnection(sConnectionString))
        For i As Integer = 0 To values.Length - 1
            ' Parameter names follow the array index, so values(0) becomes @p0. AddWithValue takes
            ' the SQL type from each value's .NET type, so a String goes as nvarchar and a Date as
            ' datetime.
            cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
        Next
        Return cmd
    End Function

    Private Shared Sub Execute(ByVal sql As String, ByVal values() As Object)
        ' Both the command and its connection are disposed when the block ends, even if the
        ' statement throws, so no connection stays open between calls.
        Using cmd As SqlCommand = NewCommand(sql, values), con As SqlConnection = cmd.Connection
            con.Open()
            ' The affected-row count is discarded, so an Update whose key matches no row passes
            ' without error.
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Inserts one row. columns is a comma-separated list of column names, one for each value.
    ''' </summary>
    Friend Shared Sub Insert(ByVal table As String, ByVal columns As String, ByVal ParamArray values() As Object)
        ' The split must give exactly as many names as there are values, in the same order,
        ' because the i-th column is bound to @pi, the i-th value.
        Dim names() As String = columns.Split(","c)
        Dim marks(names.Length - 1) As String
        For i As Integer = 0 To names.Length - 1
            ' Names are trimmed and wrapped in brackets, so "Code, Name" becomes [Code], [Name]
            ' with VALUES (@p0, @p1).
            names(i) = "[" & names(i).Trim & "]"
            marks(i) = "@p" & i
        Next
        Execute("INSERT INTO " & table & " (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", marks) & ")", values)
    End Sub

    ''' <summary>
    ''' Sets the listed columns of the row whose key column holds id.
    ''' </summary>
    Friend Shared Sub Update(ByVal table As String, ByVal key As String, ByVal id As Integer, ByVal columns As String, ByVal ParamArray values() As Object)
        ' For the five DocInstruments columns this gives SET [DocID] = @p0, ..., [VolCert] = @p4,
        ' and the key is compared with @p5.
        Dim names() As String = columns.Split(","c)
        For i As Integer = 0 To names.Length - 1
            names(i) = "[" & names(i).Trim & "] = @p" & i
        Next
        ' Grows the values by one slot past the last column, so the id lands at the index equal to
        ' the column count and matches the placeholder in the WHERE clause. ReDim Preserve makes a
        ' new array, so the caller's array keeps its length.
        ReDim Preserve values(names.Length)
        values(names.Length) = id
        ' Only the row whose key equals id is touched. Every listed column is overwritten, so a
        ' property left Nothing clears its column.
        Execute("UPDATE " & table & " SET " & String.Join(", ", names) & " WHERE [" & key & "] = @p" & names.Length, values)
    End Sub

    ''' <summary>
    ''' Returns the first row the query finds, or Nothing when it finds none.
    ''' </summary>
    Friend Shared Function Fetch(ByVal sql As String, ByVal ParamArray values() As Object) As DataRow
        ' adapter.Fill opens the closed connection itself and closes it again when done; the Using
        ' block then disposes it.
        Dim table As New DataTable
        Using cmd As SqlCommand = NewCommand(sql, values), con As SqlConnection = cmd.Connection, adapter As New SqlDataAdapter(cmd)
            adapter.Fill(table)
        End Using
        ' When several rows match, none of the queries has an ORDER BY, so which row comes first
        ' is up to the server; an empty result gives Nothing rather than an exception.
        If table.Rows.Count = 0 Then Return Nothing
        Return table.Rows(0)
    End Function

    ''' <summary>
    ''' The column's value, with NULL as Nothing so that it fits a nullable property.
    ''' </summary>
    Friend Shared Function Field(ByVal row As DataRow, ByVal column As String) As Object
        ' Checks for DBNull only. A non-null value is returned as the boxed column value, and the
        ' assignment into the typed property converts it.
        If IsDBNull(row(column)) Then Return Nothing
        Return row(column)
    End Function

#End Region

#Region " Providers "

    ''' <summary>
    ''' Documents. DocNumberPadded, which the gap report sorts and compares, is kept as DocNumber
    ''' zero-padded to 20 characters.
    ''' </summary>
    Public Class DocumentStore
        ''' <summary>
        ''' The order of these names must match the order of the Values array below, because Insert
        ''' and Update pair them by position; adding a column means adding it in both places at the
        ''' same spot.
        ''' </summary>
        Private Const Columns As String = "DocNumber, DocNumberPadded, DocumentDate, RecordDateTime, DepartmentID, CustomerID, ReceiptID, ReceivedFrom, ReturnTo, ReturnAdd1, ReturnAdd2, ReturnCity, ReturnState, ReturnZip, DateReturned, Pages, Notes, Consideration, Paid, MortgageAmount, UCCDesc, ReleasedBy, FileNumber, TitleNumber, CreateDateTime, CreatorID, LastModDateTime, LastModID, ValidatedDate, ExpirationDate, eRecorded"

        Private Shared Function Values(ByVal d As Document) As Object()
            ' DocNumber 1234 gives 00000000000000001234, and a missing number gives twenty zeros.
            ' A number already longer than 20 characters is kept whole, since PadLeft never
            ' shortens.
            Return {d.DocNumber, If(d.DocNumber, "").PadLeft(20, "0"c), d.DocumentDate, d.RecordDateTime, d.DepartmentID, d.CustomerID, d.ReceiptID, d.ReceivedFrom, d.ReturnTo, d.ReturnAdd1, d.ReturnAdd2, d.ReturnCity, d.ReturnState, d.ReturnZip, d.DateReturned, d.Pages, d.Notes, d.Consideration, d.Paid, d.MortgageAmount, d.UCCDesc, d.ReleasedBy, d.FileNumber, d.TitleNumber, d.CreateDateTime, d.CreatorID, d.LastModDateTime, d.LastModID, d.ValidatedDate, d.ExpirationDate, d.eRecorded}
        End Function

        ''' <summary>
        ''' Writes every column in Columns, including DocNumberPadded, which GetDocument does not
        ''' read back; the padded value is rebuilt from DocNumber on each store and update.
        ''' </summary>
        Public Sub StoreDocument(ByVal document As Document)
            Insert("Documents", Columns, Values(document))
        End Sub

        Public Sub UpdateDocument(ByVal document As Document)
            ' DocID is only the key and is never among the columns written.
            Update("Documents", "DocID", document.DocID, Columns, Values(document))
        End Sub

        Public Function GetDocument(ByVal docNumber As String, ByVal departmentID As Integer) As Document
            Dim r As DataRow = Fetch("SELECT * FROM Documents WHERE DocNumber = @p0 AND DepartmentID = @p1", docNumber, departmentID)
            If r Is Nothing Then Return Nothing
            ' DocID is copied from the row so that UpdateDocument can use it as the key; it is
            ' read directly, not through Field.
            Return New Document With {.DocID = r("DocID"), .DocNumber = Field(r, "DocNumber"), .DocumentDate = Field(r, "DocumentDate"),
                .RecordDateTime = Field(r, "RecordDateTime"), .DepartmentID = Field(r, "DepartmentID"), .CustomerID = Field(r, "CustomerID"),
                .ReceiptID = Field(r, "ReceiptID"), .ReceivedFrom = Field(r, "ReceivedFrom"), .ReturnTo = Field(r, "ReturnTo"),
                .ReturnAdd1 = Field(r, "ReturnAdd1"), .ReturnAdd2 = Field(r, "ReturnAdd2"), .ReturnCity = Field(r, "ReturnCity"),
                .ReturnState = Field(r, "ReturnState"), .ReturnZip = Field(r, "ReturnZip"), .DateReturned = Field(r, "DateReturned"),
                .Pages = Field(r, "Pages"), .Notes = Field(r, "Notes"), .Consideration = Field(r, "Consideration"), .Paid = Field(r, "Paid"),
                .MortgageAmount = Field(r, "MortgageAmount"), .UCCDesc = Field(r, "UCCDesc"), .ReleasedBy = Field(r, "ReleasedBy"),
                .FileNumber = Field(r, "FileNumber"), .TitleNumber = Field(r, "TitleNumber"), .CreateDateTime = Field(r, "CreateDateTime"),
                .CreatorID = Field(r, "CreatorID"), .LastModDateTime = Field(r, "LastModDateTime"), .LastModID = Field(r, "LastModID"),
                .ValidatedDate = Field(r, "ValidatedDate"), .ExpirationDate = Field(r, "ExpirationDate"), .eRecorded = Field(r, "eRecorded")}
        End Function
    End Class

    ''' <summary>DocInstruments, keyed by DocInstrumentID.</summary>
    Public Class DocumentInstrumentStore
        ''' <summary>
        ''' Property names differ from the columns here: DocumentId goes to DocID and InstrumentId
        ''' to InstrumentID, matched only by position against Values.
        ''' </summary>
        Private Const Columns As String = "DocID, InstrumentID, Book, Page, VolCert"

        Private Shared Function Values(ByVal i As DocumentInstrument) As Object()
            Return {i.DocumentId, i.InstrumentId, i.Book, i.Page, i.VolCert}
        End Function

        Public Sub StoreDocumentInstrument(ByVal docInstrument As DocumentInstrument)
            Insert("DocInstruments", Columns, Values(docInstrument))
        End Sub

        ''' <summary>
        ''' Rewrites all five columns of the row with this DocInstrumentID, DocID included, so the
        ''' object must still carry the document it belongs to.
        ''' </summary>
        Public Sub UpdateDocumentInstrument(ByVal docInstrument As DocumentInstrument)
            Update("DocInstruments", "DocInstrumentID", docInstrument.DocInstrumentID, Columns, Values(docInstrument))
        End Sub

        Public Function GetDocInstrument(ByVal docInstrumentID As Integer) As DocumentInstrument
            Dim r As DataRow = Fetch("SELECT * FROM DocInstruments WHERE DocInstrumentID = @p0", docInstrumentID)
            If r Is Nothing Then Return Nothing
            ' Reading DocInstrumentID from the row lets UpdateDocumentInstrument find the same row
            ' again.
            Return New DocumentInstrument With {.DocInstrumentID = r("DocInstrumentID"), .DocumentId = Field(r, "DocID"),
                .InstrumentId = Field(r, "InstrumentID"), .Book = Field(r, "Book"), .Page = Field(r, "Page"), .VolCert = Field(r, "VolCert")}
        End Function
    End Class

    ''' <summary>
    ''' Like the other stores with a single Store method, this writes the column list inline, and
    ''' the arguments that follow must give the values in the same order.
    ''' </summary>
    Public Class PartyStore
        Public Sub StoreParty(ByVal party As Party)
            Insert("Parties", "DocID, PartyName, PartyType, SortOrder", party.DocumentID, party.PartyName, party.PartyType, party.SortOrder)
        End Sub
    End Class

    ''' <summary>Legals. LegalSort is the Sort column.</summary>
    Public Class LegalStore
        Public Sub StoreLegal(ByVal l As Legal)
            Insert("Legals", "DocID, Sort, Legal, Notes, Lot, Block, Twp, Rge, Sec, SubdivisionID, CityID, AbstractNumber, SurveyName, Page, Custom1, Custom2, Custom3, LegalCompare",
                   l.DocID, l.LegalSort, l.Legal, l.Notes, l.Lot, l.Block, l.Twp, l.Rge, l.Sec, l.SubdivisionID, l.CityID, l.AbstractNumber, l.SurveyName, l.Page, l.Custom1, l.Custom2, l.Custom3, l.LegalCompare)
        End Sub
    End Class

    Public Class RelatedDocStore
        Public Sub StoreRelatedDoc(ByVal r As RelatedDocument)
            ' The related id, number, book and page are separate columns, so a link can be stored
            ' with only some of them set; the rest go in as NULL.
            Insert("RelatedDocs", "DocID, RelatedDocID, RelatedDocNumber, RelatedBook, RelatedPage", r.DocID, r.RelatedDocID, r.RelatedDocNumber, r.RelatedBook, r.RelatedPage)
        End Sub
    End Class

    Public Class ImageStore
        Public Sub StoreImage(ByVal image As Image)
            ' PageNumber, FileName and RelativePath are stored as given; nothing here checks the
            ' file or the page order.
            Insert("Images", "DocID, PageNumber, FileName, RelativePath", image.DocID, image.PageNumber, image.FileName, image.RelativePath)
        End Sub
    End Class

    Public Class InstrumentStore
        Public Sub StoreInstrument(ByVal instrument As Instrument)
            Insert("Instruments", "Code, Name", instrument.Code, instrument.Name)
        End Sub
    End Class

    ''' <summary>Subdivisions. Name and Code are the SubdivisionName and SubCode columns.</summary>
    Public Class SubdivisionStore
        Public Sub StoreSubdivision(ByVal s As Subdivision)
            Insert("Subdivisions", "SubdivisionName, SubCode, Description, CityID", s.Name, s.Code, s.Description, s.CityID)
        End Sub
    End Class

    Public Class CustomerStore
        Public Sub StoreCustomer(ByVal c As Customer)
            ' Thirteen columns and thirteen values, paired by position.
            Insert("Customers", "Name, Address1, Address2, City, State, Zip, Phone, Fax, EMail, Contact, Credit, Debit, ExternalID",
                   c.Name, c.Address1, c.Address2, c.City, c.State, c.Zip, c.Phone, c.Fax, c.EMail, c.Contact, c.Credit, c.Debit, c.ExternalID)
        End Sub
    End Class

    Public Class ReceiptStore
        Public Sub StoreReceipt(ByVal r As Receipt)
            Insert("Receipts", "ReceiptNumber, ReceiptDateTime, CreateDateTime, Amount", r.ReceiptNumber, r.ReceiptDateTime, r.CreateDateTime, r.Amount)
        End Sub
    End Class

    Public Class CustomFieldValueStore
        Public Sub StoreCustomFieldValue(ByVal v As CustomFieldValue)
            ' One row per field value, linked to its document by DocID and to its field by
            ' FieldID.
            Insert("CustomFieldValues", "FieldID, DocID, FieldValue", v.FieldID, v.DocID, v.FieldValue)
        End Sub
    End Class

    Public Class BirthAndDeathStore
        Public Sub StoreBirthAndDeath(ByVal b As BirthAndDeath)
            ' This order is not the order of the validator's setters: SSN and the two dates sit
            ' between Gender and City. Dates the validator dropped arrive as Nothing and are
            ' stored as NULL.
            Insert("BirthAndDeath", "DocID, RecordType, LastName, FirstName, MiddleName, Suffix, FatherName, MotherName, Gender, SSN, BirthDate, DeathDate, City, County, PlaceOfDeath, Cemetery, Plot, Informant",
                   b.DocID, b.RecordType, b.LastName, b.FirstName, b.MiddleName, b.Suffix, b.FatherName, b.MotherName, b.Gender, b.SSN, b.BirthDate, b.DeathDate, b.City, b.County, b.PlaceOfDeath, b.Cemetery, b.Plot, b.Informant)
        End Sub
    End Class

    ''' <summary>MarriageLicenses. ID is the LicenseID column.</summary>
    Public Class MarriageLicenseStore
        Private Const Columns As String = "LicenseNumber, DocID, RecordedDocID, ApplicationDate, MarriageDate, IssueDate, IssuedBy, IssuedByTitle, IssuedByCounty, CeremonyType, AreApplicantsRelated, MaritalStatus, HowRelated, CeremonyCity, CeremonyCounty, CeremonyState, ReturnedDate, ReturnedBy, ReturnedByTitle, ResidenceStreet, ResidenceCity, ResidenceState, ResidenceZip, HadCounciling, MarriageLocation, RecordedDate, RecordedBy, RecordeByTitle, FiveDayWaiver, ThreeDayWaiver, CeremonyPerformedBy, MailToStreet, MailToCity, MailToState, MailToZip, IsResident, MOMSApplicationID, MasterControlNumber, ContactEmailAddress, LastModDateTime"

        Private Shared Function Values(ByVal l As MarriageLicense) As Object()
            Return {l.LicenseNumber, l.DocID, l.RecordedDocID, l.ApplicationDate, l.MarriageDate, l.IssueDate, l.IssuedBy, l.IssuedByTitle, l.IssuedByCounty, l.CeremonyType, l.AreApplicantsRelated, l.MaritalStatus, l.HowRelated, l.CeremonyCity, l.CeremonyCounty, l.CeremonyState, l.ReturnedDate, l.ReturnedBy, l.ReturnedByTitle, l.ResidenceStreet, l.ResidenceCity, l.ResidenceState, l.ResidenceZip, l.HadCounciling, l.MarriageLocation, l.RecordedDate, l.RecordedBy, l.RecordeByTitle, l.FiveDayWaiver, l.ThreeDayWaiver, l.CeremonyPerformedBy, l.MailToStreet, l.MailToCity, l.MailToState, l.MailToZip, l.IsResident, l.MOMSApplicationID, l.MasterControlNumber, l.ContactEmailAddress, l.LastModDateTime}
        End Function

        Public Sub StoreLicense(ByVal license As MarriageLicense)
            Insert("MarriageLicenses", Columns, Values(license))
        End Sub

        Public Sub UpdateLicense(ByVal license As MarriageLicense)
            ' The object's ID, filled in by GetLicense, chooses the row, and it is never among the
            ' written columns.
            Update("MarriageLicenses", "LicenseID", license.ID, Columns, Values(license))
        End Sub

        Public Function GetLicense(ByVal licenseNumber As String) As MarriageLicense
            ' A license is found by its number alone, and the first match is used.
            Dim r As DataRow = Fetch("SELECT * FROM MarriageLicenses WHERE LicenseNumber = @p0", licenseNumber)
            If r Is Nothing Then Return Nothing
            Return New MarriageLicense With {.ID = r("LicenseID"), .LicenseNumber = Field(r, "LicenseNumber"), .DocID = Field(r, "DocID"),
                .RecordedDocID = Field(r, "RecordedDocID"), .ApplicationDate = Field(r, "ApplicationDate"), .MarriageDate = Field(r, "MarriageDate"),
                .IssueDate = Field(r, "IssueDate"), .IssuedBy = Field(r, "IssuedBy"), .IssuedByTitle = Field(r, "IssuedByTitle"),
                .IssuedByCounty = Field(r, "IssuedByCounty"), .CeremonyType = Field(r, "CeremonyType"), .AreApplicantsRelated = Field(r, "AreApplicantsRelated"),
                .MaritalStatus = Field(r, "MaritalStatus"), .HowRelated = Field(r, "HowRelated"), .CeremonyCity = Field(r, "CeremonyCity"),
                .CeremonyCounty = Field(r, "CeremonyCounty"), .CeremonyState = Field(r, "CeremonyState"), .ReturnedDate = Field(r, "ReturnedDate"),
                .ReturnedBy = Field(r, "ReturnedBy"), .ReturnedByTitle = Field(r, "ReturnedByTitle"), .ResidenceStreet = Field(r, "ResidenceStreet"),
                .ResidenceCity = Field(r, "ResidenceCity"), .ResidenceState = Field(r, "ResidenceState"), .ResidenceZip = Field(r, "ResidenceZip"),
                .HadCounciling = Field(r, "HadCounciling"), .MarriageLocation = Field(r, "MarriageLocation"), .RecordedDate = Field(r, "RecordedDate"),
                .RecordedBy = Field(r, "RecordedBy"), .RecordeByTitle = Field(r, "RecordeByTitle"), .FiveDayWaiver = Field(r, "FiveDayWaiver"),
                .ThreeDayWaiver = Field(r, "ThreeDayWaiver"), .CeremonyPerformedBy = Field(r, "CeremonyPerformedBy"), .MailToStreet = Field(r, "MailToStreet"),
                .MailToCity = Field(r, "MailToCity"), .MailToState = Field(r, "MailToState"), .MailToZip = Field(r, "MailToZip"),
                .IsResident = Field(r, "IsResident"), .MOMSApplicationID = Field(r, "MOMSApplicationID"), .MasterControlNumber = Field(r, "MasterControlNumber"),
                .ContactEmailAddress = Field(r, "ContactEmailAddress"), .LastModDateTime = Field(r, "LastModDateTime")}
        End Function
    End Class

    ''' <summary>MarriageParties, and their parents in MarriagePartyParents. ID is the PartyID column.</summary>
    Public Class MarriagePartyStore
        Private Const Columns As String = "LicenseID, Type, FirstName, MiddleName, LastName, MaidenName, Suffix, SSN, Street, City, State, Zip, POB, DOB, MarrigeCount, DateEnded, Education, College, EndReasonID, RaceID, ProofTypeID, BirthPlace, CourtType, PreviousMarriageLocation, ResidenceCounty, ProofDescription, BirthName, AltFirstName, AltMiddleName, AltLastName, HasFelonyConviction, FelonyLocation, ApproximateEndDate, IsFirstMarriage, PreviousPartner, Classification, Gender, ProofAge, RelatedToApplicant, DelinquentSupport, DivorcedLast30, EmailAddress, Telephone, BirthCounty, BirthCity, EitherMarried, OtherNotMarried, VoluntaryContribution"

        Private Shared Function Values(ByVal p As MarriageParty) As Object()
            Return {p.LicenseID, p.Type, p.FirstName, p.MiddleName, p.LastName, p.MaidenName, p.Suffix, p.SSN, p.Street, p.City, p.State, p.Zip, p.POB, p.DOB, p.MarrigeCount, p.DateEnded, p.Education, p.College, p.EndReasonID, p.RaceID, p.ProofTypeID, p.BirthPlace, p.CourtType, p.PreviousMarriageLocation, p.ResidenceCounty, p.ProofDescription, p.BirthName, p.AltFirstName, p.AltMiddleName, p.AltLastName, p.HasFelonyConviction, p.FelonyLocation, p.ApproximateEndDate, p.IsFirstMarriage, p.PreviousPartner, p.Classification, p.Gender, p.ProofAge, p.RelatedToApplicant, p.DelinquentSupport, p.DivorcedLast30, p.EmailAddress, p.Telephone, p.BirthCounty, p.BirthCity, p.EitherMarried, p.OtherNotMarried, p.VoluntaryContribution}
        End Function

        Public Sub StoreMarriageParty(ByVal party As MarriageParty)
            ' LicenseID must hold the license's stored key, because GetMarriageParty finds parties
            ' by it.
            Insert("MarriageParties", Columns, Values(party))
        End Sub

        Public Sub UpdateMarriageParty(ByVal party As MarriageParty)
            ' The key is the object's ID, filled by GetMarriageParty, so the usual sequence is
            ' get, change, then update.
            Update("MarriageParties", "PartyID", party.ID, Columns, Values(party))
        End Sub

        ''' <summary>A parent of a stored party (Type 1 father, 2 mother, 3 guardian).</summary>
        Public Sub StoreMarriagePartyParent(ByVal parent As MarriagePartyParent)
            ' Linked to its party only through PartyID; nothing here checks that the party row
            ' exists.
            Insert("MarriagePartyParents", "PartyID, Type, FirstName, MiddleName, LastName, FullName, MaidenName, POB, Location, Address, City, State, Zip",
                   parent.PartyID, parent.Type, parent.FirstName, parent.MiddleName, parent.LastName, parent.FullName, parent.MaidenName, parent.POB, parent.Location, parent.Address, parent.City, parent.State, parent.Zip)
        End Sub

        ''' <summary>The party of that license with that Type (1 groom, 2 bride), or Nothing.</summary>
        Public Function GetMarriageParty(ByVal licenseID As Integer?, ByVal type As Integer) As MarriageParty
            ' License and Type together pick the party; a second party with the same pair would be
            ' passed over, since only the first row is returned.
            Dim r As DataRow = Fetch("SELECT * FROM MarriageParties WHERE LicenseID = @p0 AND [Type] = @p1", licenseID, type)
            If r Is Nothing Then Return Nothing
            Return New MarriageParty With {.ID = r("PartyID"), .LicenseID = Field(r, "LicenseID"), .Type = Field(r, "Type"),
                .FirstName = Field(r, "FirstName"), .MiddleName = Field(r, "MiddleName"), .LastName = Field(r, "LastName"),
                .MaidenName = Field(r, "MaidenName"), .Suffix = Field(r, "Suffix"), .SSN = Field(r, "SSN"), .Street = Field(r, "Street"),
                .City = Field(r, "City"), .State = Field(r, "State"), .Zip = Field(r, "Zip"), .POB = Field(r, "POB"), .DOB = Field(r, "DOB"),
                .MarrigeCount = Field(r, "MarrigeCount"), .DateEnded = Field(r, "DateEnded"), .Education = Field(r, "Education"),
                .College = Field(r, "College"), .EndReasonID = Field(r, "EndReasonID"), .RaceID = Field(r, "RaceID"),
                .ProofTypeID = Field(r, "ProofTypeID"), .BirthPlace = Field(r, "BirthPlace"), .CourtType = Field(r, "CourtType"),
                .PreviousMarriageLocation = Field(r, "PreviousMarriageLocation"), .ResidenceCounty = Field(r, "ResidenceCounty"),
                .ProofDescription = Field(r, "ProofDescription"), .BirthName = Field(r, "BirthName"), .AltFirstName = Field(r, "AltFirstName"),
                .AltMiddleName = Field(r, "AltMiddleName"), .AltLastName = Field(r, "AltLastName"), .HasFelonyConviction = Field(r, "HasFelonyConviction"),
                .FelonyLocation = Field(r, "FelonyLocation"), .ApproximateEndDate = Field(r, "ApproximateEndDate"), .IsFirstMarriage = Field(r, "IsFirstMarriage"),
                .PreviousPartner = Field(r, "PreviousPartner"), .Classification = Field(r, "Classification"), .Gender = Field(r, "Gender"),
                .ProofAge = Field(r, "ProofAge"), .RelatedToApplicant = Field(r, "RelatedToApplicant"), .DelinquentSupport = Field(r, "DelinquentSupport"),
                .DivorcedLast30 = Field(r, "DivorcedLast30"), .EmailAddress = Field(r, "EmailAddress"), .Telephone = Field(r, "Telephone"),
                .BirthCounty = Field(r, "BirthCounty"), .BirthCity = Field(r, "BirthCity"), .EitherMarried = Field(r, "EitherMarried"),
                .OtherNotMarried = Field(r, "OtherNotMarried"), .VoluntaryContribution = Field(r, "VoluntaryContribution")}
        End Function
    End Class

    ''' <summary>MarriageWitnesses (witnesses and the officiant). ID is the WitnessID column.</summary>
    Public Class MarriageWitnessStore
        Private Const Columns As String = "LicenseID, Type, Name, FirstName, LastName, Title, CredentialsRecorded, Street, City, State, Zip, County, TelephoneNumber"

        Private Shared Function Values(ByVal w As MarriageWitness) As Object()
            Return {w.LicenseID, w.Type, w.Name, w.FirstName, w.LastName, w.Title, w.CredentialsRecorded, w.Street, w.City, w.State, w.Zip, w.County, w.TelephoneNumber}
        End Function

        ''' <summary>
        ''' Each witness is a separate insert on its own connection, so a failure part-way leaves
        ''' the witnesses before it stored and those after it not.
        ''' </summary>
        Public Sub StoreMarriageWitnesses(ByVal witnesses As IEnumerable(Of MarriageWitness))
            For Each w As MarriageWitness In witnesses
                Insert("MarriageWitnesses", Columns, Values(w))
            Next
        End Sub

        Public Sub UpdateMarriageWitness(ByVal witness As MarriageWitness)
            ' The 13 columns become @p0 to @p12 and WitnessID is @p13; the object should come from
            ' GetMarriageWitness so that ID is set.
            Update("MarriageWitnesses", "WitnessID", witness.ID, Columns, Values(witness))
        End Sub

        ''' <summary>The witness of that license with that name and Type, or Nothing.</summary>
        Public Function GetMarriageWitness(ByVal licenseID As Integer?, ByVal name As String, ByVal type As Integer) As MarriageWitness
            ' License, name and Type must all match, and the name is compared as stored, under the
            ' database's collation.
            Dim r As DataRow = Fetch("SELECT * FROM MarriageWitnesses WHERE LicenseID = @p0 AND [Name] = @p1 AND [Type] = @p2", licenseID, name, type)
            If r Is Nothing Then Return Nothing
            Return New MarriageWitness With {.ID = r("WitnessID"), .LicenseID = Field(r, "LicenseID"), .Type = Field(r, "Type"),
                .Name = Field(r, "Name"), .FirstName = Field(r, "FirstName"), .LastName = Field(r, "LastName"), .Title = Field(r, "Title"),
                .CredentialsRecorded = Field(r, "CredentialsRecorded"), .Street = Field(r, "Street"), .City = Field(r, "City"),
                .State = Field(r, "State"), .Zip = Field(r, "Zip"), .County = Field(r, "County"), .TelephoneNumber = Field(r, "TelephoneNumber")}
        End Function
    End Class

    ''' <summary>The ConversionLog table that the program creates. EventTime is the time of storing.</summary>
    Public Class ConversionLogStore
        Public Sub StoreConversionLog(ByVal log As ConversionLog)
            ' Now is read separately for each row, so logs stored by StoreConversionLogs carry
            ' slightly different times, in the order they were stored.
            Insert("ConversionLog", "DocID, DocNumber, ConversionSection, Type, EventTime, Comment, Exception, InnerException, OriginalValue, NewValue",
                   log.DocID, log.DocNumber, log.ConversionSection, log.Type, Now, log.Comment, log.Exception, log.InnerException, log.OriginalValue, log.NewValue)
        End Sub

        Public Sub StoreConversionLogs(ByVal logs As IEnumerable(Of ConversionLog))
            For Each log As ConversionLog In logs
                ' One connection per log, opened and closed in turn; an exception stops the loop
                ' and leaves the later logs unstored.
                StoreConversionLog(log)
            Next
        End Sub
    End Class

    ''' <summary>The ConversionKey table that the program creates.</summary>
    Public Class ConversionKeyStore
        Public Sub StoreConversionKey(ByVal key As ConversionKey)
            ' Each property that is Nothing goes in as NULL, as with the other inserts.
            Insert("ConversionKey", "DocID, DocumentID, Department, AttachmentID", key.DocID, key.DocumentID, key.Department, key.AttachmentID)
        End Sub
    End Class

#End Region

End Class

''' <summary>
''' Error kinds. The program stores CStr(ErrorType.Warning), that is its number, as a log's Type.
''' </summary>
Public Class enumStore
    Public Enum ErrorType
        Warning = 1
    End Enum
End Class
