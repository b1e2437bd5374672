' Looks up integer keys in a SQL Server schema of documents, instruments, receipts, marriage
' licences, customers, places and folders, and holds the connection strings and shared writer
' handles that the rest of the program reads. Each lookup takes an already-open connection from
' the caller, builds one SELECT by joining the caller's values into the SQL text, reads a single
' scalar and turns it into an Integer, giving 0 when nothing matches. SharedConnection alone opens
' a connection itself: it builds an OLE DB string from SQL_CONSTR and the server and database read
' from frmMain. Overloads differ only in the extra columns they filter on.
Partial Public Module GlobalMethods

#Region "Connection Strings"

    ''' <summary>
    ''' The bracketed tokens are placeholders for Replace; SharedConnection fills [server] and
    ''' [database] in this one, and the other templates are only stored here.
    ''' </summary>
    Public Const SQL_CONSTR As String = "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;Initial Catalog=[database];Data Source=[server];"
    Public Const SQLCLIENT_CONSTR As String = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
    Public Const JET_CONSTR As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=[FilePath]\[Database];"
    Public Const ACE_CONSTR As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=[FilePath]\[Database];Persist Security Info=False;"
    ''' <summary>
    ''' Ends at "dbq=" so the caller appends the folder path; unlike TEXT_CONSTREX it carries no
    ''' [path] token to replace.
    ''' </summary>
    Public Const TEXT_CONSTR As String = "Driver={Microsoft Text-Treiber (*.txt; *.csv)};dbq="
    Public Const TEXT_CONSTREX As String = "Driver={Microsoft Text Driver (*.txt; *.csv)};dbq=[path];Extended properties='text;HDR=YES;IMEX=1'"
    Public Const VFP_CONSTR = "Driver={Microsoft dBASE Driver (*.dbf)};DriverID=277;Dbq="
    Public Const VFP_OLEDB_CONSTR = "Provider=vfpoledb;Data Source=C:\MyDataDirectory\;Collating Sequence=general;"
    Public Const ORCL_CONSTR As String = "Data Source=(DESCRIPTION=(ADDRESS_LIST=(ADDRESS=(PROTOCOL=TCP)(HOST=[server])(PORT=1521)))(CONNECT_DATA=(SERVER=DEDICATED)(SERVICE_NAME=[database])));User Id=RECORDER;Password=[password];"
    Public Const DSN_CONSTR As String = "DSN=RECO;Uid=RECORDER;Pwd=[password];"

    ''' <summary>
    ''' Module field initializers run once, when the module is first touched, so these capture
    ''' whatever the text boxes held then; later edits on the form are not seen by SharedConnection.
    ''' </summary>
    Private sSvr As String = frmMain.txtSharedServer.Text
    Private sDb As String = frmMain.txtDestDatabase.Text
    ''' <summary>
    ''' Keeps the last string built for the shared connection.
    ''' </summary>
    Private sSharedConStr As String = String.Empty
    Private _sharedConnection As OleDb.OleDbConnection

    ''' <summary>
    ''' Returns one connection object reused for the life of the module, reopening it whenever it is
    ''' found closed, so callers should not dispose it.
    ''' </summary>
    Public ReadOnly Property SharedConnection As OleDb.OleDbConnection
        Get
            ' Created on first use: Mono has no OLE DB, and a module field would fail every caller.
            If _sharedConnection Is Nothing Then _sharedConnection = New OleDb.OleDbConnection
            ' The string is rebuilt only while the connection is not open, because an open
            ' connection keeps its string. If either name is empty the string is left as it was,
            ' empty on the first call, and the Open below then raises an exception.
            If Not String.IsNullOrEmpty(sSvr) AndAlso Not String.IsNullOrEmpty(sDb) AndAlso _sharedConnection.State <> ConnectionState.Open Then
                ' Database is replaced before server. With sDb "Recs" and sSvr "SQL01" the tail
                ' becomes "Initial Catalog=Recs;Data Source=SQL01;".
                sSharedConStr = Replace(Replace(GlobalMethods.SQL_CONSTR, "[database]", sDb), "[server]", sSvr)
                _sharedConnection.ConnectionString = sSharedConStr
            End If

            ' Only the Closed state triggers Open; a connection already open is handed back
            ' unchanged.
            If _sharedConnection IsNot Nothing AndAlso _sharedConnection.State = ConnectionState.Closed Then
                _sharedConnection.Open()
                Debug.WriteLine("Reopening connection!")
            End If

            Return _sharedConnection
        End Get
    End Property

    Public ConnectedToDB As Boolean
#End Region

#Region "Log Files"
    ''' <summary>
    ''' The writer and stream fields come in pairs and are only declared here; opening, writing and
    ''' closing them is left to other code.
    ''' </summary>
    Friend mLogFileStreamWriter As System.IO.StreamWriter
    Friend mLogFileFileStream As System.IO.FileStream

    Friend mDocumentLogFileStreamWriter As System.IO.StreamWriter
    Friend mDocumentLogFileFileStream As System.IO.FileStream

    Friend mReportFile As System.IO.FileStream
    Friend mReportWriter As System.IO.StreamWriter
    Friend mDataFile As System.IO.FileStream
    Friend mDataWriter As System.IO.StreamWriter


    Friend mWarning As Boolean
#End Region

#Region "System Tables"

    ''' <summary>
    ''' Every lookup below follows this shape and returns the DocID of the first row the server
    ''' sends back, because ExecuteScalar reads only the first column of the first row. Without an
    ''' ORDER BY, which of several matching rows comes first is not fixed.
    ''' </summary>
    Public Function GetKeyId(ByVal con As SqlClient.SqlConnection, ByVal doc As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        ' The document identifier is passed through SqlSafe and then wrapped in single quotes, so
        ' it is compared as text.
        sMatch = "SELECT DocID FROM ConversionKey WHERE DocumentID = '" & SqlSafe(doc) & "'"
        cmdMatch.CommandText = sMatch
        ' ExecuteScalar yields Nothing for no row or DBNull for a NULL value; joining either with
        ' "" gives "", and Val("") is 0, so a miss returns 0 rather than failing. A value of 42
        ' becomes "42", then 42. Val returns a Double that is narrowed to Integer, so a number
        ' beyond the Integer range raises an overflow.
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Same as the one-argument GetKeyId but narrowed by department name, so the same DocumentID
    ''' under two departments can be told apart.
    ''' </summary>
    Public Function GetKeyId(ByVal con As SqlClient.SqlConnection, ByVal doc As String, ByVal dept As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT DocID FROM ConversionKey WHERE DocumentID = '" & SqlSafe(doc) & "' AND Department = '" & SqlSafe(dept) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Matches Documents by document number alone; the next overload also filters on department.
    ''' </summary>
    Public Function GetDocID(ByVal con As SqlClient.SqlConnection, ByVal DocNum As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT DocID FROM Documents WHERE DocNumber = '" & SqlSafe(DocNum) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    Public Function GetDocID(ByVal con As SqlClient.SqlConnection, ByVal DocNum As String, ByVal dept As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        ' The department is an Integer and is appended without quotes, giving for example "AND
        ' DepartmentID = 3".
        sMatch = "SELECT DocID FROM Documents WHERE DocNumber = '" & SqlSafe(DocNum) & "' AND DepartmentID = " & dept
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Returns the DocInstruments row that joins this document to this instrument, or 0 when the
    ''' pair has no row.
    ''' </summary>
    Public Function GetDocInstrumentID(ByVal con As SqlClient.SqlConnection, ByVal doc As Integer, ByVal inst As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT DocInstrumentID FROM DocInstruments WHERE DocID = " & doc & " AND InstrumentID = " & inst
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Without an instrument filter this gives whichever DocInstruments row comes first for the
    ''' document.
    ''' </summary>
    Public Function GetDocInstrumentID(ByVal con As SqlClient.SqlConnection, ByVal doc As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT DocInstrumentID FROM DocInstruments WHERE DocID = " & doc
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function


    ''' <summary>
    ''' Book and Page are both compared as quoted text, so "12" and "012" are different values.
    ''' </summary>
    Public Function GetRelatedDocID(ByVal con As SqlClient.SqlConnection, ByVal bk As String, ByVal pg As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT DocID FROM DocInstruments WHERE Book = '" & SqlSafe(bk) & "' AND Page = '" & SqlSafe(pg) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Maps an instrument to a department through DeptInstruments; if the instrument is listed
    ''' under more than one department, only the first row is used.
    ''' </summary>
    Public Function GetDepartmentIDFromInstrument(ByVal con As SqlClient.SqlConnection, ByVal inst As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT DeptID FROM DeptInstruments WHERE InstrumentID = " & inst
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Reads the department column stored on the Documents row; 0 means no such document or a NULL
    ''' department.
    ''' </summary>
    Public Function GetDocDepartment(ByVal con As SqlClient.SqlConnection, ByVal id As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT DepartmentID FROM Documents WHERE DocID = " & id
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' The trailing space inside the SQL text has no effect on the match.
    ''' </summary>
    Public Function GetReceiptID(ByVal con As SqlClient.SqlConnection, ByVal RecNum As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT ReceiptID FROM Receipts WHERE ReceiptNumber = '" & SqlSafe(RecNum) & "' "
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Reads LicenseID from MarriageLicenses, while GetMLDocID below uses the same filter to read
    ''' the DocID stored on that licence.
    ''' </summary>
    Public Function GetLicenceID(ByVal con As SqlClient.SqlConnection, ByVal num As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT LicenseID FROM MarriageLicenses WHERE LicenseNumber = '" & SqlSafe(num) & "' "
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    Public Function GetMLDocID(ByVal con As SqlClient.SqlConnection, ByVal num As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT DocID FROM MarriageLicenses WHERE LicenseNumber = '" & SqlSafe(num) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Matches a party by licence key and a numeric Type; both are Integers joined straight into
    ''' the SQL.
    ''' </summary>
    Public Function GetMarriagePartyID(ByVal con As SqlClient.SqlConnection, ByVal lic As Integer, ByVal type As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT PartyID FROM MarriageParties WHERE LicenseId = " & lic & " AND Type = " & type
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Follows a document to its receipt through the ReceiptID column on Documents.
    ''' </summary>
    Public Function GetReceiptIdFromDocument(ByVal con As SqlClient.SqlConnection, ByVal docid As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT ReceiptID FROM Documents WHERE DocID = " & docid
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' A receipt with several items yields only the first ReceiptItemID returned.
    ''' </summary>
    Public Function GetReceiptItemID(ByVal con As SqlClient.SqlConnection, ByVal rcpt As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT ReceiptItemID FROM ReceiptItems WHERE ReceiptID = " & rcpt
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Matches on the book type's TypeName text.
    ''' </summary>
    Public Function GetBookTypeID(ByVal con As SqlClient.SqlConnection, ByVal Book As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT BookTypeID FROM BookTypes WHERE TypeName = '" & SqlSafe(Book) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Code and Name lookups hit the same Instruments table; GetInstIDByCode matches the Code
    ''' column and GetInstIDByName below matches Name.
    ''' </summary>
    Public Function GetInstIDByCode(ByVal con As SqlClient.SqlConnection, ByVal Inst As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT InstrumentID FROM Instruments WHERE Code = '" & SqlSafe(Inst) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    Public Function GetInstIDByName(ByVal con As SqlClient.SqlConnection, ByVal Inst As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT InstrumentID FROM Instruments WHERE Name = '" & SqlSafe(Inst) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Reverse of GetDocInstrumentID: gives the InstrumentID from the first DocInstruments row for
    ''' the document.
    ''' </summary>
    Public Function GetInstIDFromDoc(ByVal con As SqlClient.SqlConnection, ByVal doc As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT InstrumentID FROM DocInstruments WHERE DocID = " & doc
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' This overload finds a top-level folder only. The filter uses IS NULL because "ParentID =
    ''' NULL" is never true in SQL, so top-level rows could not be found that way.
    ''' </summary>
    Public Function GetBookVaultFolderID(ByVal con As SqlClient.SqlConnection, ByVal folder As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT BookVaultID FROM BookVault WHERE Name = '" & SqlSafe(folder) & "' AND ParentID IS NULL"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Top-level lookup in HistoricalIndexListings, built the same way as the BookVault one above.
    ''' </summary>
    Public Function GetHistoricalFolderID(ByVal con As SqlClient.SqlConnection, ByVal folder As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT HistoricalIndexListingID FROM HistoricalIndexListings WHERE Name = '" & SqlSafe(folder) & "' AND ParentID IS NULL"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Finds a child folder by name under a given parent key. Walking a path means calling the
    ''' top-level overload first and then this one with each returned ID. A parent of 0 normally
    ''' matches nothing and returns 0.
    ''' </summary>
    Public Function GetBookVaultFolderID(ByVal con As SqlClient.SqlConnection, ByVal folder As String, ByVal parent As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT BookVaultID FROM BookVault WHERE Name = '" & SqlSafe(folder) & "' AND ParentID = " & parent
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Child-folder lookup for HistoricalIndexListings, mirroring the BookVault overload.
    ''' </summary>
    Public Function GetHistoricalFolderID(ByVal con As SqlClient.SqlConnection, ByVal folder As String, ByVal parent As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT HistoricalIndexListingID FROM HistoricalIndexListings WHERE Name = '" & SqlSafe(folder) & "' AND ParentID = " & parent
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    Public Function GetFeeStructureID(ByVal con As SqlClient.SqlConnection, ByVal fee As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        ' Square brackets quote the column name in T-SQL so it is read as an identifier.
        sMatch = "SELECT FeeStructureID FROM FeeStructures WHERE [Name] = '" & SqlSafe(fee) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Matches on Page alone, with no Book filter, so equal page values in different books all
    ''' qualify and the first row wins.
    ''' </summary>
    Public Function GetTitleDocByPage(ByVal con As SqlClient.SqlConnection, ByVal page As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT DocID FROM DocInstruments WHERE [Page] = '" & SqlSafe(page) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Takes an OLE DB connection, for example the one from SharedConnection, unlike every other
    ''' lookup here, which takes a SqlClient connection; the query is the same as the department
    ''' overload of GetDocID.
    ''' </summary>
    Public Function GetTitlesDocID(ByVal con As OleDb.OleDbConnection, ByVal DocNum As String, ByVal dept As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New OleDb.OleDbCommand
        cmdMatch.Connection = con
        sMatch = "SELECT DocID FROM Documents WHERE DocNumber = '" & SqlSafe(DocNum) & "' AND DepartmentID = " & dept
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Tries the exact instrument name first and falls back to a prefix match only when that
    ''' returns 0.
    ''' </summary>
    Public Function GetMarriageLicInstrument(ByVal con As SqlClient.SqlConnection) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT InstrumentID FROM Instruments WHERE Name = 'MAR LIC'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        ' Zero here means either no exact-name row or a row whose InstrumentID was NULL or 0; both
        ' fall through to the LIKE query.
        If lId = 0 Then
            ' The LIKE pattern takes any name starting with MARR, and the first row returned is
            ' used.
            sMatch = "SELECT InstrumentID FROM Instruments WHERE Name LIKE 'MARR%'"
            cmdMatch.CommandText = sMatch
            lId = Val(cmdMatch.ExecuteScalar & String.Empty)
        End If
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Matches Departments on DeptName text.
    ''' </summary>
    Public Function GetDepartmentID(ByVal con As SqlClient.SqlConnection, ByVal Dept As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT DeptID FROM Departments WHERE DeptName = '" & SqlSafe(Dept) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Accepts either a login name or a full name; a value that equals one user's login and another
    ''' user's full name returns whichever row comes first.
    ''' </summary>
    Public Function GetUserID(ByVal con As SqlClient.SqlConnection, ByVal user As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT UserID FROM Users WHERE UserName = '" & SqlSafe(user) & "' or fullName = '" & SqlSafe(user) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Reads the creator stored on the Documents row; 0 means no such document or no creator set.
    ''' </summary>
    Public Function GetCreatorID(ByVal con As SqlClient.SqlConnection, ByVal docid As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT CreatorID FROM Documents WHERE DocID = " & docid
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Matches Customers on the ExternalID column, whereas GetCustomerID below matches on Name.
    ''' </summary>
    Public Function GetCustomerIDByCode(ByVal con As SqlClient.SqlConnection, ByVal cust As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT CustomerID FROM Customers WHERE [ExternalID] = '" & SqlSafe(cust) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    Public Function GetCustomerID(ByVal con As SqlClient.SqlConnection, ByVal customer As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT CustomerID FROM Customers WHERE [Name] = '" & SqlSafe(customer) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Field names are unique only within a group, so a field ID is found by first getting the
    ''' group ID here and then passing it to GetCustomFieldID.
    ''' </summary>
    Public Function GetCustomFieldGroupID(ByVal con As SqlClient.SqlConnection, ByVal groupName As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT FieldGroupID FROM CustomFieldGroups WHERE GroupName = '" & SqlSafe(groupName) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    Public Function GetCustomFieldID(ByVal con As SqlClient.SqlConnection, ByVal groupID As Integer, ByVal fieldName As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        ' The group ID is a bare number and the field name is quoted text in the same WHERE
        ' clause.
        sMatch = "SELECT FieldID FROM CustomFields WHERE FieldGroupID = " & groupID & " AND FieldName = '" & SqlSafe(fieldName) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' City and subdivision each have a name lookup and a code lookup that differ only in the
    ''' column compared.
    ''' </summary>
    Public Function GetCityID(ByVal con As SqlClient.SqlConnection, ByVal City As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT CityID FROM Cities WHERE CityName = '" & SqlSafe(City) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    Public Function GetCityIDByCode(ByVal con As SqlClient.SqlConnection, ByVal code As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT CityID FROM Cities WHERE CityCode = '" & SqlSafe(code) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    Public Function GetSubID(ByVal con As SqlClient.SqlConnection, ByVal sSub As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT SubdivisionID FROM Subdivisions WHERE SubdivisionName = '" & SqlSafe(sSub) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    Public Function GetSubIDByCode(ByVal con As SqlClient.SqlConnection, ByVal code As String) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        sMatch = "SELECT SubdivisionID FROM Subdivisions WHERE SubCode = '" & SqlSafe(code) & "'"
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & "")
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' Returns the highest Sort already used by the document's Legals rows rather than an ID.
    ''' </summary>
    Public Function getLegalSort(ByVal con As SqlClient.SqlConnection, ByVal doc As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        ' MAX over no rows yields one row holding NULL, so a document with no legals gives 0
        ' through the Val step below.
        sMatch = "SELECT MAX(Sort) FROM Legals WHERE DocID = " & doc
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & String.Empty)
        cmdMatch.Dispose()

        Return lId
    End Function

    ''' <summary>
    ''' The highest SortOrder among the document's parties of one type; other types are kept on
    ''' their own sequence, and a type with no rows gives 0.
    ''' </summary>
    Public Function GetPartySort(ByVal con As SqlClient.SqlConnection, ByVal doc As Integer, ByVal typ As Integer) As Integer
        Dim sMatch As String
        Dim lId As Integer

        Dim cmdMatch As New SqlClient.SqlCommand
        cmdMatch.Connection = con
        ' With doc 7 and typ 2 the text becomes "... WHERE DocID = 7 AND PartyType = 2".
        sMatch = "SELECT MAX(SortOrder) FROM Parties WHERE DocID = " & doc & " AND PartyType = " & typ
        cmdMatch.CommandText = sMatch
        lId = Val(cmdMatch.ExecuteScalar & String.Empty)
        cmdMatch.Dispose()

        Return lId
    End Function
#End Region

End Module
