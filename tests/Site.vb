' Helpers of the site tests: a browser-like client of the running site (./start.sh) and the site's database.
' SITE_PORT and SQLSERVER_PORT name the ports when they are not the defaults.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' Holds one response as the tests see it: the numeric status, the Location header (Nothing when
''' the response has none) and the whole body decoded as UTF-8.
''' </summary>
Public Class Reply
    Public Status As Integer
    Public Location As String
    Public Body As String
End Class

Public Class SiteClient
    ''' <summary>
    ''' Every request of this client shares one cookie container, so the session cookie set at login
    ''' goes with each later Get and Post; each SiteClient is a separate browser session.
    ''' </summary>
    Private ReadOnly Cookies As New CookieContainer
    ''' <summary>
    ''' Read once, when the class is first used; SITE_PORT falls back to 8080, and the trailing
    ''' slash lets callers pass bare page names such as "login.aspx".
    ''' </summary>
    Public Shared ReadOnly BaseUrl As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("SITE_PORT"), "8080") & "/Admin/"

    ''' <summary>
    ''' Sends a GET when data is Nothing, otherwise a POST of the given bytes with the given content
    ''' type; Get, Post and PostFile all end here.
    ''' </summary>
    Private Function Send(ByVal path As String, ByVal contentType As String, ByVal data() As Byte) As Reply
        Dim req = CType(WebRequest.Create(BaseUrl & path), HttpWebRequest)
        req.CookieContainer = Cookies
        ' Redirects are not followed, so a 302 comes back as the Reply itself, and tests can check
        ' its status and Location.
        req.AllowAutoRedirect = False
        If data IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = contentType
            Using s = req.GetRequestStream()
                s.Write(data, 0, data.Length)
            End Using
        End If
        Dim resp As HttpWebResponse
        ' GetResponse throws a WebException for error statuses such as 404 or 500; those that
        ' carry a response become an ordinary Reply, while failures with no response (for example
        ' a refused connection) still propagate.
        Try
            resp = CType(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            resp = CType(ex.Response, HttpWebResponse)
        End Try
        Using resp
            Dim body = New StreamReader(resp.GetResponseStream(), Encoding.UTF8).ReadToEnd()
            Return New Reply With {.Status = CInt(resp.StatusCode), .Location = resp.Headers("Location"), .Body = body}
        End Using
    End Function

    Public Function [Get](ByVal path As String) As Reply
        Return Send(path, Nothing, Nothing)
    End Function

    ' Post form fields given as name, value, name, value ...
    Public Function Post(ByVal path As String, ParamArray fields() As String) As Reply
        ' Pairs are joined with "&" and both halves are escaped, so "a b" is sent as "a%20b"; an
        ' odd number of fields fails on the missing value.
        Dim sb As New StringBuilder
        For i = 0 To fields.Length - 1 Step 2
            sb.Append(If(i > 0, "&", "") & Uri.EscapeDataString(fields(i)) & "=" & Uri.EscapeDataString(fields(i + 1)))
        Next
        Return Send(path, "application/x-www-form-urlencoded", Encoding.UTF8.GetBytes(sb.ToString()))
    End Function

    ' Post a multipart form with one file
    Public Function PostFile(ByVal path As String, ByVal fileField As String, ByVal fileName As String, ByVal content() As Byte, ParamArray fields() As String) As Reply
        ' The boundary comes from the current tick count and is not checked against the content or
        ' field values.
        Dim boundary = "----test" & DateTime.Now.Ticks
        Dim ms As New MemoryStream
        ' Appends the UTF-8 bytes of a string to the body being built.
        Dim write = Sub(s As String) ms.Write(Encoding.UTF8.GetBytes(s), 0, Encoding.UTF8.GetByteCount(s))
        For i = 0 To fields.Length - 1 Step 2
            ' Each plain field becomes its own part: the boundary line, a Content-Disposition
            ' header, a blank line, the value, then CRLF; names and values are written unescaped.
            write("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & fields(i) & """" & vbCrLf & vbCrLf & fields(i + 1) & vbCrLf)
        Next
        write("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & fileField & """; filename=""" & fileName & """" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
        ' The file bytes go in raw, with no text encoding.
        ms.Write(content, 0, content.Length)
        ' The CRLF ends the file part, and the boundary with a trailing "--" closes the whole
        ' body.
        write(vbCrLf & "--" & boundary & "--" & vbCrLf)
        Return Send(path, "multipart/form-data; boundary=" & boundary, ms.ToArray())
    End Function

    ' A client logged in as the given user
    Public Shared Function LoggedIn(ByVal user As String, Optional ByVal password As String = "pw") As SiteClient
        Dim c As New SiteClient
        ' The login only counts when the site answers 302; any other status, such as 200 for the
        ' form shown again, throws.
        Dim r = c.Post("login.aspx", "username", user, "password", password)
        If r.Status <> 302 Then Throw New Exception("login failed for " & user)
        Return c
    End Function
End Class

Public Class Db
    Public Shared Function Open() As SqlConnection
        ' Pooling is off, so each Open makes a new physical connection that closes when disposed;
        ' SQLSERVER_PORT falls back to 14330.
        Dim conn As New SqlConnection("Data Source=127.0.0.1," & If(Environment.GetEnvironmentVariable("SQLSERVER_PORT"), "14330") & ";Initial Catalog=Travel_System_Centralized;User ID=sa;Password=sa;Pooling=false")
        conn.Open()
        Return conn
    End Function

    Private Shared Function Command(ByVal conn As SqlConnection, ByVal sql As String, ByVal prms() As Object) As SqlCommand
        Dim cmd As New SqlCommand(sql, conn)
        For i = 0 To prms.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, If(prms(i), DBNull.Value))
        Next
        Return cmd
    End Function

    ' Run a statement with the values of @p0, @p1 ...; returns the first column of the first row
    Public Shared Function Scalar(ByVal sql As String, ParamArray prms() As Object) As Object
        ' Each call opens and closes its own connection, so no state carries between calls.
        Using conn = Open()
            Return Command(conn, sql, prms).ExecuteScalar()
        End Using
    End Function

    Public Shared Function Rows(ByVal sql As String, ParamArray prms() As Object) As List(Of Dictionary(Of String, Object))
        Dim list As New List(Of Dictionary(Of String, Object))
        Using conn = Open(), r = Command(conn, sql, prms).ExecuteReader()
            While r.Read()
                Dim row As New Dictionary(Of String, Object)
                For i = 0 To r.FieldCount - 1
                    ' Each row maps column names to values, with NULLs kept as DBNull; when two
                    ' columns share a name, the later one wins.
                    row(r.GetName(i)) = r.GetValue(i)
                Next
                list.Add(row)
            End While
        End Using
        Return list
    End Function

    ' Insert a row and return its identity
    Public Shared Function Insert(ByVal sql As String, ParamArray prms() As Object) As Integer
        ' The SELECT runs in the same batch and session as the insert, so ExecuteScalar gets the
        ' identity value that this insert generated.
        Return CInt(Scalar(sql & "; SELECT @@IDENTITY", prms))
    End Function

    ' A new user (password "pw") of a new user level with the given permission on each table (table, permission, ...)
    Public Shared Function NewUser(ByVal parentUserID As Object, ParamArray permissions() As Object) As String
        ' The new level is one above the highest existing one, or 1 when the table is empty, so it
        ' never clashes with a level already stored.
        Dim level = CInt(Scalar("SELECT COALESCE(MAX([UserLevelID]), 0) + 1 FROM [dbo].[UserLevels]"))
        Scalar("INSERT INTO [dbo].[UserLevels] ([UserLevelID], [UserLevelName]) VALUES (@p0, @p1)", level, "Level" & level)
        ' Permissions are read in pairs: a table name, then the permission value for that table.
        For i = 0 To permissions.Length - 1 Step 2
            Scalar("INSERT INTO [dbo].[UserLevelPermissions] ([UserLevelID], [TableName], [Permission]) VALUES (@p0, @p1, @p2)", level, permissions(i), permissions(i + 1))
        Next
        ' The level and the tick count make each name new, for example "user7_" followed by the
        ' ticks.
        Dim name = "user" & level & "_" & DateTime.Now.Ticks
        ' @p0 serves as both UserName and FullName, and a Nothing parent is stored as NULL.
        Scalar("INSERT INTO [dbo].[Users] ([UserName], [Password], [FullName], [UserLevelID], [ParentUserID]) VALUES (@p0, 'pw', @p0, @p1, @p2)", name, level, parentUserID)
        Return name
    End Function
End Class
