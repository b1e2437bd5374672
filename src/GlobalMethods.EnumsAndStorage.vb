Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports ConversionStorage.Domain

Partial Public Module GlobalMethods

#Region " Enumerations "

    ''' <summary>
    ''' Stored by name, with "_" turned into a space, in ConversionLog.Type.
    ''' </summary>
    Public Enum EventType
        Exception
        Invalid_Entry
        Invalid_Date
        Invalid_Integer
        Invalid_Decimal
        Invalid_Boolean
        Invalid_DocType
        Invalid_State
        Invalid_Range
        Invalid_Township
        Truncation
        File_Not_Found
        BLAN
        Record_Balancing
        Duplicate_Doc_Numbers
        Start_Conversion
        End_Conversion
        Start_Section
        End_Section
    End Enum

    ''' <summary>
    ''' Stored by name, with "_" turned into a space, in ConversionLog.ConversionSection.
    ''' </summary>
    Public Enum ConversionSections
        Conversion
        Instruments
        Lookups
        Subdivisions
        Customers
        Documents
        Parties
        Legals
        Related
        Images
        SplitImages
        Birth
        Death
        BirthDeath
        Brands
        Marriage
        Military
    End Enum

    ''' <summary>
    ''' What ConvertImages does with an image already in the destination: radCopy, radCopySkip or
    ''' radMove.
    ''' </summary>
    Public Enum CopyOrMoveImage
        CopyOverwrite
        CopySkip
        Move
    End Enum

    Public Enum EventLogsType
        Add_Document = 1
    End Enum

    Public Enum EventLogsSection
        ProcessMLMilitary = 0
    End Enum

    ''' <summary>
    ''' A source value whose form the conversion cannot take.
    ''' </summary>
    Public Class DataFormatException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

#End Region

#Region " Destination Records "

    ''' <summary>
    ''' The identity of the latest row inserted into the table, by any connection (the
    ''' DataController providers insert on their own). 0 when the table has none.
    ''' </summary>
    Public Function GetNewRecordID(ByVal con As SqlConnection, ByVal tableName As String) As Integer
        Using cmd As New SqlCommand("SELECT IDENT_CURRENT(@table)", con)
            cmd.Parameters.AddWithValue("@table", tableName)
            Return Val(cmd.ExecuteScalar & "")
        End Using
    End Function

    Private Sub ExecuteWithValues(ByVal con As SqlConnection, ByVal sql As String, ByVal ParamArray values() As Object)
        Using cmd As New SqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Records in the records system's event log that the conversion added the document.
    ''' </summary>
    Public Sub InsertEventLogs(ByVal con As SqlConnection, ByVal docID As Integer, ByVal docNumber As String, ByVal eventType As EventLogsType, ByVal section As EventLogsSection)
        ExecuteWithValues(con, "INSERT INTO EventLogs (DocID, DocNumber, EventType, EventSection, EventDateTime) VALUES (@p0, @p1, @p2, @p3, GETDATE())",
                          docID, docNumber & "", CInt(eventType), CInt(section))
    End Sub

    ''' <summary>
    ''' The receipt item and the payment that tie the amount paid for the document to its receipt.
    ''' </summary>
    Public Sub InsertFees(ByVal con As SqlConnection, ByVal receiptID As Integer, ByVal docID As Integer, ByVal instrumentID As Integer, ByVal departmentID As Integer, ByVal amount As Decimal)
        ExecuteWithValues(con, "INSERT INTO ReceiptItems (ReceiptID, DocID, InstrumentID, DepartmentID, Amount) VALUES (@p0, @p1, @p2, @p3, @p4)",
                          receiptID, docID, instrumentID, departmentID, amount)
        ExecuteWithValues(con, "INSERT INTO Transactions (ReceiptID, DocID, Amount, TransactionDate) VALUES (@p0, @p1, @p2, GETDATE())",
                          receiptID, docID, amount)
    End Sub

    Public Sub UpdateConvertedReceiptItems(ByVal con As SqlConnection, ByVal docID As Integer, ByVal receiptID As Integer, ByVal instrumentID As Integer, ByVal amount As Decimal)
        ExecuteWithValues(con, "UPDATE ReceiptItems SET InstrumentID = @p0, Amount = @p1 WHERE ReceiptID = @p2 AND DocID = @p3",
                          instrumentID, amount, receiptID, docID)
    End Sub

    Public Sub UpdateConvertedTransactions(ByVal con As SqlConnection, ByVal docID As Integer, ByVal receiptID As Integer, ByVal amount As Decimal)
        ExecuteWithValues(con, "UPDATE Transactions SET Amount = @p0 WHERE ReceiptID = @p1 AND DocID = @p2",
                          amount, receiptID, docID)
    End Sub

    ''' <summary>
    ''' Copies every field of the validated record onto the stored one, except those named in keep
    ''' (its identity and creation data), and returns the stored record.
    ''' </summary>
    Private Function CopyFields(Of T)(ByVal existing As T, ByVal source As T, ByVal ParamArray keep() As String) As T
        For Each field In GetType(T).GetProperties()
            If field.CanWrite AndAlso Array.IndexOf(keep, field.Name) < 0 Then field.SetValue(existing, field.GetValue(source))
        Next
        Return existing
    End Function

    Public Function UpdateExistingDocFields(ByVal existing As Document, ByVal source As Document) As Document
        Return CopyFields(existing, source, "DocID", "ReceiptID", "CreateDateTime", "CreatorID")
    End Function

    Public Function UpdateExistingDocInstrumentFields(ByVal existing As DocumentInstrument, ByVal source As DocumentInstrument) As DocumentInstrument
        Return CopyFields(existing, source, "DocInstrumentID", "DocumentId")
    End Function

    Public Function UpdateExistingMarriageLicenseFields(ByVal existing As MarriageLicense, ByVal source As MarriageLicense) As MarriageLicense
        Return CopyFields(existing, source, "ID", "DocID")
    End Function

    Public Function UpdateExistingMarriagePartyFields(ByVal existing As MarriageParty, ByVal source As MarriageParty) As MarriageParty
        Return CopyFields(existing, source, "ID", "LicenseID")
    End Function

    Public Function UpdateExistingMarriageWitnessFields(ByVal existing As MarriageWitness, ByVal source As MarriageWitness) As MarriageWitness
        Return CopyFields(existing, source, "ID", "LicenseID")
    End Function

    Public Sub StoreMarriageParties(ByVal parties As IEnumerable(Of MarriageParty))
        For Each party In parties
            ConversionStorage.DataController.MarriageParty.StoreMarriageParty(party)
        Next
    End Sub

    Public Sub StoreMarriagePartyParents(ByVal parents As List(Of MarriagePartyParent))
        For Each parent In parents
            ConversionStorage.DataController.MarriageParty.StoreMarriagePartyParent(parent)
        Next
    End Sub

    Public Sub StoreConversionLogs(ByVal logs As List(Of ConversionLog))
        ConversionStorage.DataController.ConversionLogProvider.StoreConversionLogs(logs)
    End Sub

#End Region

#Region " Decimal and Boolean "

    ''' <summary>
    ''' A blank field name or an empty value gives 0; text that is no number is logged by
    ''' ParseDecimal and gives 0.
    ''' </summary>
    Public Function GetDataFieldAsDecimal(ByVal dataReader As OdbcDataReader, ByVal fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog) As Decimal
        If String.IsNullOrWhiteSpace(fieldName) OrElse IsDBNull(dataReader(fieldName)) Then Return 0D
        Return ParseDecimal(dataReader(fieldName), fieldName, logs, logTemplate).GetValueOrDefault()
    End Function

    ''' <summary>
    ''' A blank field name or an empty value gives False; otherwise ParseBoolean's rules.
    ''' </summary>
    Public Function GetDataFieldAsBoolean(ByVal dataReader As OdbcDataReader, ByVal fieldName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog) As Boolean
        If String.IsNullOrWhiteSpace(fieldName) OrElse IsDBNull(dataReader(fieldName)) Then Return False
        Return ParseBoolean(dataReader(fieldName), fieldName, logs, logTemplate).GetValueOrDefault()
    End Function

#End Region

End Module
