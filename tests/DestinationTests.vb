Imports System.Data.SqlClient

''' <summary>
''' The destination as the program itself talks to it: Convert's own tables and option, its
''' option and look-up SQL, and a failing statement on a connection that the conversion goes on
''' using afterwards.
''' </summary>
Public Class DestinationTests

    <Fact>
    Public Sub ConvertCreatesItsTablesAndTheProgramsSqlRunsOnTheConnection()
        Dim db = Convert(NewFolder())
        Using con As New SqlConnection($"Data Source={Server};Initial Catalog={db};Integrated Security=SSPI;")
            con.Open()
            For Each table In {"ConversionKey", "ConversionLog", "ConvReviewMissingDocsDB"}
                Assert.True(GlobalMethods.HasConversionTable(con, table), table)
            Next
            Assert.False(GlobalMethods.HasConversionTable(con, "Nothing'Here"))
            ' A failing statement is a SqlException; the conversion catches it and goes on on the same connection.
            Assert.Throws(Of SqlException)(Sub() Call New SqlCommand("SELECT NoSuchColumn FROM Options", con).ExecuteScalar())

            GlobalMethods.SetOption("conversion_data_enabled", "no", con)
            GlobalMethods.SetOption("conversion_start", "it's today", con)
            Assert.Equal("conversion_data_enabled=no|conversion_start=it's today",
                         String.Join("|", Query(db, "SELECT OptionKey, OptionValue FROM Options WHERE OptionKey LIKE 'conversion%' ORDER BY OptionID").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "=" & r(1))))

            ' Convert left the providers pointed at this database.
            ConversionStorage.DataController.Documents.StoreDocument(New ConversionStorage.Domain.Document With {.DocNumber = "9", .DepartmentID = 1, .RecordDateTime = #1/1/2001#, .CreateDateTime = Now, .LastModDateTime = Now})
            ConversionStorage.DataController.Documents.StoreDocument(New ConversionStorage.Domain.Document With {.DocNumber = "10", .DepartmentID = 1, .RecordDateTime = #1/2/2001#, .CreateDateTime = Now, .LastModDateTime = Now})
            Assert.Equal("10", GlobalMethods.getNextDocNumber(con, "9", "9".PadLeft(20, "0"c), 1))
            Assert.Equal("", GlobalMethods.getNextDocNumber(con, "10", "10".PadLeft(20, "0"c), 1))
        End Using
    End Sub

End Class
