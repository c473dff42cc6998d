'
' Connection, form, language, list options, pager and encryption objects.
'
Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' Connection to the database
    '
    Public Class cConnection
        Implements IDisposable

        ''' <summary>
        ''' Opened lazily on first use and shared by Execute, ExecuteScalar and GetRows; readers
        ''' from GetDataReader never use it.
        ''' </summary>
        Private m_Conn As SqlConnection
        Private m_TempConn As SqlConnection
        Private m_TempReader As SqlDataReader

        Public Shared ReadOnly Property ConnectionString As String
            Get
                ' Throws if the configuration has no connection string of this name.
                Return System.Configuration.ConfigurationManager.ConnectionStrings("Travel_System_Centralized").ConnectionString
            End Get
        End Property

        Private Shared Function OpenConnection() As SqlConnection
            Dim c As New SqlConnection(ConnectionString)
            c.Open()
            Return c
        End Function

        Private ReadOnly Property Connection As SqlConnection
            Get
                ' After Dispose this is Nothing again, so a later call reopens a fresh connection
                ' rather than failing.
                If m_Conn Is Nothing Then m_Conn = OpenConnection()
                Return m_Conn
            End Get
        End Property

        ' Command with the values of @p0, @p1 ...
        Private Function NewCommand(ByVal sql As String, ByVal prms As IList) As SqlCommand
            Dim cmd As New SqlCommand(sql, Connection)
            If prms IsNot Nothing Then
                For i As Integer = 0 To prms.Count - 1
                    ' Values bind by position as @p0, @p1 and so on, and a Nothing value becomes
                    ' DBNull so it is sent as SQL NULL.
                    cmd.Parameters.AddWithValue("@p" & i, IIf(prms(i) Is Nothing, DBNull.Value, prms(i)))
                Next
            End If
            Return cmd
        End Function

        Public Function Execute(ByVal sql As String, Optional ByVal prms As IList = Nothing) As Integer
            Using cmd = NewCommand(sql, prms)
                ' Returns the affected row count reported by ExecuteNonQuery; the command is
                ' disposed but the shared connection stays open.
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar(ByVal sql As String, Optional ByVal prms As IList = Nothing) As Object
            Using cmd = NewCommand(sql, prms)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Function GetLastInsertId() As Object
            ' @@IDENTITY is scoped to the session, so this must run on the same connection as the
            ' insert, which Execute guarantees by using m_Conn.
            Return ExecuteScalar("SELECT @@IDENTITY")
        End Function

        ' Reader on its own connection, closed with the reader
        Public Function GetDataReader(ByVal sql As String) As SqlDataReader
            ' Each call opens a separate connection, and CommandBehavior.CloseConnection closes it
            ' when the reader is closed, so several such readers can be open at once and the
            ' caller owns each.
            Dim cmd As New SqlCommand(sql, OpenConnection())
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ' One temporary reader at a time
        Public Function GetTempDataReader(ByVal sql As String) As SqlDataReader
            ' Opening a new temporary reader closes the previous one, so at most one is open on
            ' the temporary connection.
            CloseTempDataReader()
            If m_TempConn Is Nothing Then m_TempConn = OpenConnection()
            m_TempReader = New SqlCommand(sql, m_TempConn).ExecuteReader()
            Return m_TempReader
        End Function

        Public Sub CloseTempDataReader()
            ' Safe to call repeatedly; the field is reset so a second call does nothing.
            If m_TempReader IsNot Nothing Then m_TempReader.Close()
            m_TempReader = Nothing
        End Sub

        ' Current row of a reader, Nothing when there is none
        Public Function GetRow(ByVal dr As SqlDataReader) As OrderedDictionary
            ' A Nothing or closed reader yields Nothing, as does a reader with no current row,
            ' which raises InvalidOperationException.
            If dr Is Nothing OrElse dr.IsClosed Then Return Nothing
            Try
                Dim od As New OrderedDictionary
                For i As Integer = 0 To dr.FieldCount - 1
                    ' Keys are column names; a later column with the same name overwrites the
                    ' earlier value.
                    od(dr.GetName(i)) = dr.GetValue(i)
                Next
                Return od
            Catch ex As InvalidOperationException
                Return Nothing
            End Try
        End Function

        Public Function GetRows(ByVal sql As String, Optional ByVal prms As IList = Nothing) As ArrayList
            Dim rows As New ArrayList
            ' Reads on the shared connection and disposes both reader and command before
            ' returning, so the rows are plain dictionaries that outlive the reader.
            Using cmd = NewCommand(sql, prms), dr = cmd.ExecuteReader()
                While dr.Read()
                    rows.Add(GetRow(dr))
                End While
            End Using
            Return rows
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The temporary reader is closed before its connection, and both fields are reset so
            ' the object can be reused.
            CloseTempDataReader()
            If m_TempConn IsNot Nothing Then m_TempConn.Close()
            If m_Conn IsNot Nothing Then m_Conn.Close()
            m_TempConn = Nothing
            m_Conn = Nothing
        End Sub
    End Class

    '
    ' Posted form; Index > 0 reads the fields of grid row Index (x_Fld is posted as x<Index>_Fld)
    '
    Public Class cFormObj
        ''' <summary>
        ''' -1 and 0 both mean plain field names; only positive indexes rewrite them.
        ''' </summary>
        Public Index As Integer = -1

        Private Function FormName(ByVal name As String) As String
            ' Inserts the index before the first underscore: with Index 2, "x_Name" becomes
            ' "x2_Name"; a name without an underscore is unchanged.
            If Index <= 0 OrElse Not name.Contains("_") Then Return name
            Return name.Substring(0, name.IndexOf("_")) & Index & name.Substring(name.IndexOf("_"))
        End Function

        Public Function GetValue(ByVal name As String) As String
            Return HttpContext.Current.Request.Form(FormName(name))
        End Function

        ''' <summary>
        ''' Returns every posted value for a repeated field, or Nothing when the field was not
        ''' posted.
        ''' </summary>
        Public Function GetValues(ByVal name As String) As String()
            Return HttpContext.Current.Request.Form.GetValues(FormName(name))
        End Function

        Public Function HasValue(ByVal name As String) As Boolean
            Return HttpContext.Current.Request.Form(FormName(name)) IsNot Nothing
        End Function
    End Class

    '
    ' Phrases, read from App_Data/phrases.txt: "id=text", "Table/id=text" or "Table/Field/id=text"
    '
    Public Class cLanguage
        ''' <summary>
        ''' Shared, so the file is read once per application domain and every request after the
        ''' first reuses the same dictionary.
        ''' </summary>
        Private Shared m_Phrases As Dictionary(Of String, String)

        Public Sub New(ByVal APage As AspNetMakerPage)
            If m_Phrases Is Nothing Then
                ' Keys are case-insensitive; a later line with the same key overwrites an earlier
                ' one.
                Dim phrases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each sLine As String In File.ReadAllLines(HttpContext.Current.Server.MapPath("~/App_Data/phrases.txt"))
                    ' The search starts at position 1, so a line beginning with "=" still needs a
                    ' later "=" and a key of at least one character.
                    Dim i As Integer = sLine.IndexOf("=", 1)
                    ' Lines starting with "#" and lines without "=" are ignored; everything after
                    ' the first "=" is the text, further "=" included.
                    If i > 0 AndAlso Not sLine.StartsWith("#") Then phrases(sLine.Substring(0, i)) = sLine.Substring(i + 1)
                Next
                ' Assigned only after the whole file is read, so other requests never see a
                ' half-filled dictionary.
                m_Phrases = phrases
            End If
        End Sub

        Private Function Find(ByVal key As String) As String
            Dim s As String = Nothing
            If m_Phrases.TryGetValue(key, s) Then Return s
            Return Nothing
        End Function

        Public Function Phrase(ByVal id As String) As String
            ' A missing phrase falls back to its id, so the page shows the key instead of blank
            ' text.
            Return If(Find(id), id)
        End Function

        Public Function TablePhrase(ByVal tblvar As String, ByVal id As String) As String
            ' Unlike Phrase, a missing table or field phrase yields an empty string.
            Return If(Find(tblvar & "/" & id), "")
        End Function

        Public Function FieldPhrase(ByVal tblvar As String, ByVal fldvar As String, ByVal id As String) As String
            Return If(Find(tblvar & "/" & fldvar & "/" & id), "")
        End Function
    End Class

    '
    ' List options: the links in each row of a list, or the export links
    '
    Public Class cListOption
        Public Name As String
        Public Body As String = ""
        Public Visible As Boolean = True
        Public OnLeft As Boolean
        Public CssStyle As String = ""

        Public Sub New(ByVal AName As String)
            Name = AName
        End Sub
    End Class

    Public Class cListOptions
        ''' <summary>
        ''' Options render in the order they were added.
        ''' </summary>
        Public Items As New List(Of cListOption)
        Public Tag As String = "td"
        Public Separator As String = ""

        Public Function Add(ByVal name As String) As cListOption
            Dim opt As New cListOption(name)
            Items.Add(opt)
            Return opt
        End Function

        Public Function GetItem(ByVal name As String) As cListOption
            Return Items.Find(Function(o) o.Name = name)
        End Function

        Public Sub HideAllOptions()
            For Each opt In Items
                opt.Visible = False
            Next
        End Sub

        Public Sub LoadDefault()
            For Each opt In Items
                opt.Body = ""
            Next
        End Sub

        ' Write the visible options of one side ("left", "right" or all) as header cells or as their bodies
        Public Sub Render(ByVal part As String, Optional ByVal pos As String = "")
            Dim sb As New System.Text.StringBuilder
            For Each opt In Items
                ' pos "left" keeps options with OnLeft True, "right" keeps the rest, and an empty
                ' pos keeps every visible option.
                If opt.Visible AndAlso (pos = "" OrElse opt.OnLeft = (pos = "left")) Then
                    ' The separator goes only between written options, never before the first.
                    If sb.Length > 0 AndAlso Separator <> "" Then sb.Append(Separator)
                    Dim sStyle As String = IIf(opt.CssStyle <> "", " style=""" & opt.CssStyle & """", "")
                    ' The header part writes an empty cell for each option so header and data rows
                    ' have the same column count.
                    sb.Append("<" & Tag & sStyle & ">" & IIf(part = "header", "&nbsp;", opt.Body) & "</" & Tag & ">")
                End If
            Next
            ew_Write(sb.ToString())
        End Sub
    End Class

    '
    ' Previous / next pager
    '
    Public Class cPagerButton
        Public Enabled As Boolean
        Public Start As Integer
    End Class

    Public Class cPrevNextPager
        Public FirstButton As New cPagerButton
        Public PrevButton As New cPagerButton
        Public NextButton As New cPagerButton
        Public LastButton As New cPagerButton
        Public RecordCount As Integer
        Public PageSize As Integer
        Public FromIndex As Integer
        Public ToIndex As Integer
        Public CurrentPage As Integer
        Public PageCount As Integer

        Public Sub New(ByVal StartRec As Integer, ByVal DisplayRecs As Integer, ByVal TotalRecs As Integer)
            RecordCount = TotalRecs
            ' A non-positive DisplayRecs means one page holding all records, at least 1 so the
            ' divisions below cannot be by zero.
            PageSize = IIf(DisplayRecs > 0, DisplayRecs, Math.Max(TotalRecs, 1))
            FromIndex = Math.Max(StartRec, 1)
            ' For StartRec 21, DisplayRecs 10 and TotalRecs 45 this gives records 21 to 30 on page
            ' 3 of 5.
            ToIndex = Math.Min(FromIndex + PageSize - 1, TotalRecs)
            CurrentPage = (FromIndex - 1) \ PageSize + 1
            ' With no records the page count is 0 and the last-page start is 0, so the last button
            ' stays disabled.
            PageCount = (TotalRecs - 1) \ PageSize + 1
            Dim lastStart As Integer = (PageCount - 1) * PageSize + 1
            FirstButton.Start = 1
            FirstButton.Enabled = FromIndex > 1
            PrevButton.Start = Math.Max(FromIndex - PageSize, 1)
            PrevButton.Enabled = FromIndex > 1
            NextButton.Start = FromIndex + PageSize
            ' In the example above the next page starts at 31 and is enabled because 31 is at most
            ' 45; the previous page starts at 11.
            NextButton.Enabled = FromIndex + PageSize <= TotalRecs
            LastButton.Start = lastStart
            ' The last page starts at 41 in the example, so the button is enabled on every page
            ' before it.
            LastButton.Enabled = FromIndex < lastStart
        End Sub
    End Class

    '
    ' TEA (tiny encryption algorithm), for values sent to the browser and back
    '
    Public Class cTEA
        ''' <summary>
        ''' Added to sum once per round by Encrypt; Decrypt starts from the round count times this
        ''' value and subtracts it back down to zero.
        ''' </summary>
        Private Const Delta As UInteger = &H9E3779B9UI

        Public Shared Function Encrypt(ByVal data As String, ByVal key As String) As String
            ' An empty string maps to an empty string in both directions.
            If data = "" Then Return ""
            Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(data)
            ' Bytes are packed four per word, low byte first, and inputs of four bytes or fewer
            ' get an extra zero word so there are at least two words: 3 bytes give 2 words, 9
            ' bytes give 3.
            Dim v(((bytes.Length + 3) \ 4) - 1 + IIf(bytes.Length < 5, 1, 0)) As UInteger
            For i As Integer = 0 To bytes.Length - 1
                v(i \ 4) = v(i \ 4) Or (CUInt(bytes(i)) << ((i Mod 4) * 8))
            Next
            Dim k() As UInteger = KeyWords(key)
            ' Corrected block TEA over the whole array
            Dim n As Integer = v.Length
            Dim z As UInteger = v(n - 1), sum As UInteger = 0
            ' Fewer words mean more rounds: 2 words give 6 + 26 = 32 rounds.
            For q As Integer = 1 To 6 + 52 \ n
                ' Arithmetic goes through ULong and is masked back to 32 bits because Visual Basic
                ' checks integer overflow by default, and a wrapping add would otherwise throw.
                sum = CUInt((CULng(sum) + Delta) And &HFFFFFFFFUL)
                For p As Integer = 0 To n - 1
                    ' Each word is mixed with the next word (wrapping to word 0 at the end) and
                    ' with z, the word just updated.
                    v(p) = CUInt((CULng(v(p)) + MX(sum, v((p + 1) Mod n), z, p, k)) And &HFFFFFFFFUL)
                    z = v(p)
                Next
            Next
            Dim result(n * 4 - 1) As Byte
            For i As Integer = 0 To n - 1
                BitConverter.GetBytes(v(i)).CopyTo(result, i * 4)
            Next
            ' The Base64 text is made URL-safe by swapping "+" and "/" and dropping the "="
            ' padding.
            Return Convert.ToBase64String(result).Replace("+", "-").Replace("/", "_").Replace("=", "")
        End Function

        ' The reverse of Encrypt with the same key
        Public Shared Function Decrypt(ByVal data As String, ByVal key As String) As String
            If data = "" Then Return ""
            Dim s As String = data.Replace("-", "+").Replace("_", "/")
            ' Restores the dropped padding: an 8-byte result encodes to 11 characters, and (4 - 11
            ' Mod 4) Mod 4 = 1 adds one "=" to make 12.
            Dim bytes() As Byte = Convert.FromBase64String(s.PadRight(s.Length + (4 - s.Length Mod 4) Mod 4, "="c))
            Dim n As Integer = bytes.Length \ 4
            Dim v(n - 1) As UInteger
            For i As Integer = 0 To n - 1
                v(i) = BitConverter.ToUInt32(bytes, i * 4)
            Next
            Dim k() As UInteger = KeyWords(key)
            ' Starts from the sum the last encryption round reached, computed with the same round
            ' formula from the word count.
            Dim sum As UInteger = CUInt((CULng(6 + 52 \ n) * Delta) And &HFFFFFFFFUL)
            While sum <> 0
                For p As Integer = n - 1 To 0 Step -1
                    ' Walks the words backwards and subtracts the same mix; 2^32 is added before
                    ' subtracting so the ULong never goes negative.
                    v(p) = CUInt((CULng(v(p)) + &H100000000UL - MX(sum, v((p + 1) Mod n), v((p + n - 1) Mod n), p, k)) And &HFFFFFFFFUL)
                Next
                sum = CUInt((CULng(sum) + &H100000000UL - Delta) And &HFFFFFFFFUL)
            End While
            For i As Integer = 0 To n - 1
                BitConverter.GetBytes(v(i)).CopyTo(bytes, i * 4)
            Next
            ' The zero bytes of the final word become Chr(0) after decoding and are trimmed away.
            Return System.Text.Encoding.UTF8.GetString(bytes, 0, n * 4).TrimEnd(Chr(0))
        End Function

        Private Shared Function KeyWords(ByVal key As String) As UInteger()
            ' The key is padded with spaces or cut to 16 characters, and only the first 16 UTF-8
            ' bytes are packed, low byte first, into four words.
            Dim kb() As Byte = System.Text.Encoding.UTF8.GetBytes(key.PadRight(16).Substring(0, 16))
            Dim k(3) As UInteger
            For i As Integer = 0 To 15
                k(i \ 4) = k(i \ 4) Or (CUInt(kb(i)) << ((i Mod 4) * 8))
            Next
            Return k
        End Function

        Private Shared Function MX(ByVal sum As UInteger, ByVal y As UInteger, ByVal z As UInteger, ByVal p As Integer, ByVal k() As UInteger) As UInteger
            ' Bits 2 and 3 of sum, combined with the word position, choose which of the four key
            ' words is used.
            Dim e As UInteger = (sum >> 2) And 3UI
            Return CUInt((((CULng((z >> 5) Xor (y << 2)) + CULng((y >> 3) Xor (z << 4))) And &HFFFFFFFFUL) Xor ((CULng(sum Xor y) + CULng(k((p And 3) Xor e) Xor z)) And &HFFFFFFFFUL)) And &HFFFFFFFFUL)
        End Function
    End Class
End Class
