' Converts birth and death records from an ODBC source into the destination SQL Server store.
' ConvertBirth prepares the source and destination commands, the image folders, the copy-or-move
' choice and a row count for the progress bar, then reads the source table row by row and passes
' each row to ProcessBirth. ProcessBirthDeath handles one source row: it validates the fields,
' inserts a Documents row, and stores the conversion key, document instrument, event log and
' BirthAndDeath record that are keyed to the new document ID. Log entries gathered in the shared
' logsList are given that ID, saved and then cleared, so they never carry over to the next row.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Deployment.Application
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain

Partial Module modMain
#Region "Variables/Constants"
#End Region

#Region "Common Processing Subroutines"
    ''' <summary>
    ''' Converts one reader row; the caller must already have called Read. The target department is
    ''' chosen from the DocType prefix, and every dependent row is written only after the Documents
    ''' insert succeeds.
    ''' </summary>
    Public Sub ProcessBirthDeath(dataReader As Object,
                            sqlDestConnection As SqlConnection,
                            cmdDest As SqlCommand,
                            ByVal status As Status,
                            ByVal logsList As List(Of ConversionLog),
                            ByVal srcPath As String,
                            ByVal destPath As String,
                            ByVal copyMoveType As CopyOrMoveImage)
        Dim documentsValidator As New DocumentsValidator
        Dim birthDeathValidator As New BirthAndDeathValidator
        Dim newDocID As Int32 = 0
        Dim documentNumber As String
        Dim departmentName As String = ""
        Dim departmentID As Int32 = 0
        ' The log keeps "Unknown" until the document number is read, so a failure before then is
        ' logged under that placeholder.
        Dim currentLog As ConversionLog = New ConversionLog With {.DocNumber = "Unknown", .ConversionSection = ConversionSections.BirthDeath.ToString}
        Dim volume As String = String.Empty
        Dim Book As String = String.Empty
        Dim page As String = String.Empty
        Dim filingInstrument As String = String.Empty
        Dim filingDate As String = String.Empty
        Dim fullName As String = String.Empty
        Dim lastName As String = String.Empty
        Dim firstName As String = String.Empty
        Dim middlename As String = String.Empty
        Dim suffix As String = String.Empty
        Dim recordingDateTime As DateTime
        Dim newDocument As Document
        Dim birthDeathRecord As ConversionStorage.Domain.BirthAndDeath
        Dim newDocInstrument As DocumentInstrument

        Try
            '#Region "Common Start Data Field Processing"
            documentNumber = GetDataField(dataReader, "DocNumber")
            ' The cleaned number, not the raw field, is used for the log, the validator and all
            ' later keys.
            documentNumber = Cleaner.cleanText(documentNumber, logsList, currentLog)
            currentLog.DocNumber = documentNumber
            documentsValidator.setDocNumber(documentNumber)
            status.UpdateStatus("Converting Doc# " & documentNumber, False)

            filingInstrument = GetDataField(dataReader, "DocType")
            '#End Region

            '#Region "Common Document Table Fields"
            If filingInstrument.StartsWith(BIRTH_DEPT_NAME) Then
                departmentName = BIRTH_DEPT_NAME
            Else
                ' Any DocType that does not start with the birth department name is treated as a
                ' death and gets a fixed instrument name, while birth rows keep their source
                ' DocType.
                departmentName = DEATH_DEPT_NAME
                filingInstrument = "DEATH CERTIFICATE - VITAL"
            End If
            documentsValidator.setInstrumentName(sqlDestConnection, filingInstrument, logsList, currentLog)
            departmentID = GetDepartmentID(sqlDestConnection, departmentName)
            documentsValidator.setDepartmentID(departmentID)

            Try
                filingDate = GetDataField(dataReader, "RecordingDate")
                If Not String.IsNullOrEmpty(filingDate) Then
                    ' The parsed date is used both as the recording date and as the birth or death
                    ' date, so the two always match.
                    recordingDateTime = ParseDateTime(filingDate, "FilingDate", logsList, currentLog, "")
                    documentsValidator.setRecordingDateTime(recordingDateTime, DEFAULT_DATE, logsList, currentLog)
                    If filingInstrument.StartsWith(BIRTH_DEPT_NAME) Then
                        birthDeathValidator.setBirthDate(recordingDateTime, logsList, currentLog)
                    Else
                        birthDeathValidator.setDeathDate(recordingDateTime, logsList, currentLog)
                    End If
                Else
                    frmMain.WriteLogEntry("Doc#: " & documentNumber & " Blank Filing Date using: " & CStr(DEFAULT_DATE))
                    documentsValidator.setRecordingDateTime(DEFAULT_DATE, DEFAULT_DATE, logsList, currentLog)
                End If
            Catch e As Exception
                ' If reading or parsing the date throws, the record is still converted with
                ' DateTime.MinValue passed to the validator rather than stopping the row.
                documentsValidator.setRecordingDateTime(DateTime.MinValue, DEFAULT_DATE, logsList, currentLog)
            End Try

            Book = GetDataField(dataReader, "Vol")
            page = GetDataField(dataReader, "Page")
            ' Volume is always the department name, but book, page and volume are set only when
            ' the source has a book or a page value.
            Volume = departmentName
            If Not String.IsNullOrEmpty(Book) Or Not String.IsNullOrEmpty(page) Then
                documentsValidator.setBook(Book, logsList, currentLog)
                documentsValidator.setPage(page, logsList, currentLog)
                documentsValidator.setVolume(Volume, logsList, currentLog)
            End If
            '#End Region

            '#Region "Common Document Foreign Table Inserts 1"
            newDocument = documentsValidator.Validate(logsList)
            ' Dependent rows are written only when the insert reports a positive count; otherwise
            ' newDocID stays 0 and only the logs are saved.
            If InsertDocRecord(sqlDestConnection, newDocument) > 0 Then
                ' The new ID is read back on the same connection right after the insert, before
                ' any other insert could change it.
                newDocID = GetNewRecordID(sqlDestConnection, "Documents")
                Dim newConversionKey As New ConversionKey With {.DocID = newDocID, .DocumentID = currentLog.DocNumber, .Department = departmentName, .AttachmentID = String.Empty}
                ConversionKeyProvider.StoreConversionKey(newConversionKey)

                newDocInstrument = documentsValidator.ValidateDocInstrument(newDocID)
                DocumentInstruments.StoreDocumentInstrument(newDocInstrument)

                InsertEventLogs(sqlDestConnection, newDocID, currentLog.DocNumber, 1, 0)

                birthDeathValidator.setDocID(newDocID)
                If filingInstrument.StartsWith(BIRTH_DEPT_NAME) Then
                    birthDeathValidator.setRecordType("Birth", logsList, currentLog)
                Else
                    birthDeathValidator.setRecordType("Death", logsList, currentLog)
                End If

                ' Splits "LAST, FIRST MIDDLE [JR|SR]". For example, "SMITH, JOHN ALLEN JR" gives
                ' last SMITH, first JOHN, middle ALLEN and suffix JR. A name with no comma leaves
                ' all four parts empty.
                fullName = GetDataField(dataReader, "Name")
                lastName = ""
                firstName = ""
                middlename = ""
                suffix = ""
                If fullName.Contains(",") Then
                    lastName = fullName.Substring(0, fullName.IndexOf(",")).Trim
                    firstName = fullName.Substring(fullName.IndexOf(",") + 1).Trim
                End If
                ' Only the first space separates first from middle, so "JOHN ALLEN" gives middle
                ' ALLEN and "MARY ANN LEE" gives middle "ANN LEE".
                If firstName.Contains(" ") Then
                    middlename = firstName.Substring(firstName.IndexOf(" ") + 1).Trim
                    firstName = firstName.Substring(0, firstName.IndexOf(" ")).Trim
                End If
                ' The test is on the ending letters alone, so any middle part ending in JR or SR
                ' is split. With no space, as in "SMITH, JOHN JR", the whole middle part becomes
                ' the suffix and the middle name is left empty.
                If middlename.EndsWith("JR") Or middlename.EndsWith("SR") Then
                    If middlename.Contains(" ") Then
                        suffix = middlename.Substring(middlename.LastIndexOf(" ") + 1).Trim
                        middlename = middlename.Substring(0, middlename.LastIndexOf(" ")).Trim
                    Else
                        suffix = middlename
                        middlename = ""
                    End If
                    frmMain.WriteLogEntry("Doc#: " & documentNumber & " Converted Suffix from name: " & fullName)
                End If
                birthDeathValidator.setLastName(lastName, logsList, currentLog)
                birthDeathValidator.setFirstName(firstName, logsList, currentLog)
                birthDeathValidator.setMiddleName(middlename, logsList, currentLog)
                birthDeathValidator.setSuffix(suffix, logsList, currentLog)
                birthDeathRecord = birthDeathValidator.Validate()
                ConversionStorage.DataController.BirthAndDeath.StoreBirthAndDeath(birthDeathRecord)
            End If

            ' Logs are stamped with the new document ID, saved and cleared here, so the block
            ' after the Try only acts when an exception skipped this step.
            If logsList.Any Then
                For Each logEntry As ConversionLog In logsList
                    logEntry.DocID = newDocID
                Next
                ConversionLogProvider.StoreConversionLogs(logsList)
                logsList.Clear()
            End If
        Catch ex As Exception
            ' Exceptions are logged with document ID 0 and are not rethrown, so the caller's loop
            ' goes on to the next row.
            WriteConversionLog(0, currentLog.DocNumber, String.Empty, String.Empty, ex.Message, If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.ToString), "Exception occurred creating Birth/Death record", ConversionSections.BirthDeath.ToString, EventType.Exception.ToString)
        End Try

        ' Saves any entries collected before an exception, stamped with newDocID, which is 0 if
        ' the document was never inserted.
        If logsList.Any Then
            For Each logEntry As ConversionLog In logsList
                logEntry.DocID = newDocID
            Next
            ConversionLogProvider.StoreConversionLogs(logsList)
            logsList.Clear()
        End If
    End Sub
#End Region

#Region "Birth/Death"
    ''' <summary>
    ''' Drives the birth table conversion. The source connection must already be open, and the SQL
    ''' connection must be open for the resource path query.
    ''' </summary>
    Public Sub ConvertBirth(conSrc As Object, sqlDestConnection As SqlClient.SqlConnection)
        Dim odbcCmd As Object
        Dim countCmd As Object
        Dim sqlCmdDest As New SqlCommand
        Dim odbcDataReader As OdbcDataReader
        Dim srcTable As DataTable = New DataTable
        Dim sqlQuery As String
        Dim resourceImagesPath As String
        Dim destImageFolder As String
        Dim tableName As String = String.Empty
        Dim copyMoveType As GlobalMethods.CopyOrMoveImage
        Dim logsList As New List(Of ConversionLog)
        Dim progressStatus As Status
        Dim rowCount As Int32 = 0
        Dim daSource As Object

        odbcCmd = New OdbcCommand
        countCmd = New OdbcCommand
        daSource = New OdbcDataAdapter

        'set the table we are converting from
        tableName = birthTable
        'set the oddbc connection and command objects to that connection
        odbcCmd.Connection = conSrc
        ' A separate command is used for the count query, so odbcCmd keeps its SELECT text for the
        ' reader.
        countCmd.Connection = conSrc
        'set the sql command connection the same as processing tables
        sqlCmdDest.Connection = sqlDestConnection
        'Gets the path to the folder that contains the images for BIRTH and DEATH records.
        destImageFolder = frmMain.txtDestImages.Text & String.Empty
        ' Adding the trailing backslash lets the folder be joined directly with
        ' birthSourceImageFolder. An empty folder is left empty.
        If Not (String.IsNullOrEmpty(destImageFolder) OrElse destImageFolder.EndsWith("\")) Then
            destImageFolder += "\"
        End If
        If frmMain.radMove.Checked Then
            copyMoveType = GlobalMethods.CopyOrMoveImage.Move
        ElseIf frmMain.radCopySkip.Checked Then
            copyMoveType = GlobalMethods.CopyOrMoveImage.CopySkip
        Else
            copyMoveType = GlobalMethods.CopyOrMoveImage.CopyOverwrite
        End If

        sqlQuery = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'"
        sqlCmdDest.CommandText = sqlQuery
        ' Concatenation turns a missing option into an empty string, so the path becomes
        ' "\Images\" instead of throwing.
        resourceImagesPath = CStr(sqlCmdDest.ExecuteScalar & "\Images\")

        sqlQuery = "SELECT * FROM " & tableName
        odbcCmd.CommandText = sqlQuery

        'Gets a count of the rows from the table that we are converting from.
        'This is to populate the process/status bar.
        If ApplicationDeployment.IsNetworkDeployed() = True Or
            frmMain.chkDataTable.Checked = False Then
            ' A COUNT query is used when the app is network-deployed or the data-table option is
            ' off. Otherwise the whole table is loaded into memory just to count its rows.
            sqlQuery = "SELECT COUNT(*) FROM " & tableName

            countCmd.CommandText = sqlQuery
            ' Val converts the scalar, and an empty result gives 0, so the progress bar starts
            ' with no rows.
            rowCount = Val(countCmd.ExecuteScalar & "")
        Else
            daSource.SelectCommand = odbcCmd
            ' A timeout of 0 lets the fill wait as long as it needs for large tables.
            daSource.SelectCommand.CommandTimeout = 0
            daSource.Fill(srcTable)
            rowCount = srcTable.Rows.Count
        End If
        progressStatus = New Status(rowCount)
        ' The reader runs the SELECT * query set earlier, independent of the DataTable filled for
        ' counting.
        odbcDataReader = odbcCmd.executeReader()

        'As long as there are more records in the access database, continue looping
        'using the current authority set, unless the cancel button has been pressed.
        While (odbcDataReader.Read() And Not frmMain.CheckBoxCancel.Checked)
            'updates the status bar on the form
            progressStatus.incrementCount()

            ' The source image folder is the destination folder plus birthSourceImageFolder, and
            ' the resource path is passed as the destination for images.
            ProcessBirth(odbcDataReader, sqlDestConnection, sqlCmdDest, progressStatus, logsList, destImageFolder + birthSourceImageFolder, resourceImagesPath, copyMoveType)
        End While
        'Clean up the DB connections
        odbcDataReader.Close()
        ' Only the destination and main source commands are disposed here; the reader was closed
        ' just above.
        sqlCmdDest.Dispose()
        odbcCmd.Dispose()
    End Sub
#End Region

End Module
