Imports System.Data.SqlClient

''' <summary>
''' The SQL Server stand-in that tests/run.sh starts (BRILALIO_SQL_SERVER), with a new database for
''' each test that asks for one.
''' </summary>
Module Destination

    ReadOnly Property Server As String
        Get
            Return If(Environment.GetEnvironmentVariable("BRILALIO_SQL_SERVER"), "127.0.0.1,14331")
        End Get
    End Property

    Function NewDatabase() As String
        Return "Test" & Guid.NewGuid.ToString("N").Substring(0, 12)
    End Function

    Function Query(ByVal database As String, ByVal sql As String) As DataTable
        Dim table As New DataTable
        Using adapter As New SqlDataAdapter(sql, $"Data Source={Server};Initial Catalog={database};Integrated Security=SSPI;")
            adapter.Fill(table)
        End Using
        Return table
    End Function

    ''' <summary>A folder of the test data (tests/data), as copied beside the test assembly.</summary>
    Function DataFolder(ByVal name As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name)
    End Function

    ''' <summary>
    ''' Points the database's resource_path (the image root the sections copy into) at the folder,
    ''' through the program's own SetOption.
    ''' </summary>
    Sub SetResourcePath(ByVal database As String, ByVal folder As String)
        Using connection As New SqlConnection($"Data Source={Server};Initial Catalog={database};Integrated Security=SSPI;")
            connection.Open()
            BrilaLio.GlobalMethods.SetOption("resource_path", folder, connection)
        End Using
    End Sub

    Function NewFolder() As String
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Return folder
    End Function

End Module
