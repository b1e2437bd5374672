' Reads instrument, subdivision and customer rows from a source database and passes each row to a
' per-row Process routine. Each Convert routine builds a SELECT over a table named by a module
' field and fills a DataTable only to count rows for the Status progress tracker. It then runs the
' same command as a reader, processing rows until they run out or the form's cancel box is
' checked. Instrument and subdivision rows go through a validator before being stored, with any
' collected conversion logs saved per row. Instrument conversion shares instrumentCodeList and
' instrumentNameList across rows to drop duplicates, and ConvertInstruments clears both before
' each run.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Net.Mail
Imports DocuProSecUtil
Imports ConversionStorage.Domain
Imports ConversionStorage.DataController

Partial Module modMain

#Region "Table Variables"
#End Region

#Region "Column Variables"
#End Region

#Region "Conversion Storage Variables"

#End Region

#Region "Conversion Lists"
#End Region

#Region "Instrument Methods"
    ''' <summary>
    ''' Instruments always use ODBC, unlike the other Convert routines that check radDb, so conSrc
    ''' must be an ODBC connection or the late-bound Connection assignment fails at run time.
    ''' </summary>
    Sub ConvertInstruments(ByVal conSrc As Object, ByVal sqlDestConnection As SqlConnection)
        Dim srcDt As New DataTable
        Dim cmd As New SqlCommand
        Dim odbcCmdSrc As Object
        Dim adapter As Object
        Dim odbcReader As OdbcDataReader
        Dim tableName As String = String.Empty
        Dim srcSQL As String

        odbcCmdSrc = New OdbcCommand
        adapter = New OdbcDataAdapter

        tableName = instrumentsTable
        odbcCmdSrc.Connection = conSrc
        cmd.Connection = sqlDestConnection

        ' Resetting both lists starts duplicate detection fresh; otherwise codes and names from an
        ' earlier run would cause matching rows to be skipped or renamed.
        instrumentCodeList.Clear()
        instrumentNameList.Clear()

        ' DISTINCT covers the code and name pair, so a code seen with two names yields two rows;
        ' ProcessInstruments keeps only the first by this sort order and drops the other.
        srcSQL = "SELECT distinct [" & instrumentCodeField & "]," & instrumentNameField & _
              " FROM " & tableName & " ORDER BY [" & instrumentCodeField & "]," & instrumentNameField

        odbcCmdSrc.CommandText = srcSQL
        adapter.SelectCommand = odbcCmdSrc
        ' The query runs once here only to get the row count for Status; the rows are actually
        ' consumed through executeReader below.
        adapter.Fill(srcDt)

        Dim srcCount As Integer = srcDt.Rows.Count
        Dim status As New Status(srcCount)

        odbcReader = odbcCmdSrc.executeReader

        'Loop through Source data.
        Do While odbcReader.Read = True And frmMain.CheckBoxCancel.Checked = False
            status.incrementCount()
            ProcessInstruments(odbcReader, sqlDestConnection, status)
        Loop

        odbcReader.Close()

        'create special instruments
        CreateNewInstruments("DEATH CERTIFICATE - VITAL", "DEATHCERT", status)

        'clean up
        cmd.Dispose()
        odbcCmdSrc.Dispose()
    End Sub
    Private Sub ProcessInstruments(ByVal dataReader As Object, ByVal sqlDestConnection As SqlConnection, ByVal status As Status)
        Dim instrumentCode As String
        Dim instrumentName As String
        Dim conversionLogs As New List(Of ConversionLog)

        instrumentCode = GlobalMethods.GetDataField(dataReader, instrumentCodeField)
        instrumentName = GlobalMethods.GetDataField(dataReader, instrumentNameField)

        'apply the length limit to instrument code
        If instrumentCode.Length > 15 Then
            instrumentCode = instrumentCode.Substring(0, 15)
        End If

        'make sure instrument code is not a duplicate
        If Not String.IsNullOrEmpty(instrumentCode) And Not instrumentCodeList.Contains(instrumentCode) Then
            Dim validator = New InstrumentsValidator

            status.UpdateStatus("Converting Instruments: " + instrumentName, False)

            'apply the length limit to instrument names and make sure it is not a duplicate
            If instrumentName.Length > 45 Then
                instrumentName = instrumentName.Substring(0, 45)
            End If

            ' An empty name falls back to the code in parentheses, e.g. code "WD" gives "(WD)".
            If String.IsNullOrEmpty(instrumentName) Then
                instrumentName = "(" + instrumentCode + ")"
            End If

            ' Example: "DEED" already taken with code "WD2" becomes "DEED-WD2"; if that is also
            ' taken, the loop tries "DEED-WD2-2", "DEED-WD2-3" and so on, because the counter is
            ' incremented before first use.
            If instrumentNameList.Contains(instrumentName) Then
                instrumentName = instrumentName + "-" + instrumentCode
                'still a duplicate, add a number so that its not a dupe
                Dim newCounter As Integer = 1
                Dim originalName As String = instrumentName
                While instrumentNameList.Contains(instrumentName)
                    newCounter = newCounter + 1
                    instrumentName = originalName.Substring(0, Math.Min(48, originalName.Length)) + "-" + newCounter.ToString()
                End While
            End If

            ' The name is set first because setCode takes the final, de-duplicated name along with
            ' the code.
            validator.setInstrumentName(instrumentName, conversionLogs)
            validator.setCode(instrumentCode, instrumentName, conversionLogs)
            'validate instrument object
            Dim instrument = validator.Validate()
            InsertInstrument(instrument)
            ' Both lists are updated even if InsertInstrument caught a store exception, so a
            ' failed row still reserves its code and name for later rows.
            instrumentCodeList.Add(instrumentCode)
            instrumentNameList.Add(instrumentName)
        End If

        ' Logs are saved once per row, after the validator has added any entries for this
        ' instrument.
        If conversionLogs.Any() Then
            ConversionLogProvider.StoreConversionLogs(conversionLogs)
        End If

    End Sub
    ''' <summary>
    ''' Creates one fixed instrument directly from the given name and code, using the same validate,
    ''' insert and log steps as a source row.
    ''' </summary>
    Private Sub CreateNewInstruments(ByVal instrumentName As String, ByVal instrumentCode As String, ByVal status As Status)
        Dim conversionLogs As New List(Of ConversionLog)
        Dim validator = New InstrumentsValidator

        validator.setInstrumentName(instrumentName, conversionLogs)

        status.UpdateStatus("Converting Instruments: " + instrumentName, False)

        validator.setCode(instrumentCode, instrumentName, conversionLogs)

        'validate instrument object
        Dim instrument = validator.Validate()
        InsertInstrument(instrument)

        If conversionLogs.Any() Then
            ConversionLogProvider.StoreConversionLogs(conversionLogs)
        End If
    End Sub
    ''' <summary>
    ''' Exceptions are logged instead of rethrown, so one failed insert does not end the conversion;
    ''' the log entry carries the exception message and inner exception text but no document
    ''' identifiers.
    ''' </summary>
    Public Sub InsertInstrument(ByVal instrument As Instrument)
        Try
            Instruments.StoreInstrument(instrument)
        Catch ex As Exception
            GlobalMethods.WriteConversionLog(0, String.Empty, String.Empty,
                              String.Empty, ex.Message, If(ex.InnerException IsNot Nothing, ex.InnerException.ToString(), String.Empty),
                              "Exception occurred writing instrument", GlobalMethods.ConversionSections.Instruments.ToString(),
                              GlobalMethods.EventType.Exception.ToString())
        End Try
    End Sub
#End Region

#Region "Subdivision Methods"
    ''' <summary>
    ''' radDb selects OleDb or ODBC objects, so conSrc must match the chosen provider. The reader
    ''' branches differ only in the reader type.
    ''' </summary>
    Sub ConvertSubdivisions(ByVal conSrc As Object, ByVal sqlDestConnection As SqlConnection)
        Dim srcDt As New DataTable
        Dim cmd As New SqlCommand
        Dim olecmdSrc As Object
        Dim adapter As Object
        Dim olereader As OleDbDataReader
        Dim odbcreader As OdbcDataReader
        Dim tableName As String = String.Empty
        Dim srcSQL As String = String.Empty
        If frmMain.radDb.Checked = True Then
            olecmdSrc = New OleDbCommand
            adapter = New OleDbDataAdapter
        Else
            olecmdSrc = New OdbcCommand
            adapter = New OdbcDataAdapter
        End If

        tableName = subdivisionsTable
        olecmdSrc.Connection = conSrc
        cmd.Connection = sqlDestConnection

        ' Every column and row is read; unlike instruments, no de-duplication or truncation
        ' happens in this module for subdivisions.
        srcSQL = "SELECT * FROM " + tableName
        olecmdSrc.CommandText = srcSQL
        adapter.SelectCommand = olecmdSrc
        adapter.Fill(srcDt)

        Dim srcCount As Integer = srcDt.Rows.Count
        Dim status As New Status(srcCount)
        If frmMain.radDb.Checked = True Then
            olereader = olecmdSrc.executeReader
            'Loop through Source data.
            Do While olereader.Read = True And frmMain.CheckBoxCancel.Checked = False
                status.incrementCount()
                ProcessSubdivisions(olereader, sqlDestConnection, status)
            Loop
            olereader.Close()
        Else
            odbcreader = olecmdSrc.executeReader
            'Loop through Source data.
            Do While odbcreader.Read = True And frmMain.CheckBoxCancel.Checked = False
                status.incrementCount()
                ProcessSubdivisions(odbcreader, sqlDestConnection, status)
            Loop
            odbcreader.Close()
        End If


        'clean up
        cmd.Dispose()
        olecmdSrc.Dispose()
    End Sub
    ''' <summary>
    ''' The prototype log supplies the Subdivisions section and an empty document number to entries
    ''' the validator adds for this row.
    ''' </summary>
    Sub ProcessSubdivisions(ByVal dr As Object, ByVal sqlDestConnection As SqlConnection, ByVal status As Status)
        Dim conversionLogs As New List(Of ConversionLog)
        Dim conversionLogPrototype As New ConversionLog With {
            .DocNumber = "",
            .ConversionSection = GlobalMethods.ConversionSections.Subdivisions.ToString()
        }

        Dim validator As New SubdivisionsValidator
        Dim name As String = GlobalMethods.GetDataField(dr, subdivNameField)

        validator.setSubdivisionName(name, True, conversionLogs, conversionLogPrototype)

        status.UpdateStatus("Converting Subdivisions: " + name, False)

        Dim subdivCode As String = GlobalMethods.GetDataField(dr, subdivCodeField)
        ' The name is given to the validator before the code, and the status line shows the raw
        ' source name.
        validator.setSubdivisionCode(subdivCode, True, conversionLogs, conversionLogPrototype)

        Dim subdivision As Subdivision = validator.Validate()
        InsertSubdivision(subdivision)

        If conversionLogs.Any() Then
            ConversionLogProvider.StoreConversionLogs(conversionLogs)
        End If
    End Sub
    ''' <summary>
    ''' As with instruments, store failures are logged and swallowed so the loop continues with the
    ''' next subdivision.
    ''' </summary>
    Public Sub InsertSubdivision(ByVal subdivision As Subdivision)
        Try
            Subdivisions.StoreSubdivision(subdivision)
        Catch ex As Exception
            GlobalMethods.WriteConversionLog(0, String.Empty, String.Empty,
                               String.Empty, ex.Message, If(ex.InnerException IsNot Nothing, ex.InnerException.ToString(), String.Empty),
                               "Exception occurred writing subdivision", GlobalMethods.ConversionSections.Subdivisions.ToString(),
                               GlobalMethods.EventType.Exception.ToString())
        End Try
    End Sub
#End Region

#Region "Customer Variables"

#End Region

#Region "Customer Methods"
    ''' <summary>
    ''' Follows the same count-then-read pattern as subdivisions, with radDb choosing the provider.
    ''' </summary>
    Sub ConvertCustomers(ByVal conSrc As Object, ByVal sqlDestConnection As SqlConnection)
        Dim srcDt As New DataTable
        Dim cmd As New SqlCommand
        Dim olecmdSrc As Object
        Dim adapter As Object
        Dim olereader As OleDbDataReader
        Dim odbcreader As OdbcDataReader
        Dim tableName As String = String.Empty
        Dim srcSQL As String = String.Empty
        ' One log list is created per run and handed to every ODBC row rather than being made
        ' fresh per row.
        Dim logs As New List(Of ConversionLog)

        If frmMain.radDb.Checked = True Then
            olecmdSrc = New OleDbCommand
            adapter = New OleDbDataAdapter
        Else
            olecmdSrc = New OdbcCommand
            adapter = New OdbcDataAdapter
        End If

        tableName = customersTable
        olecmdSrc.Connection = conSrc
        cmd.Connection = sqlDestConnection

        srcSQL = "SELECT * FROM " + tableName
        olecmdSrc.CommandText = srcSQL
        adapter.SelectCommand = olecmdSrc
        adapter.Fill(srcDt)

        Dim srcCount As Integer = srcDt.Rows.Count
        Dim status As New Status(srcCount)
        If frmMain.radDb.Checked = True Then
            olereader = olecmdSrc.executeReader
            'Loop through Source data.
            Do While olereader.Read = True And frmMain.CheckBoxCancel.Checked = False
                status.incrementCount()
                ' This branch passes Nothing for both the status tracker and the log list, while
                ' the ODBC branch passes both.
                ProcessCustomers(olereader, sqlDestConnection, Nothing, Nothing)
            Loop
            olereader.Close()
        Else
            odbcreader = olecmdSrc.executeReader
            'Loop through Source data.
            Do While odbcreader.Read = True And frmMain.CheckBoxCancel.Checked = False
                status.incrementCount()
                ProcessCustomers(odbcreader, sqlDestConnection, status, logs)
            Loop
            odbcreader.Close()
        End If


        'clean up
        olecmdSrc.Dispose()
        cmd.Dispose()


    End Sub


#End Region

End Module
