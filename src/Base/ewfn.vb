'
' Shared functions of the pages.
'
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' True for Nothing, DBNull, or any value whose string form is exactly "". No trimming is done,
    ''' so a string of spaces counts as not empty.
    ''' </summary>
    Public Shared Function ew_Empty(ByVal value As Object) As Boolean
        Return value Is Nothing OrElse IsDBNull(value) OrElse Convert.ToString(value) = ""
    End Function

    Public Shared Function ew_NotEmpty(ByVal value As Object) As Boolean
        Return Not ew_Empty(value)
    End Function

    ' Query string value
    Public Shared Function ew_Get(ByVal name As String) As String
        ' If(..., "") turns a missing query-string key into "", so callers never get Nothing. A
        ' current HTTP request is required.
        Return If(HttpContext.Current.Request.QueryString(name), "")
    End Function

    ' Form value
    Public Shared Function ew_Post(ByVal name As String) As String
        ' Like ew_Get, but reads the posted form: a missing field gives "".
        Return If(HttpContext.Current.Request.Form(name), "")
    End Function

    ''' <summary>
    ''' Reads and writes the current session by key. Reading a key that was never set gives Nothing,
    ''' which ew_Empty treats as empty.
    ''' </summary>
    Public Shared Property ew_Session(ByVal name As String) As Object
        Get
            Return HttpContext.Current.Session(name)
        End Get
        Set(ByVal v As Object)
            HttpContext.Current.Session(name) = v
        End Set
    End Property

    Public Shared Sub ew_Write(ByVal value As Object)
        HttpContext.Current.Response.Write(value)
    End Sub

    Public Shared Sub ew_End()
        ' Response.End stops the request by raising ThreadAbortException, so no code after this
        ' call runs.
        HttpContext.Current.Response.End()
    End Sub

    Public Shared Function ew_HtmlEncode(ByVal value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(value))
    End Function

    Public Shared Function ew_UrlEncode(ByVal value As Object) As String
        Return HttpUtility.UrlEncode(Convert.ToString(value))
    End Function

    ' Encode a value for a JavaScript string in double quotes
    Public Shared Function ew_JsEncode2(ByVal value As Object) As String
        ' The backslash is replaced first; otherwise the backslashes added for quotes and line
        ' breaks would be doubled again. For example, a"b becomes a\"b, not a\\"b. Both quote
        ' kinds are escaped, so the result also fits a single-quoted string. Nothing gives "".
        Return Convert.ToString(value).Replace("\", "\\").Replace("""", "\""").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    Public Shared Sub ew_AddMessage(ByRef msg As String, ByVal msgtoadd As String)
        ' An empty message to add leaves msg untouched. Messages are joined with a line break: "A"
        ' then "B" gives "A<br />B".
        If ew_NotEmpty(msgtoadd) Then
            If ew_NotEmpty(msg) Then msg &= "<br />"
            msg &= msgtoadd
        End If
    End Sub

    Public Shared Sub ew_AddFilter(ByRef filter As String, ByVal newfilter As String)
        ' An empty new filter changes nothing.
        If ew_Empty(newfilter) Then Return
        If ew_NotEmpty(filter) Then
            ' Both sides are parenthesized so an OR inside either part cannot bind across the AND.
            ' "a=1 OR b=2" plus "c=3" gives "(a=1 OR b=2) AND (c=3)". A first filter is stored
            ' without parentheses.
            filter = "(" & filter & ") AND (" & newfilter & ")"
        Else
            filter = newfilter
        End If
    End Sub

    Public Shared Function ew_SameStr(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        ' Compares both sides trimmed, ordinal and case-sensitive. Nothing equals "" and "   ".
        Return String.Equals(Convert.ToString(v1).Trim(), Convert.ToString(v2).Trim())
    End Function

    Public Shared Function ew_SameText(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        ' Same as ew_SameStr but ignores case, so "YES" matches "yes".
        Return String.Equals(Convert.ToString(v1).Trim(), Convert.ToString(v2).Trim(), StringComparison.OrdinalIgnoreCase)
    End Function

    Public Shared Function ew_IsArrayList(ByVal value As Object) As Boolean
        Return TypeOf value Is ArrayList
    End Function

    Public Shared Function ew_ConvertToInt(ByVal value As Object) As Integer
        Dim i As Integer
        ' Anything that is not trimmed whole-number text within Integer range gives 0. " 42 "
        ' gives 42, while "4.5", "3000000000" and Nothing all give 0. A 0 result therefore cannot
        ' tell a missing value from a real zero.
        If Integer.TryParse(Convert.ToString(value).Trim(), i) Then Return i
        Return 0
    End Function

    Public Shared Function ew_ConvertToBool(ByVal value As Object) As Boolean
        If ew_Empty(value) Then Return False
        ' A Boolean is returned as it is.
        If TypeOf value Is Boolean Then Return value
        Dim s As String = Convert.ToString(value).Trim()
        ' Only "1", "true", "y" and "yes" (trimmed, any case) are True. "0", "no", "2" and all
        ' other text are False.
        Return s = "1" OrElse ew_SameText(s, "true") OrElse ew_SameText(s, "y") OrElse ew_SameText(s, "yes")
    End Function

    ' Whole number, empty allowed
    Public Shared Function ew_CheckInteger(ByVal value As Object) As Boolean
        ' An empty value passes, so optional fields are accepted. Text only needs an optional sign
        ' and digits, with no range check. "99999999999" passes here even though ew_ConvertToInt
        ' would turn it into 0.
        If ew_Empty(value) Then Return True
        Return System.Text.RegularExpressions.Regex.IsMatch(Convert.ToString(value).Trim(), "^[+-]?\d+$")
    End Function

    ' Escape a value for a SQL literal
    Public Shared Function ew_AdjustSql(ByVal value As Object) As String
        ' Doubling single quotes lets the text sit inside a '...' SQL literal: O'Brien becomes
        ' O''Brien. The value is trimmed first, so outer spaces are lost.
        Return Convert.ToString(value).Trim().Replace("'", "''")
    End Function

    Public Shared Function ew_CurrentDateTime() As DateTime
        Return DateTime.Now
    End Function

    ' Date formats by code: 5/9 year first, 6/10 month first, 7/11 day first; 9, 10 and 11 with the time
    Private Shared Function ew_DateFormat(ByVal format As Integer) As String
        Select Case format
            Case 5 : Return "yyyy/MM/dd"
            Case 6 : Return "MM/dd/yyyy"
            Case 7 : Return "dd/MM/yyyy"
            Case 9 : Return "yyyy/MM/dd HH:mm:ss"
            Case 10 : Return "MM/dd/yyyy HH:mm:ss"
            Case 11 : Return "dd/MM/yyyy HH:mm:ss"
            ' Any code not listed, 8 included, falls back to year first with the time.
            Case Else : Return "yyyy/MM/dd HH:mm:ss"
        End Select
    End Function

    Public Shared Function ew_FormatDateTime(ByVal value As Object, ByVal format As Integer) As Object
        ' Only non-string date values are formatted. Strings, even ones that look like dates, and
        ' non-dates (Nothing included) come back unchanged. The invariant culture keeps "/" as a
        ' literal slash.
        If Not IsDate(value) OrElse TypeOf value Is String Then Return value
        Return CDate(value).ToString(ew_DateFormat(format), System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ' Convert a date typed in the given format back to a date; other values are returned as they are
    Public Shared Function ew_UnformatDateTime(ByVal value As Object, ByVal format As Integer) As Object
        ' Only non-empty strings are parsed; dates, numbers and empty values pass through as they
        ' are.
        If ew_Empty(value) OrElse Not TypeOf value Is String Then Return value
        Dim dt As DateTime
        Dim fmt As String = ew_DateFormat(format)
        Dim inv = System.Globalization.CultureInfo.InvariantCulture
        ' The formats tried are the code's own format, its date-only part (the text before the
        ' space), and then year-first forms with slash or dash, each with or without the time.
        ' Text that matches none is returned unchanged for the caller to validate.
        If DateTime.TryParseExact(value.Trim(), New String() {fmt, fmt.Split(" "c)(0), "yyyy/MM/dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss", "yyyy/MM/dd", "yyyy-MM-dd"}, inv, System.Globalization.DateTimeStyles.None, dt) Then Return dt
        Return value
    End Function

    Public Shared Function ew_BtnCaption(ByVal caption As String) As String
        Return caption
    End Function

    Public Shared Sub ew_Header(ByVal cache As Boolean)
        Dim resp = HttpContext.Current.Response
        ' With cache False, the no-cache and no-store headers make the browser request the page
        ' again. The content type and charset are set in both cases.
        If Not cache Then
            resp.Cache.SetCacheability(HttpCacheability.NoCache)
            resp.Cache.SetNoStore()
        End If
        resp.ContentType = "text/html"
        resp.Charset = "utf-8"
    End Sub

    ' File name of the current page
    Public Shared Function ew_CurrentPage() As String
        Return ew_GetPageName(HttpContext.Current.Request.Path)
    End Function

    Public Shared Function ew_CurrentUrl() As String
        Return HttpContext.Current.Request.RawUrl
    End Function

    Public Shared Function ew_GetPageName(ByVal url As String) As String
        Dim s As String = url
        ' The query string is cut off before the last slash is searched, so a slash inside the
        ' query cannot be taken as part of the path. "/app/list.aspx?x=1" gives "list.aspx". Text
        ' with no slash is returned whole.
        If s.Contains("?") Then s = s.Substring(0, s.IndexOf("?"))
        Return s.Substring(s.LastIndexOf("/") + 1)
    End Function

    ' Full URL of a relative one
    Public Shared Function ew_ConvertFullUrl(ByVal url As String) As String
        ' Empty or already absolute ("://") values are returned unchanged. Other values are
        ' resolved against the current request URL, so "edit.aspx" is placed in the folder of the
        ' current page.
        If ew_Empty(url) OrElse url.Contains("://") Then Return url
        Return New Uri(HttpContext.Current.Request.Url, url).ToString()
    End Function

    Public Shared Sub ew_SetDebugMsg(ByVal msg As String)
        ' Written to the ASP.NET trace, which shows only when tracing is enabled.
        HttpContext.Current.Trace.Write(msg)
    End Sub

    ' No temporary images are made by this application
    Public Shared Sub ew_DeleteTmpImages()
    End Sub

    Public Shared Sub ew_SetAttr(ByVal attrs As cAttributes, ByVal values(,) As String)
        ' values is an n-by-2 array: column 0 holds the attribute name and column 1 its value. A
        ' later row with the same name overwrites an earlier one.
        For i As Integer = 0 To values.GetUpperBound(0)
            attrs(values(i, 0)) = values(i, 1)
        Next
    End Sub

    Public Shared Function ew_AppendClass(ByVal cls As String, ByVal newcls As String) As String
        ' An empty class list yields newcls alone. Duplicate class names are not checked.
        If ew_Empty(cls) Then Return newcls
        Return cls & " " & newcls
    End Function

    ' Quoted SQL value of a field
    Public Shared Function ew_QuotedValue(ByVal value As Object, ByVal datatype As Integer) As String
        ' Numbers and booleans are written bare, and everything else is single-quoted after
        ' escaping. Text O'Brien gives 'O''Brien', and number " 5 " gives 5.
        Select Case datatype
            Case EW_DATATYPE_NUMBER, EW_DATATYPE_BOOLEAN
                Return ew_AdjustSql(value)
            Case Else
                Return "'" & ew_AdjustSql(value) & "'"
        End Select
    End Function

    ' Search SQL of one field: value 1 with its operator, and value 2 joined by the condition
    Public Shared Function ew_GetSearchSql(ByVal Fld As cField, ByVal FldVal As String, ByVal FldOpr As String, ByVal FldCond As String, ByVal FldVal2 As String, ByVal FldOpr2 As String) As String
        Dim sSql1 As String = ew_SearchSqlPart(Fld, FldVal, FldOpr)
        Dim sSql2 As String = ew_SearchSqlPart(Fld, FldVal2, FldOpr2)
        ' The two parts are joined only when both exist and a condition such as AND or OR is
        ' given.
        If sSql1 <> "" AndAlso sSql2 <> "" AndAlso FldCond <> "" Then Return "(" & sSql1 & ") " & FldCond & " (" & sSql2 & ")"
        If sSql1 <> "" Then Return sSql1
        ' When part 1 is empty, part 2 is used only if a condition was given. With no condition,
        ' value 2 alone is ignored: value 1 "", value 2 "5", condition "OR" gives part 2 alone.
        Return IIf(FldCond <> "", sSql2, "")
    End Function

    Private Shared Function ew_SearchSqlPart(ByVal Fld As cField, ByVal FldVal As String, ByVal FldOpr As String) As String
        If ew_Empty(FldVal) Then Return ""
        Dim sExpr As String = Fld.FldExpression
        ' A non-numeric value for a numeric or boolean field drops the condition instead of
        ' producing invalid SQL, so that search term is ignored.
        If (Fld.FldDataType = EW_DATATYPE_NUMBER OrElse Fld.FldDataType = EW_DATATYPE_BOOLEAN) AndAlso Not IsNumeric(FldVal) Then Return ""
        ' LIKE and NOT LIKE match the value anywhere, STARTS WITH only at the start, and the
        ' comparison operators use the quoted value. An empty or unknown operator falls back to
        ' equality. The LIKE forms always quote, even for number fields.
        Select Case FldOpr
            Case "LIKE" : Return sExpr & " LIKE '%" & ew_AdjustSql(FldVal) & "%'"
            Case "NOT LIKE" : Return sExpr & " NOT LIKE '%" & ew_AdjustSql(FldVal) & "%'"
            Case "STARTS WITH" : Return sExpr & " LIKE '" & ew_AdjustSql(FldVal) & "%'"
            Case "=", "<>", "<", "<=", ">", ">=" : Return sExpr & " " & FldOpr & " " & ew_QuotedValue(FldVal, Fld.FldDataType)
            Case Else : Return sExpr & " = " & ew_QuotedValue(FldVal, Fld.FldDataType)
        End Select
    End Function

    ' Search SQL of comma separated values (any of them)
    Public Shared Function ew_GetMultiSearchSql(ByVal Fld As cField, ByVal FldVal As String) As String
        Dim sSql As String = ""
        ' Blank pieces are skipped, and each remaining piece becomes a contains match. The pieces
        ' are joined by OR without outer parentheses, which ew_AddFilter adds when the result is
        ' combined. Input "a,,b" gives two conditions; "" gives "".
        For Each sVal As String In FldVal.Split(","c)
            If sVal.Trim() <> "" Then
                If sSql <> "" Then sSql &= " OR "
                sSql &= Fld.FldExpression & " LIKE '%" & ew_AdjustSql(sVal) & "%'"
            End If
        Next
        Return sSql
    End Function

    ' Upload folder, physical (True) or relative to the site
    Public Shared Function ew_UploadPathEx(ByVal physical As Boolean, ByVal path As String) As String
        If Not physical Then Return path
        ' The physical folder sits under ~/Admin/ and is created if missing. CreateDirectory does
        ' nothing when the folder already exists.
        Dim sPath As String = HttpContext.Current.Server.MapPath("~/Admin/" & path)
        Directory.CreateDirectory(sPath)
        Return sPath
    End Function

    ' A file name not yet used in the folder
    Public Shared Function ew_UploadFileNameEx(ByVal folder As String, ByVal filename As String) As String
        ' Only the final name is kept, so any folder part of the client's file name is dropped.
        Dim sName As String = System.IO.Path.GetFileName(filename)
        Dim sBase As String = System.IO.Path.GetFileNameWithoutExtension(sName)
        Dim sExt As String = System.IO.Path.GetExtension(sName)
        Dim i As Integer = 0
        ' Numbering starts at 1 and counts up until a free name is found: if a.txt exists,
        ' a(1).txt is tried, then a(2).txt. The name is returned, not the full path.
        While File.Exists(System.IO.Path.Combine(folder, sName))
            i += 1
            sName = sBase & "(" & i & ")" & sExt
        End While
        Return sName
    End Function
End Class
