'
' Table and field objects.
'
Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' HTML attributes, written as name="value" pairs
    '
    Public Class cAttributes
        Inherits Dictionary(Of String, String)

        ''' <summary>
        ''' Shadows the dictionary indexer so reading a missing name returns "" instead of throwing
        ''' KeyNotFoundException. This lets callers such as RowAttributes read attrs("class") before
        ''' it exists. Setting a name adds it or replaces it.
        ''' </summary>
        Default Public Overloads Property Item(ByVal name As String) As String
            Get
                Dim v As String = Nothing
                If TryGetValue(name, v) Then Return v
                Return ""
            End Get
            Set(ByVal v As String)
                MyBase.Item(name) = v
            End Set
        End Property

        ''' <summary>
        ''' Each pair is led by a space, so the result can follow a tag name directly. Pairs with
        ''' empty values are left out entirely. Values are HTML-encoded but names are not. {class:
        ''' "a", title: ""} gives ` class="a"`.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim sb As New System.Text.StringBuilder
            For Each kv In Me
                If ew_NotEmpty(kv.Value) Then sb.Append(" " & kv.Key & "=""" & ew_HtmlEncode(kv.Value) & """")
            Next
            Return sb.ToString()
        End Function
    End Class

    '
    ' Advanced search values of a field
    '
    Public Class cAdvancedSearch
        ''' <summary>
        ''' All five default to "", so an unset search reads as empty rather than Nothing.
        ''' </summary>
        Public SearchValue As Object = ""
        Public SearchOperator As String = ""
        Public SearchCondition As String = ""
        Public SearchValue2 As Object = ""
        Public SearchOperator2 As String = ""
    End Class

    '
    ' Uploaded file of a field
    '
    Public Class cUpload
        Public TblVar As String
        Public FldVar As String
        ''' <summary>
        ''' An index of -1 or 0 adds no number to input names, while grid rows use their positive
        ''' row index.
        ''' </summary>
        Public Index As Integer = -1
        ''' <summary>
        ''' DBNull in Value means no file has been posted; SaveToFile refuses to write then.
        ''' </summary>
        Public DbValue As Object = DBNull.Value
        Public Value As Object = DBNull.Value
        Public FileName As String = ""
        Public Action As String = ""

        Public Sub New(ByVal ATblVar As String, ByVal AFldVar As String)
            TblVar = ATblVar
            FldVar = AFldVar
        End Sub

        ' Name of the posted input, with the row index of a grid
        Private ReadOnly Property FormName(ByVal prefix As String) As String
            Get
                ' FldVar loses its first character, so "x_Photo" with prefix "a" and Index 2 gives
                ' "a2_Photo", while Index -1 gives "a_Photo". The same field thus has one name for
                ' its file input ("x") and one for its action ("a").
                Return prefix & IIf(Index <= 0, "", Index.ToString()) & FldVar.Substring(1)
            End Get
        End Property

        ' Read the posted file and the keep (1) / remove (2) / replace (3) action
        Public Function UploadFile() As Boolean
            ' Value and FileName are cleared first so a file from an earlier call does not carry
            ' over when nothing is posted.
            Action = HttpContext.Current.Request.Form(FormName("a"))
            Value = DBNull.Value
            FileName = ""
            Dim file As HttpPostedFile = HttpContext.Current.Request.Files(FormName("x"))
            If file IsNot Nothing AndAlso file.ContentLength > 0 Then
                ' The file is read into a byte array sized to ContentLength, and only the name
                ' part of the client's path is kept.
                Dim data(file.ContentLength - 1) As Byte
                file.InputStream.Read(data, 0, data.Length)
                Value = data
                FileName = System.IO.Path.GetFileName(file.FileName)
            End If
            ' Returns True whether or not a file came, so callers must check Value or FileName.
            Return True
        End Function

        Public Function SaveToFile(ByVal Path As String, ByVal NewFileName As String, ByVal Overwrite As Boolean) As Boolean
            ' With no file, nothing is written and False is returned.
            If IsDBNull(Value) Then Return False
            ' Unless overwriting, the name becomes an unused one from ew_UploadFileNameEx, such as
            ' "a(1).jpg". With Overwrite True, an existing file of that name is replaced. The
            ' folder must already exist, which ew_UploadPathEx(True, ...) ensures.
            If Not Overwrite Then NewFileName = ew_UploadFileNameEx(Path, NewFileName)
            File.WriteAllBytes(System.IO.Path.Combine(Path, NewFileName), Value)
            Return True
        End Function
    End Class

    '
    ' Field
    '
    Public Class cField
        Public TblVar As String
        Public FldVar As String
        Public FldName As String
        ''' <summary>
        ''' SQL text for the column, used in filters, sorts and key conditions. NewField sets it to
        ''' the bracketed column name.
        ''' </summary>
        Public FldExpression As String
        Public FldDataType As Integer
        Public FldDateTimeFormat As Integer
        Public FldIsDetailKey As Boolean
        Public Visible As Boolean = True
        Public [ReadOnly] As Boolean
        ''' <summary>
        ''' The value last set through FormValue, QueryStringValue or DbValue, whichever setter ran
        ''' last.
        ''' </summary>
        Public CurrentValue As Object
        Public OldValue As Object
        Public ViewValue As Object
        Public EditValue As Object
        ''' <summary>
        ''' An empty HrefValue means the field has no link, and LinkAttributes then returns "".
        ''' </summary>
        Public HrefValue As Object = ""
        Public TooltipValue As Object = ""
        Public CustomMsg As String = ""
        Public ViewCustomAttributes As String = ""
        Public EditCustomAttributes As String = ""
        Public LinkCustomAttributes As String = ""
        Public CellCssStyle As String = ""
        Public CellCssClass As String = ""
        Public CellAttrs As New cAttributes
        Public ViewAttrs As New cAttributes
        Public EditAttrs As New cAttributes
        Public LinkAttrs As New cAttributes
        Public AdvancedSearch As New cAdvancedSearch
        Public Upload As cUpload
        Private m_FormValue As Object
        Private m_QueryStringValue As Object
        Private m_DbValue As Object
        Private m_ErrMsg As String

        Public Sub New(ByVal ATblVar As String, ByVal AFldVar As String, ByVal AFldName As String, ByVal AFldExpression As String, ByVal AFldDataType As Integer)
            TblVar = ATblVar
            FldVar = AFldVar
            FldName = AFldName
            FldExpression = AFldExpression
            FldDataType = AFldDataType
        End Sub

        Public ReadOnly Property FldCaption As String
            Get
                ' Substring(2) strips the "x_" prefix, so the phrase key is the bare field
                ' variable. An empty phrase falls back to the column name.
                Dim s As String = Language.FieldPhrase(TblVar, FldVar.Substring(2), "FldCaption")
                Return IIf(s <> "", s, FldName)
            End Get
        End Property

        Public ReadOnly Property FldTagCaption(ByVal i As Integer) As String
            Get
                ' The index is appended to the phrase name, for example FldTagCaption1. There is
                ' no fallback, so a missing phrase gives whatever Language returns.
                Return Language.FieldPhrase(TblVar, FldVar.Substring(2), "FldTagCaption" & i)
            End Get
        End Property

        Public Property FldErrMsg As String
            Get
                ' A message that was set wins. Otherwise a phrase picked by data type is followed
                ' by " - " and the caption.
                If m_ErrMsg <> "" Then Return m_ErrMsg
                Return Language.Phrase(IIf(FldDataType = EW_DATATYPE_NUMBER, "IncorrectInteger", "IncorrectField")) & " - " & FldCaption
            End Get
            Set(ByVal v As String)
                m_ErrMsg = v
            End Set
        End Property

        Public Property FormValue As Object
            Get
                Return m_FormValue
            End Get
            Set(ByVal v As Object)
                ' Each of the three value setters also overwrites CurrentValue. Setting DbValue
                ' after FormValue therefore makes CurrentValue the database value.
                m_FormValue = v
                CurrentValue = v
            End Set
        End Property

        Public Property QueryStringValue As Object
            Get
                Return m_QueryStringValue
            End Get
            Set(ByVal v As Object)
                m_QueryStringValue = v
                CurrentValue = v
            End Set
        End Property

        Public Property DbValue As Object
            Get
                Return m_DbValue
            End Get
            Set(ByVal v As Object)
                m_DbValue = v
                CurrentValue = v
            End Set
        End Property

        ' View value for a list cell
        Public ReadOnly Property ListViewValue As String
            Get
                Dim s As String = Convert.ToString(ViewValue)
                ' Blank or whitespace-only values give &nbsp;, so the cell receives a non-breaking
                ' space instead of nothing.
                Return IIf(s.Trim() <> "", s, "&nbsp;")
            End Get
        End Property

        ' Sort order kept in session
        Public Property Sort As String
            Get
                ' Holds "ASC", "DESC" or "" as set by cTable.UpdateSort, per table and field.
                ' cTable.SortUrl reads it to offer the opposite order.
                Return Convert.ToString(ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_" & EW_TABLE_SORT & "_" & FldVar))
            End Get
            Set(ByVal v As String)
                ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_" & EW_TABLE_SORT & "_" & FldVar) = v
            End Set
        End Property

        ' Search value kept in session: SearchValue, SearchOperator, SearchCondition, SearchValue2 or SearchOperator2
        Public Function GetAdvancedSearch(ByVal name As String) As Object
            ' Maps the name to its input prefix (x_, z_, v_, y_, w_). A name outside these five
            ' throws KeyNotFoundException.
            Dim prefix As String = New Dictionary(Of String, String) From {{"SearchValue", "x_"}, {"SearchOperator", "z_"}, {"SearchCondition", "v_"}, {"SearchValue2", "y_"}, {"SearchOperator2", "w_"}}(name)
            ' The key uses the field variable without "x_". For field x_City and "SearchOperator"
            ' it ends in "_z_City", the same key cTable.SetAdvancedSearch("z_City", ...) writes. A
            ' missing value gives "".
            Return Convert.ToString(ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_" & EW_TABLE_ADVANCED_SEARCH & "_" & prefix & FldVar.Substring(2)))
        End Function

        Public ReadOnly Property CellAttributes As String
            Get
                ' Works on a copy so the style and class settings never change CellAttrs itself.
                ' Here the class replaces any class in CellAttrs instead of being appended.
                Dim attrs As New cAttributes
                For Each kv In CellAttrs
                    attrs(kv.Key) = kv.Value
                Next
                If CellCssStyle <> "" Then attrs("style") = CellCssStyle
                If CellCssClass <> "" Then attrs("class") = CellCssClass
                Return attrs.ToString()
            End Get
        End Property

        Public ReadOnly Property ViewAttributes As String
            Get
                ' Custom attribute text is appended raw after the encoded pairs, without any
                ' encoding.
                Return ViewAttrs.ToString() & IIf(ViewCustomAttributes <> "", " " & ViewCustomAttributes, "")
            End Get
        End Property

        Public ReadOnly Property EditAttributes As String
            Get
                Return EditAttrs.ToString() & IIf(EditCustomAttributes <> "", " " & EditCustomAttributes, "")
            End Get
        End Property

        ' Link attributes, empty when the field has no link
        Public ReadOnly Property LinkAttributes As String
            Get
                ' The link is trimmed and, when empty, no attributes at all are returned, so
                ' LinkAttrs is ignored. The href itself is not HTML-encoded here.
                Dim sHref As String = Convert.ToString(HrefValue).Trim()
                If sHref = "" Then Return ""
                Return " href=""" & sHref & """" & LinkAttrs.ToString() & IIf(LinkCustomAttributes <> "", " " & LinkCustomAttributes, "")
            End Get
        End Property

        Public Sub ResetAttrs()
            ' Clears all render settings of the field; cTable.ResetAttrs calls this for every
            ' field.
            CellAttrs.Clear()
            ViewAttrs.Clear()
            EditAttrs.Clear()
            LinkAttrs.Clear()
            CellCssStyle = ""
            CellCssClass = ""
            ViewCustomAttributes = ""
            EditCustomAttributes = ""
            LinkCustomAttributes = ""
        End Sub

        ' Put a value in a row to write, converted to the field's type; an empty value gives the default
        Public Sub SetDbValue(ByRef rs As OrderedDictionary, ByVal value As Object, ByVal [default] As Object, ByVal skip As Boolean)
            ' Skip leaves both rs and DbValue untouched.
            If skip Then Return
            ' The default is stored when the value is empty or cannot be converted, such as text
            ' for a number or a non-date for a date field.
            Dim v As Object = [default]
            If ew_NotEmpty(value) Then
                Select Case FldDataType
                    Case EW_DATATYPE_NUMBER
                        ' Whole numbers within Integer range are stored as Integer and all others
                        ' stay Decimal. "12.0" gives 12, "12.5" gives 12.5, and "5000000000" stays
                        ' Decimal. The second If is part of the first one's Then clause, so it
                        ' runs only for numeric input.
                        If IsNumeric(value) Then v = CDec(value) : If v = Math.Truncate(v) AndAlso Math.Abs(v) <= Integer.MaxValue Then v = CInt(v)
                    Case EW_DATATYPE_BOOLEAN
                        ' Booleans follow ew_ConvertToBool, so "y" is True and "no" is False.
                        v = ew_ConvertToBool(value)
                    Case EW_DATATYPE_DATE, EW_DATATYPE_TIME
                        If IsDate(value) Then v = CDate(value)
                    Case Else
                        v = Convert.ToString(value)
                End Select
            End If
            ' Setting DbValue also updates CurrentValue. The row is keyed by column name, which
            ' Insert and Update use as the column to write.
            DbValue = v
            rs(FldName) = v
        End Sub
    End Class

    '
    ' Table
    '
    Public Class cTable
        Implements IDisposable

        ''' <summary>
        ''' TableVar builds session keys, page file names and caption lookups. TableName is the
        ''' database table.
        ''' </summary>
        Public TableVar As String
        Public TableName As String
        Public SqlFrom As String
        Public SqlOrderBy As String = ""
        ''' <summary>
        ''' SQL uses CurrentFilter alone, while ListSQL and SelectCountSQL AND it onto the session
        ''' filter.
        ''' </summary>
        Public CurrentFilter As String = ""
        ''' <summary>
        ''' Keyed by column name in the order NewField is called. Delete and the key properties do
        ''' not use it; they rely on KeyFields.
        ''' </summary>
        Public Fields As New OrderedDictionary
        ''' <summary>
        ''' This order fixes the order of conditions in KeyFilter, pairs in KeyUrl and parameters in
        ''' Delete.
        ''' </summary>
        Public KeyFields As New List(Of cField)
        Public RowType As Integer
        Public RowAttrs As New cAttributes
        Public CssClass As String = ""
        Public CssStyle As String = ""
        Public TableCustomInnerHtml As String = ""
        Public Export As String = ""
        Public ExportAll As Boolean = True
        Public CurrentAction As String = ""
        Public EventCancelled As Boolean
        Public CancelMessage As String = ""
        Public SendEmail As Boolean
        Public UseTokenInUrl As Boolean
        Public AllowAddDeleteRow As Boolean = True
        Public GridAddRowCount As Integer = 5
        Public DetailAdd As Boolean
        Public DetailEdit As Boolean
        Public CurrentOrder As String = ""
        Public CurrentOrderType As String = ""
        Protected m_Page As AspNetMakerPage

        Public Sub New(ByVal APage As AspNetMakerPage, ByVal ATableVar As String, ByVal ATableName As String)
            m_Page = APage
            TableVar = ATableVar
            TableName = ATableName
            SqlFrom = "[dbo].[" & ATableName & "]"
        End Sub

        ' New field of this table, named x_<FldVar> in forms
        Protected Function NewField(ByVal AFldVar As String, ByVal AFldName As String, ByVal ADataType As Integer) As cField
            ' Fields get the "x_" prefix for forms and a bracketed column name for SQL. A second
            ' field with the same column name makes OrderedDictionary.Add throw ArgumentException.
            Dim fld As New cField(TableVar, "x_" & AFldVar, AFldName, "[" & AFldName & "]", ADataType)
            Fields.Add(AFldName, fld)
            Return fld
        End Function

        Protected Function NewField(ByVal AFldName As String, ByVal ADataType As Integer) As cField
            ' Uses the column name as the variable name too, so NewField("City", type) gets FldVar
            ' "x_City".
            Return NewField(AFldName, AFldName, ADataType)
        End Function

        Protected Sub AddKey(ByVal fld As cField)
            KeyFields.Add(fld)
        End Sub

        Public ReadOnly Property TableCaption As String
            Get
                ' Falls back to TableVar when the language file has no caption.
                Dim s As String = Language.TablePhrase(TableVar, "TblCaption")
                Return IIf(s <> "", s, TableVar)
            End Get
        End Property

        ' Session values of this table
        Public Property SessionValue(ByVal name As String) As Object
            Get
                ' Each key starts with the project name and TableVar, so tables with different
                ' TableVar keep separate values. All the session properties below go through here.
                Return ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_" & name)
            End Get
            Set(ByVal v As Object)
                ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_" & name) = v
            End Set
        End Property

        Public Property SessionWhere As String
            Get
                Return Convert.ToString(SessionValue(EW_TABLE_WHERE))
            End Get
            Set(ByVal v As String)
                SessionValue(EW_TABLE_WHERE) = v
            End Set
        End Property

        Public Property SessionOrderBy As String
            Get
                Return Convert.ToString(SessionValue(EW_TABLE_ORDER_BY))
            End Get
            Set(ByVal v As String)
                SessionValue(EW_TABLE_ORDER_BY) = v
            End Set
        End Property

        Public Property SearchWhere As String
            Get
                Return Convert.ToString(SessionValue(EW_TABLE_SEARCH_WHERE))
            End Get
            Set(ByVal v As String)
                SessionValue(EW_TABLE_SEARCH_WHERE) = v
            End Set
        End Property

        Public Property StartRecordNumber As Integer
            Get
                ' A missing or non-numeric value reads as 0.
                Return ew_ConvertToInt(SessionValue(EW_TABLE_START_REC))
            End Get
            Set(ByVal v As Integer)
                SessionValue(EW_TABLE_START_REC) = v
            End Set
        End Property

        Public Property RecordsPerPage As Integer
            Get
                Return ew_ConvertToInt(SessionValue(EW_TABLE_REC_PER_PAGE))
            End Get
            Set(ByVal v As Integer)
                SessionValue(EW_TABLE_REC_PER_PAGE) = v
            End Set
        End Property

        Public Property CurrentMasterTable As String
            Get
                Return Convert.ToString(SessionValue(EW_TABLE_MASTER_TABLE))
            End Get
            Set(ByVal v As String)
                SessionValue(EW_TABLE_MASTER_TABLE) = v
            End Set
        End Property

        Public Function GetAdvancedSearch(ByVal name As String) As String
            ' Stored under the same prefix that cField.GetAdvancedSearch builds, so the name
            ' should be an input prefix plus the field variable without "x_", such as "z_City".
            Return Convert.ToString(SessionValue(EW_TABLE_ADVANCED_SEARCH & "_" & name))
        End Function

        Public Sub SetAdvancedSearch(ByVal name As String, ByVal v As Object)
            SessionValue(EW_TABLE_ADVANCED_SEARCH & "_" & name) = v
        End Sub

        Public Function GetKey(ByVal name As String) As Object
            Return SessionValue(EW_TABLE_KEY & "_" & name)
        End Function

        Public Sub SetKey(ByVal name As String, ByVal v As Object)
            SessionValue(EW_TABLE_KEY & "_" & name) = v
        End Sub

        Public Property ReturnUrl As String
            Get
                ' With no stored value, returns the table's list page "<TableVar>list.aspx".
                Dim s As String = Convert.ToString(SessionValue(EW_TABLE_RETURN_URL))
                Return IIf(s <> "", s, TableVar & "list.aspx")
            End Get
            Set(ByVal v As String)
                SessionValue(EW_TABLE_RETURN_URL) = v
            End Set
        End Property

        Public Property ExportReturnUrl As String
            Get
                Return Convert.ToString(SessionValue("exportreturn"))
            End Get
            Set(ByVal v As String)
                SessionValue("exportreturn") = v
            End Set
        End Property

        ' SQL
        Public ReadOnly Property SqlSelect As String
            Get
                Return "SELECT * FROM " & SqlFrom
            End Get
        End Property

        Private Function BuildSql(ByVal sSelect As String, ByVal sWhere As String, ByVal sOrderBy As String) As String
            ' WHERE and ORDER BY are added only when non-empty, so an empty filter selects all
            ' rows.
            Dim sSql As String = sSelect
            If sWhere <> "" Then sSql &= " WHERE " & sWhere
            If sOrderBy <> "" Then sSql &= " ORDER BY " & sOrderBy
            Return sSql
        End Function

        ' SQL of the current filter
        Public ReadOnly Property SQL As String
            Get
                ' Uses only CurrentFilter and SqlOrderBy, ignoring the session filter and order.
                Return BuildSql(SqlSelect, CurrentFilter, SqlOrderBy)
            End Get
        End Property

        ' SQL of the list: session filter and order
        Public ReadOnly Property ListSQL As String
            Get
                ' The session filter is ANDed with CurrentFilter. Recordset_Selecting may change
                ' the result before the SQL is built, and the order comes from the session, not
                ' SqlOrderBy.
                Dim sFilter As String = SessionWhere
                ew_AddFilter(sFilter, CurrentFilter)
                Recordset_Selecting(sFilter)
                Return BuildSql(SqlSelect, sFilter, SessionOrderBy)
            End Get
        End Property

        Public ReadOnly Property SelectCountSQL As String
            Get
                ' Builds the same filter as ListSQL, so the count matches the listed rows. No
                ' ORDER BY is needed for a count. Recordset_Selecting runs here as well, once more
                ' per call.
                Dim sFilter As String = SessionWhere
                ew_AddFilter(sFilter, CurrentFilter)
                Recordset_Selecting(sFilter)
                Return BuildSql("SELECT COUNT(*) FROM " & SqlFrom, sFilter, "")
            End Get
        End Property

        Public Function LoadRecordCount(ByVal filter As String) As Integer
            ' The caller supplies the whole filter and no event runs. An empty filter counts all
            ' rows.
            Return ew_ConvertToInt(Conn.ExecuteScalar(BuildSql("SELECT COUNT(*) FROM " & SqlFrom, filter, "")))
        End Function

        ' Filter of the key fields' current values
        Public ReadOnly Property KeyFilter As String
            Get
                Dim sFilter As String = ""
                For Each fld In KeyFields
                    ' A non-numeric value for a numeric key returns "0=1", which matches no row,
                    ' instead of invalid SQL; an empty key value does this too. Multiple keys are
                    ' joined with AND by ew_AddFilter. With no key fields, the result is "".
                    If fld.FldDataType = EW_DATATYPE_NUMBER AndAlso Not IsNumeric(fld.CurrentValue) Then Return "0=1"
                    ew_AddFilter(sFilter, fld.FldExpression & " = " & ew_QuotedValue(fld.CurrentValue, fld.FldDataType))
                Next
                Return sFilter
            End Get
        End Property

        ' URLs
        Public ReadOnly Property KeyUrl As String
            Get
                ' Joins name=value pairs with "&". Names are raw column names and values are
                ' URL-encoded, for example "ID=5&Code=a%2bb".
                Dim s As String = ""
                For Each fld In KeyFields
                    If s <> "" Then s &= "&"
                    s &= fld.FldName & "=" & ew_UrlEncode(fld.CurrentValue)
                Next
                Return s
            End Get
        End Property

        Public ReadOnly Property ViewUrl As String
            Get
                Return TableVar & "view.aspx?" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property AddUrl As String
            Get
                Return TableVar & "add.aspx"
            End Get
        End Property

        Public Function GetEditUrl(ByVal parm As String) As String
            ' Any extra parameter is appended after the key pairs with "&".
            Return TableVar & "edit.aspx?" & KeyUrl & IIf(parm <> "", "&" & parm, "")
        End Function

        Public ReadOnly Property EditUrl As String
            Get
                Return GetEditUrl("")
            End Get
        End Property

        Public ReadOnly Property InlineEditUrl As String
            Get
                ' Inline edit and copy stay on the current page, with the action in "a" and the
                ' key pairs after it.
                Return ew_CurrentPage() & "?a=edit&" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property CopyUrl As String
            Get
                Return TableVar & "add.aspx?" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property InlineCopyUrl As String
            Get
                Return ew_CurrentPage() & "?a=copy&" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property DeleteUrl As String
            Get
                Return TableVar & "delete.aspx?" & KeyUrl
            End Get
        End Property

        ' Sort URL of a column heading: the other order of the field's current one
        Public Function SortUrl(ByVal fld As cField) As String
            ' Returns "" while an action is pending or the page is exporting, so headings show no
            ' sort link then.
            If CurrentAction <> "" OrElse Export <> "" Then Return ""
            Dim sUrl As String = ew_CurrentPage() & "?"
            If UseTokenInUrl Then sUrl &= "t=" & TableVar & "&"
            ' Requests the opposite of the field's stored order: "ASC" gives DESC, while "DESC" or
            ' unsorted gives ASC.
            Return sUrl & "order=" & ew_UrlEncode(fld.FldName) & "&ordertype=" & IIf(fld.Sort = "ASC", "DESC", "ASC")
        End Function

        ' Apply the requested order to a field
        Public Sub UpdateSort(ByVal fld As cField)
            ' Meant to be called for each field: only the field named in CurrentOrder keeps a
            ' sort. Any order type other than DESC (in any case) becomes ASC. SessionOrderBy is
            ' replaced by that one column, so only one sort column is kept.
            If CurrentOrder = fld.FldName Then
                Dim sType As String = IIf(ew_SameText(CurrentOrderType, "DESC"), "DESC", "ASC")
                fld.Sort = sType
                SessionOrderBy = fld.FldExpression & " " & sType
            Else
                fld.Sort = ""
            End If
        End Sub

        Public ReadOnly Property HighlightName As String
            Get
                Return TableVar & "_Highlight"
            End Get
        End Property

        ' Row attributes
        Public ReadOnly Property RowAttributes As String
            Get
                Dim attrs As New cAttributes
                For Each kv In RowAttrs
                    attrs(kv.Key) = kv.Value
                Next
                ' The table class is appended to any class from RowAttrs: "a" plus "b" gives "a
                ' b". The style replaces any style from RowAttrs.
                If CssClass <> "" Then attrs("class") = ew_AppendClass(attrs("class"), CssClass)
                If CssStyle <> "" Then attrs("style") = CssStyle
                Return attrs.ToString()
            End Get
        End Property

        Public Sub ResetAttrs()
            CssClass = ""
            CssStyle = ""
            RowAttrs.Clear()
            ' Also resets every field, so a new row starts with no leftover attributes.
            For Each fld As cField In Fields.Values
                fld.ResetAttrs()
            Next
        End Sub

        ' Field titles of input rows
        Public Sub SetupFieldTitles()
            For Each fld As cField In Fields.Values
                Dim sTitle As String = Language.FieldPhrase(TableVar, fld.FldVar.Substring(2), "FldTitle")
                ' Only fields with a title phrase get one; the others keep any title they already
                ' had.
                If sTitle <> "" Then fld.EditAttrs("title") = sTitle
            Next
        End Sub

        ' Write rows
        Public Function Insert(ByVal rs As OrderedDictionary) As Integer
            Dim sNames As String = "", sValues As String = ""
            Dim prms As New List(Of Object)
            For Each name As String In rs.Keys
                ' Columns follow rs order, and each value becomes @p plus the parameter count
                ' before it is added. Names and placeholders stay aligned: {Name, Age} gives
                ' "([Name], [Age]) VALUES (@p0, @p1)".
                sNames &= IIf(sNames <> "", ", ", "") & "[" & name & "]"
                sValues &= IIf(sValues <> "", ", ", "") & "@p" & prms.Count
                prms.Add(rs(name))
            Next
            ' Returns whatever Conn.Execute returns for the statement.
            Return Conn.Execute("INSERT INTO " & SqlFrom & " (" & sNames & ") VALUES (" & sValues & ")", prms)
        End Function

        Public Function Update(ByVal rs As OrderedDictionary, Optional ByVal where As String = "") As Integer
            Dim sSet As String = ""
            Dim prms As New List(Of Object)
            For Each name As String In rs.Keys
                sSet &= IIf(sSet <> "", ", ", "") & "[" & name & "] = @p" & prms.Count
                prms.Add(rs(name))
            Next
            ' With no where clause, the row comes from the key fields' CurrentValue, so those must
            ' be set first. A non-numeric numeric key gives "0=1" and updates nothing.
            If where = "" Then where = KeyFilter
            Return Conn.Execute("UPDATE " & SqlFrom & " SET " & sSet & " WHERE " & where, prms)
        End Function

        ' Delete the row with the key values of rs
        Public Function Delete(ByVal rs As OrderedDictionary) As Integer
            Dim sWhere As String = ""
            Dim prms As New List(Of Object)
            For Each fld In KeyFields
                ' Key values come from rs by column name, not from CurrentValue, so rs must hold
                ' each key column. Two keys give "([ID] = @p0) AND ([Sub] = @p1)".
                ew_AddFilter(sWhere, fld.FldExpression & " = @p" & prms.Count)
                prms.Add(rs(fld.FldName))
            Next
            Return Conn.Execute("DELETE FROM " & SqlFrom & " WHERE " & sWhere, prms)
        End Function

        ' Events
        Public Overridable Sub Recordset_Selecting(ByRef filter As String)
        End Sub

        ''' <summary>
        ''' In this class only Recordset_Selecting is called, from ListSQL and SelectCountSQL. These
        ''' members are empty defaults for subclasses to override, and the Boolean ones return True.
        ''' </summary>
        Public Overridable Sub Recordset_Selected(ByVal rs As Object)
        End Sub

        Public Overridable Sub Recordset_Searching(ByRef filter As String)
        End Sub

        Public Overridable Sub Recordset_SearchValidated()
        End Sub

        Public Overridable Sub Row_Selecting(ByRef filter As String)
        End Sub

        Public Overridable Sub Row_Selected(ByRef rs As OrderedDictionary)
        End Sub

        Public Overridable Function Row_Inserting(ByVal rsold As OrderedDictionary, ByRef rsnew As OrderedDictionary) As Boolean
            Return True
        End Function

        Public Overridable Sub Row_Inserted(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary)
        End Sub

        Public Overridable Function Row_Updating(ByVal rsold As OrderedDictionary, ByRef rsnew As OrderedDictionary) As Boolean
            Return True
        End Function

        Public Overridable Sub Row_Updated(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary)
        End Sub

        Public Overridable Function Row_Deleting(ByVal rs As OrderedDictionary) As Boolean
            Return True
        End Function

        Public Overridable Sub Row_Deleted(ByVal rs As OrderedDictionary)
        End Sub

        Public Overridable Function Grid_Inserting() As Boolean
            Return True
        End Function

        Public Overridable Sub Grid_Inserted()
        End Sub

        Public Overridable Function Grid_Updating() As Boolean
            Return True
        End Function

        Public Overridable Sub Grid_Updated()
        End Sub

        Public Overridable Sub Row_Rendering()
        End Sub

        Public Overridable Sub Row_Rendered()
        End Sub

        ''' <summary>
        ''' The table holds nothing to release, so Dispose does nothing.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Class
