' Checks the SQL Server stand-in (stubs/SqlServer) through System.Data.SqlClient.
' Start it first, e.g. on port 14330; SQLSERVER_PORT names another port.
Imports System.Data.SqlClient
Imports Xunit

Public Class SqlServerStubTests
    Private Shared Function Open() As SqlConnection
        Dim port = If(Environment.GetEnvironmentVariable("SQLSERVER_PORT"), "14330")
        ' Connects to the Test catalog, using the same SQLSERVER_PORT fallback as Db.
        Dim conn As New SqlConnection("Data Source=127.0.0.1," & port & ";Initial Catalog=Test;User ID=sa;Password=x")
        conn.Open()
        Return conn
    End Function

    ''' <summary>
    ''' Unlike Db's helper, parameters come as name/value pairs and values are bound unchanged, so a
    ''' NULL has to be passed as DBNull.Value.
    ''' </summary>
    Private Shared Function Cmd(conn As SqlConnection, sql As String, ParamArray prms() As Object) As SqlCommand
        Dim c As New SqlCommand(sql, conn)
        For i = 0 To prms.Length - 1 Step 2
            c.Parameters.AddWithValue(prms(i), prms(i + 1))
        Next
        Return c
    End Function

    <Fact>
    Public Sub RunsStatementsOnTheDatabase()
        ' The tick count gives each run a fresh table, so the identity starts at 1 and the three
        ' rows get IDs 1, 2 and 3.
        Dim table = "[dbo].[StubTest" & DateTime.Now.Ticks & "]"
        Dim created = New DateTime(2024, 5, 6, 7, 8, 9, 120)
        ' The second connection is used only near the end, to check that the rows are visible from
        ' another session.
        Using conn = Open(), other = Open()
            Cmd(conn, "CREATE TABLE " & table & " ([ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY, [Name] nvarchar(50) NULL, [Qty] int NULL, [Active] bit NULL, [Created] datetime NULL)").ExecuteNonQuery()
            Assert.Equal(1, Cmd(conn, "INSERT INTO " & table & " ([Name], [Qty], [Active], [Created]) VALUES (N'plain', 1, 0, GETDATE())").ExecuteNonQuery())
            ' SCOPE_IDENTITY returns a decimal in SQL Server, hence the CInt before comparing it
            ' with 2.
            Dim id = Cmd(conn, "INSERT INTO " & table & " ([Name], [Qty], [Active], [Created]) VALUES (@Name, @Qty, @Active, @Created); SELECT SCOPE_IDENTITY()",
                         "@Name", "it's", "@Qty", 42, "@Active", True, "@Created", created).ExecuteScalar()
            Assert.Equal(2, CInt(id))
            Cmd(conn, "INSERT INTO " & table & " ([Name], [Qty], [Active], [Created]) VALUES (@Name, @Qty, @Active, @Created)",
                "@Name", DBNull.Value, "@Qty", DBNull.Value, "@Active", DBNull.Value, "@Created", DBNull.Value).ExecuteNonQuery()

            Using r = Cmd(conn, "SELECT TOP 3 * FROM " & table & " WHERE [ID] >= @ID ORDER BY [ID]", "@ID", 1).ExecuteReader()
                Assert.True(r.Read())
                ' The first row checks only that int, nvarchar, int, bit and datetime come back as
                ' Integer, String, Integer, Boolean and DateTime, because its Created value comes
                ' from GETDATE.
                Assert.Equal({GetType(Integer), GetType(String), GetType(Integer), GetType(Boolean), GetType(DateTime)},
                             Enumerable.Range(0, 5).Select(Function(i) r.GetValue(i).GetType()))
                Assert.Equal("plain", r("Name"))
                Assert.True(r.Read())
                ' The apostrophe in "it's" must survive binding, and the milliseconds of created
                ' end in 0, a value datetime stores exactly.
                Assert.Equal(New Object() {2, "it's", 42, True, created}, Enumerable.Range(0, 5).Select(Function(i) r.GetValue(i)))
                Assert.True(r.Read())
                ' Columns 1 to 4 of the third row are NULL; ID, at index 0, is still set.
                Assert.True(Enumerable.Range(1, 4).All(Function(i) r.IsDBNull(i)))
                Assert.Equal(DBNull.Value, r("Name"))
                Assert.False(r.Read())
            End Using

            ' COUNT(*) comes back as an Integer, so it compares equal to 3.
            Assert.Equal(3, Cmd(other, "SELECT COUNT(*) FROM " & table).ExecuteScalar())
            ' An unknown column must raise a SqlException whose message names that column.
            Dim ex = Assert.Throws(Of SqlException)(Sub() Cmd(conn, "SELECT [Nope] FROM " & table).ExecuteReader())
            Assert.Contains("Nope", ex.Message)
            Cmd(conn, "DROP TABLE " & table).ExecuteNonQuery()
        End Using
    End Sub
End Class
