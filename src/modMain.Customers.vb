' Converts customer rows and birth/death rows from a source database into the destination SQL
' Server store. ProcessCustomers handles one customer row: it reads each field, cleans it with
' Cleaner.cleanText, hands it to a CustomersValidator, and stores the built Customer through
' InsertCustomer. It flushes pending log entries once the row completes. ConvertBirthAndDeaths
' opens an ODBC reader over the birth/death table and counts its rows for progress. It also reads
' the destination resource path and the image copy/move choice, then passes each row to
' ProcessBirthDeath until the rows end or the user ticks cancel.
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain

Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Deployment.Application

Partial Module modMain

#Region "Global Constants"
    '********************************************************************************
    ' Global constants
    '********************************************************************************

#End Region

#Region "Global Configuration"

#Region "Customer Conversion Methods"
    '********************************************************************************
    ' Customer conversion methods
    '********************************************************************************
    Public Sub ProcessCustomers(ByVal dataReader As Object, ByVal con As SqlConnection, ByVal status As Status, ByVal logs As List(Of ConversionLog))
        Dim validator As New CustomersValidator
        Dim logEntry As ConversionLog
        Dim customer As Customer

        Dim Name As String
        Dim Address1 As String
        Dim Address2 As String
        Dim City As String
        Dim State As String
        Dim ZIP As String
        Dim Phone As String
        Dim Fax As String
        Dim EMail As String
        Dim Contact As String
        Dim Credit As String
        Dim Debit As String
        Dim CustomerCode As String

        ' One log entry is shared by every cleanText call for this row, so any cleaning notes for
        ' the row carry the Customers section and an empty DocNumber.
        logEntry = New ConversionLog
        logEntry.DocNumber = ""
        logEntry.ConversionSection = GlobalMethods.ConversionSections.Customers.ToString

        ' Declared outside the Try so the Catch can name the customer in its message; it stays
        ' empty if reading the Name field itself fails.
        Dim origName As String = String.Empty

        Try
            origName = GetDataField(dataReader, "Name")
            Name = Cleaner.cleanText(origName, logs, logEntry)
            validator.setName(Name)

            ' The progress text uses the cleaned name, not the raw source value.
            status.UpdateStatus("Converting customer " & Name, False)

            Address1 = GetDataField(dataReader, "Address1")
            Address1 = Cleaner.cleanText(Address1, logs, logEntry)
            validator.setAddress1(Address1)

            Address2 = GetDataField(dataReader, "Address2")
            Address2 = Cleaner.cleanText(Address2, logs, logEntry)
            validator.setAddress2(Address2)

            City = GetDataField(dataReader, "City")
            City = Cleaner.cleanText(City, logs, logEntry)
            validator.setCity(City)

            State = GetDataField(dataReader, "State")
            State = Cleaner.cleanText(State, logs, logEntry)
            validator.setState(State)

            ZIP = GetDataField(dataReader, "Zip")
            ZIP = Cleaner.cleanText(ZIP, logs, logEntry)
            validator.setZip(ZIP)

            Phone = GetDataField(dataReader, "Phone")
            Phone = Cleaner.cleanText(Phone, logs, logEntry)
            validator.setPhone(Phone)

            Fax = GetDataField(dataReader, "Fax")
            Fax = Cleaner.cleanText(Fax, logs, logEntry)
            validator.setFax(Fax)

            EMail = GetDataField(dataReader, "EMail")
            EMail = Cleaner.cleanText(EMail, logs, logEntry)
            validator.setEMail(EMail)

            Contact = GetDataField(dataReader, "Contact")
            Contact = Cleaner.cleanText(Contact, logs, logEntry)
            validator.setContact(Contact)

            Credit = GetDataField(dataReader, "CreditCustomer")
            Credit = Cleaner.cleanText(Credit, logs, logEntry)
            ' CBool throws on an empty or non-boolean string, so a blank CreditCustomer sends the
            ' whole row to the Catch and no customer is stored.
            validator.setCredit(CBool(Credit))

            Debit = GetDataField(dataReader, "DebitCustomer")
            Debit = Cleaner.cleanText(Debit, logs, logEntry)
            ' AndAlso skips CBool on an empty value, so a blank DebitCustomer becomes False, while
            ' "True" or "1" becomes True.
            validator.setDebit(Debit <> "" AndAlso CBool(Debit))

            CustomerCode = GetDataField(dataReader, "CustomerCode")
            CustomerCode = Cleaner.cleanText(CustomerCode, logs, logEntry)
            validator.setExternalID(CustomerCode)

            ' The validator builds the Customer only after every setter has run, so the field
            ' order above only matters for which field's error is raised first.
            customer = validator.Validate

            ' Insert customer
            InsertCustomer(con, customer)

            ' This flush is reached even when storing fails, because InsertCustomer logs and
            ' swallows its own errors. If an exception reaches the Catch instead, the entries stay
            ' in the list and are stored with a later row's logs.
            If logs.Any Then
                ConversionLogProvider.StoreConversionLogs(logs)
                logs.Clear()
            End If

        Catch ex As Exception
            ' Per-row failures are logged and swallowed, so the caller's loop moves on to the next
            ' record.
            WriteConversionLog(0, String.Empty, String.Empty, String.Empty, ex.Message, If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, String.Empty), "Exception occurred processing customer record for " & origName, GlobalMethods.ConversionSections.Customers.ToString, GlobalMethods.EventType.Exception.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the new record ID read back from the Customers table after storing, or 0 if storing
    ''' or the lookup fails. ProcessCustomers ignores this value.
    ''' </summary>
    Public Function InsertCustomer(ByVal sqlConnection As SqlConnection, ByVal customer As Customer) As Integer
        Try
            Customers.StoreCustomer(customer)
            Return GetNewRecordID(sqlConnection, "Customers")

        Catch ex As Exception
            WriteConversionLog(0, String.Empty, String.Empty, String.Empty, ex.Message, If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, String.Empty), "Exception occurred writing customer record", GlobalMethods.ConversionSections.Customers.ToString, GlobalMethods.EventType.Exception.ToString)
            Return 0
        End Try
    End Function
#End Region

#Region "Convert Birth Deaths"
    '****************************************************************************************
    '**** Birth and Deaths conversion implementation ****
    '****************************************************************************************
    Public Sub ConvertBirthAndDeaths(ByVal conSrc As Object, ByVal sqlDestConnection As SqlConnection)

        'Source variables
        Dim srcTable As New DataTable
        Dim sqlCmd As New SqlCommand
        Dim odbcCmd As Object
        Dim odbcCountCmd As Object
        Dim odbcAdapter As Object

        Dim srcReader As OdbcDataReader
        Dim tableName As String = String.Empty
        Dim sql As String
        Dim imageFolder As String
        Dim newResPath As String
        Dim logs As New List(Of ConversionLog)
        Dim CopyOrMove As GlobalMethods.CopyOrMoveImage
        Dim RecordCount As Integer = 0
        Dim status As Status

        ' These are typed as Object, so members such as Connection and executeReader are bound at
        ' run time rather than checked at compile time.
        odbcCmd = New OdbcCommand
        odbcCountCmd = New OdbcCommand
        odbcAdapter = New OdbcDataAdapter

        tableName = birthDeathTable

        odbcCmd.Connection = conSrc
        odbcCountCmd.Connection = conSrc

        sqlCmd.Connection = sqlDestConnection

        ' Appending "" turns a Nothing Text value into an empty string.
        imageFolder = frmMain.txtDestImages.Text & ""

        ' Adds a trailing backslash unless the path is empty or already ends with one, so "D:\Img"
        ' becomes "D:\Img\" while "" stays "".
        imageFolder = If(String.IsNullOrEmpty(imageFolder) OrElse imageFolder.EndsWith("\"), imageFolder, imageFolder & "\")

        ' Move wins over CopySkip, and overwriting copy is the fallback when neither radio button
        ' is checked.
        If frmMain.radMove.Checked Then
            CopyOrMove = GlobalMethods.CopyOrMoveImage.Move
        ElseIf frmMain.radCopySkip.Checked Then
            CopyOrMove = GlobalMethods.CopyOrMoveImage.CopySkip
        Else
            CopyOrMove = GlobalMethods.CopyOrMoveImage.CopyOverwrite
        End If

        sql = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'"
        sqlCmd.CommandText = sql
        ' If the option row is missing, ExecuteScalar yields Nothing and the path becomes just
        ' "\Images\". Otherwise "C:\Res" becomes "C:\Res\Images\".
        newResPath = sqlCmd.ExecuteScalar & "\Images\"

        sql = "SELECT * FROM " & tableName
        odbcCmd.CommandText = sql

        ' Either a cheap COUNT(*) or a full table load. In the second case srcTable is used only for
        ' its row count, and the rows are read again through the reader below.
        If ApplicationDeployment.IsNetworkDeployed Or Not frmMain.chkDataTable.Checked Then
            sql = "SELECT COUNT(*) FROM " & tableName
            odbcCountCmd.CommandText = sql
            ' Appending "" and using Val turn a Nothing or non-numeric scalar into 0 instead of
            ' throwing.
            RecordCount = Val(odbcCountCmd.ExecuteScalar & "")
        Else
            odbcAdapter.SelectCommand = odbcCmd
            ' A timeout of 0 lets the full-table fill run without a time limit.
            odbcAdapter.SelectCommand.CommandTimeout = 0
            odbcAdapter.Fill(srcTable)
            RecordCount = srcTable.Rows.Count
        End If
        ' Status is sized from the count taken above, so progress is accurate only if the table
        ' does not change before the reader runs.
        status = New Status(RecordCount)

        srcReader = odbcCmd.executeReader
        ' The cancel box is polled before every row, so cancelling stops the loop after the
        ' current record finishes.
        While srcReader.Read And Not frmMain.CheckBoxCancel.Checked
            status.incrementCount()
            ' Source images are looked up under the image folder plus birthSourceImageFolder.
            ProcessBirthDeath(srcReader, sqlDestConnection, sqlCmd, status, logs, imageFolder & birthSourceImageFolder, newResPath, CopyOrMove)
        End While

        ' The reader is closed before the commands are disposed, because it still uses odbcCmd's
        ' connection while it is open.
        srcReader.Close()
        sqlCmd.Dispose()

        odbcCmd.Dispose()
    End Sub 'Birth and death process implementation

#End Region


#End Region

End Module
