Imports ConversionStorage
Imports ConversionStorage.Domain


Public Class ConversionLogWriter
    Private _LogEntries As List(Of ConversionLog)
    Private _ConversionSection As GlobalMethods.ConversionSections

    Sub New(ByVal ConversionSection As GlobalMethods.ConversionSections)
        _ConversionSection = ConversionSection
        _LogEntries = New List(Of ConversionLog)
    End Sub


    'Logs an error entry with a empty new value and an empty original value in the error list for after the document is closed, then the log is written to the database
    Public Sub LogError(ByVal DocNum As String, ByVal Comment As String, ByVal Type As EventType, ByVal Exception As String)
        ' The exception text goes into the Exception field and the inner exception is left
        ' empty.
        LogError(DocNum, Comment, Exception, String.Empty, String.Empty, String.Empty, Type)
    End Sub

    'Logs an error entry with a empty new value and an empty original value in the error list for after the document is closed, then the log is written to the database
    Public Sub LogError(ByVal DocNum As String, ByVal Comment As String, ByVal Type As EventType, ByVal Exception As System.Exception)
        Dim sException As String = String.Empty
        Dim sInnerException As String = String.Empty
        If Not IsNothing(Exception) Then
            sException = Exception.Message
            If Not IsNothing(Exception.InnerException) Then
                sInnerException = Exception.InnerException.Message
            End If
        End If

        ' Only the first inner exception's message is kept. Deeper inner exceptions and stack
        ' traces are dropped.
        LogError(DocNum, Comment, sException, sInnerException, String.Empty, String.Empty, Type)
    End Sub

    'Logs an error entry with a empty new value and an empty original value in the error list for after the document is closed, then the log is written to the database
    Public Sub LogError(ByVal DocNum As String, ByVal Comment As String, ByVal Type As EventType)
        LogError(DocNum, Comment, String.Empty, String.Empty, String.Empty, String.Empty, Type)
    End Sub

    'Logs an error entry and adds it to the error list for after the document is closed, then the log is written to the database
    Public Sub LogError(ByVal DocNum As String, ByVal Comment As String, ByVal OriginalValue As String, ByVal NewValue As String, ByVal Type As EventType)
        LogError(DocNum, Comment, String.Empty, String.Empty, OriginalValue, NewValue, Type)
    End Sub

    'Logs an error entry and adds it to the error list for after the document is closed, then the log is written to the database
    Public Sub LogError(ByVal DocNum As String, ByVal Comment As String, ByVal Exception As String, ByVal InnerException As String, ByVal OriginalValue As String, ByVal NewValue As String, ByVal Type As EventType)
        Dim LogEntry As New ConversionLog

        ' DocID 0 marks the entry as not yet tied to a document. WriteErrors fills it in once
        ' the document has an ID.
        LogEntry.DocID = 0
        LogEntry.DocNumber = DocNum
        LogEntry.Comment = Comment
        ' Underscores in the enum name become spaces for storage, so a member named A_B is
        ' stored as "A B".
        LogEntry.ConversionSection = _ConversionSection.ToString.Replace("_", " ")
        LogEntry.Exception = Exception
        LogEntry.InnerException = InnerException
        LogEntry.OriginalValue = OriginalValue
        LogEntry.NewValue = NewValue
        LogEntry.Type = Type.ToString.Replace("_", " ")

        _LogEntries.Add(LogEntry)

    End Sub

    'Writes the error log list to the database
    Public Sub WriteErrors(ByVal iDocID As Integer)
        'If we have log entries and we have a DocID
        If _LogEntries.Count > 0 And iDocID > 0 Then
            For Each LogEntry As ConversionLog In _LogEntries
                If LogEntry.DocID = 0 Then
                    LogEntry.DocID = iDocID
                End If
            Next
        End If
        ' Entries are stored even when iDocID is zero or negative, in which case they keep
        ' DocID 0. Entries that already carry a non-zero DocID keep it.
        ConversionStorage.DataController.ConversionLogProvider.StoreConversionLogs(_LogEntries)
        ' The list is cleared only after storing returns, so the next document starts with no
        ' entries. If storing throws, the entries stay queued.
        _LogEntries.Clear()
    End Sub



    'Creates a standard log entry and writes it to the database
    Public Shared Sub LogException(ByVal DocID As Integer, ByVal DocNum As String, ByVal ConversionSection As ConversionSections, ByVal Comment As String, ByVal Exception As System.Exception, ByVal Type As EventType)

        Dim sException As String = String.Empty
        Dim sInnerException As String = String.Empty
        If Not IsNothing(Exception) Then
            sException = Exception.Message
            If Not IsNothing(Exception.InnerException) Then
                sInnerException = Exception.InnerException.Message
            End If
        End If
        LogError(DocID, DocNum, ConversionSection, Comment, sException, sInnerException, String.Empty, String.Empty, Type)
    End Sub

    ''' <summary>
    ''' NewValue comes before OriginalValue here, which is the reverse of the instance
    ''' overloads, so positional callers must follow this order.
    ''' </summary>
    Public Shared Sub LogError(ByVal DocID As Integer, ByVal DocNum As String, ByVal ConversionSection As ConversionSections, ByVal Comment As String, ByVal [Exception] As String, ByVal [InnerException] As String, ByVal NewValue As String, ByVal OriginalValue As String, ByVal Type As EventType)
        Dim LogEntry As ConversionLog = New ConversionLog
        LogEntry.DocID = DocID
        LogEntry.DocNumber = DocNum
        LogEntry.ConversionSection = ConversionSection.ToString.Replace("_", " ")
        LogEntry.Comment = Comment
        LogEntry.Exception = [Exception]
        LogEntry.InnerException = [InnerException]
        LogEntry.NewValue = NewValue
        LogEntry.OriginalValue = OriginalValue
        LogEntry.Type = Type.ToString.Replace("_", " ")

        ' This writes the entry to the database immediately rather than queuing it for
        ' WriteErrors.
        ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(LogEntry)

    End Sub

    ''' <summary>
    ''' This builds the entry without storing it, so the caller decides when and how it is
    ''' written.
    ''' </summary>
    Public Shared Function CreateLogEntry(ByVal DocID As Integer, ByVal DocNum As String, ByVal ConversionSection As ConversionSections, ByVal Comment As String, ByVal [Exception] As String, ByVal [InnerException] As String, ByVal NewValue As String, ByVal OriginalValue As String, ByVal Type As EventType) As ConversionLog
        Dim LogEntry As New ConversionLog
        LogEntry.DocID = DocID
        LogEntry.DocNumber = DocNum
        LogEntry.ConversionSection = ConversionSection.ToString.Replace("_", " ")
        LogEntry.Comment = Comment
        LogEntry.Exception = [Exception]
        LogEntry.InnerException = [InnerException]
        LogEntry.NewValue = NewValue
        LogEntry.OriginalValue = OriginalValue
        LogEntry.Type = Type.ToString.Replace("_", " ")
        Return LogEntry
    End Function

    Public Shared Function CreateLogEntry(ByVal template As ConversionLog, ByVal Comment As String, ByVal [Exception] As System.Exception, ByVal NewValue As String, ByVal OriginalValue As String, ByVal Type As EventType) As ConversionLog
        Dim LogEntry As New ConversionLog
        LogEntry.Comment = Comment
        LogEntry.NewValue = NewValue
        LogEntry.OriginalValue = OriginalValue
        LogEntry.Type = Type.ToString.Replace("_", " ")
        ' With no template, the entry has DocID 0 and an empty document number and section.
        If template Is Nothing Then
            LogEntry.DocID = 0
            LogEntry.DocNumber = String.Empty
            LogEntry.ConversionSection = String.Empty
        Else
            LogEntry.DocID = template.DocID
            LogEntry.DocNumber = template.DocNumber
            LogEntry.ConversionSection = template.ConversionSection
        End If
        ' When no exception is given, Exception and InnerException are left at whatever
        ' ConversionLog defaults to.
        If Not IsNothing([Exception]) Then
            LogEntry.Exception = [Exception].Message
            If Not IsNothing([Exception].InnerException) Then
                LogEntry.InnerException = [Exception].InnerException.Message
            End If
        End If
        Return LogEntry
    End Function

    ''' <summary>
    ''' The entry above with no exception: the value loaded instead and the source data.
    ''' </summary>
    Public Shared Function CreateLogEntry(ByVal template As ConversionLog, ByVal Comment As String, ByVal NewValue As String, ByVal OriginalValue As String, ByVal Type As EventType) As ConversionLog
        Return CreateLogEntry(template, Comment, Nothing, NewValue, OriginalValue, Type)
    End Function

    Public Shared Sub logErrorMessages(ByVal fieldname As String, ByVal Type As String, ByVal comment As String, ByVal exception As String, _
        ByVal sourceValue As String, Optional ByVal newValue As String = "", Optional ByVal logs As List(Of ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)

        Dim logEntry As New ConversionLog
        ' logTemplate must not be Nothing. Only its document number and section are copied,
        ' and DocID is left at its default.
        logEntry.DocNumber = logTemplate.DocNumber
        logEntry.ConversionSection = logTemplate.ConversionSection
        ' Type is already a string here, so only the underscore replacement has any effect.
        logEntry.Type = Type.Replace("_", " ")
        logEntry.Comment = comment
        logEntry.Exception = exception
        logEntry.OriginalValue = sourceValue
        logEntry.NewValue = newValue
        ' The entry is appended to the caller's list, not stored, so the caller must write the
        ' list itself.
        logs.Add(logEntry)
    End Sub
End Class
