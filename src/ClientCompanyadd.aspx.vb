Imports System.Collections.Specialized
Imports System.Web

Partial Public Class ClientCompanyadd
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Created in Page_Load and disposed in Page_Unload; it stays Nothing until Page_Load runs,
    ''' which is why the unload handler checks it first.
    ''' </summary>
    Public ClientCompany_add As cClientCompany_add

    '
    '  Page class constructor
    '
    Public Sub New()
        MyBase.New()
    End Sub

    '
    ' Page load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The page object must exist and be set as CurrentPage before Page_Init runs, because
        ' Page_Init may redirect, and Page_Main relies on the ObjForm that Page_Init creates.
        ClientCompany_add = New cClientCompany_add(Me)
        CurrentPage = ClientCompany_add
        ClientCompany_add.Page_Init()
        ' Buffering keeps output in memory, so Page_Terminate can clear anything already written
        ' before it redirects.
        Response.Buffer = True
        ew_Header(False)
        ClientCompany_add.Page_Main()
    End Sub

    '
    ' Page unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispose calls Page_Terminate with an empty URL, so unloading cleans up without
        ' redirecting.
        If ClientCompany_add IsNot Nothing Then
            ClientCompany_add.Dispose()
        End If
    End Sub

    '
    '  Page class
    '
    Class cClientCompany_add
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Private variables
        Private RsWrk As ArrayList
        ''' <summary>
        ''' Scratch state for the lookup queries built in RenderRow; each field's lookup overwrites
        ''' the values left by the previous one.
        ''' </summary>
        Private drWrk As System.Data.Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk() As String
        Private alwrk As ArrayList
        Private odwrk As OrderedDictionary
        Private armultiwrk() As String

        ' Public variables
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        Public DbMasterFilter As String
        Public DbDetailFilter As String
        Public Priv As Integer

        ' System variables

        Public OldRecordset As System.Data.SqlClient.SqlDataReader = Nothing
        ''' <summary>
        ''' True when the request names an existing row to copy; on a post back it takes
        ''' LoadOldRecord's result instead.
        ''' </summary>
        Public CopyRecord As Boolean

        ' Message
        Public Property Message() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(ByVal value As String)
                ' The setter appends rather than replaces: it reads the stored text, lets
                ' ew_AddMessage merge the new value into it and writes the result back, so several
                ' messages set in one request all appear together.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        ' Failure message
        Public Property FailureMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Failure_Message"))
            End Get
            Set(ByVal value As String)
                ' Same append-and-store pattern as Message, under its own session key so
                ' ShowMessage can print failures with a separate style.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        ' Success message
        Public Property SuccessMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Success_Message"))
            End Get
            Set(ByVal value As String)
                ' Same append-and-store pattern, kept apart so success text gets its own CSS class
                ' when shown.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()
            ' The Message_Showing hook can change each of the three messages first; each message
            ' is written only when non-empty and is then cleared, so it is shown once.
            Dim sErrorMessage As String
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If

            ' Success message
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If

            ' Failure message
            sErrorMessage = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Page URL
        Public ReadOnly Property PageUrl() As String
            Get
                ' The result always ends in ? or &, so callers can append name=value pairs
                ' directly; with token URLs on and a TableVar of X, it is the current page
                ' followed by ?t=X&.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If ClientCompany.UseTokenInUrl Then sUrl = sUrl & "t=" & ClientCompany.TableVar & "&" ' Add page token
                Return sUrl
            End Get
        End Property

        ' Show page header
        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End Sub

        ' Show page footer
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            ' With tokens on, the request belongs to this table only if t matches TableVar; a
            ' non-empty query-string t overrides the posted one, and with no t at all the result
            ' is False.
            If ClientCompany.UseTokenInUrl Then
                Dim result As Boolean = False
                If ObjForm IsNot Nothing Then
                    result = (ClientCompany.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    result = (ClientCompany.TableVar = ew_Get("t"))
                End If
                Return result
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' m_ParentPage holds the page passed to the constructor, cast back to this page's own
        ''' type.
        ''' </summary>
        Public ReadOnly Property AspNetPage() As ClientCompanyadd
            Get
                Return CType(m_ParentPage, ClientCompanyadd)
            End Get
        End Property

        ''' <summary>
        ''' ClientCompany and Users are stored on ParentPage rather than here, and the constructor
        ''' creates them only when ParentPage has none yet.
        ''' </summary>
        Public Property ClientCompany() As cClientCompany
            Get
                Return ParentPage.ClientCompany
            End Get
            Set
                ParentPage.ClientCompany = value
            End Set
        End Property

        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set
                ParentPage.Users = value
            End Set
        End Property

        '
        ' Page constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            MyBase.New()
            ' Sets the base-class page identity first; the language, table and connection objects
            ' below are each created only when not already present, so existing ones are reused.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "add"
            m_PageObjName = "ClientCompany_add"
            m_PageObjTypeName = "cClientCompany_add"

            ' Initialize language object
            If (Language Is Nothing) Then
                Language = New cLanguage(Me)
            End If

            ' Table object (ClientCompany)
            If (ClientCompany Is Nothing) Then
                ClientCompany = New cClientCompany(Me)
            End If

            ' Table object (Users)
            If (Users Is Nothing) Then
                Users = New cUsers(Me)
            End If

            ' Table object (ClientCompany)
            m_TableName = "ClientCompany"
            ' m_Table and CurrentTable both point at ClientCompany, so code working from the table
            ' name, the page or the current table sees the same object.
            m_Table = ClientCompany
            CurrentTable = ClientCompany

            ' Open connection
            If (Conn Is Nothing) Then
                Conn = New cConnection()
            End If
        End Sub

        '
        '  Page_Init
        '
        Public Sub Page_Init()

            ' User profile / security
            Security = New cAdvancedSecurity(Me)
            ' An automatic login is tried first, and a user who is still anonymous has the current
            ' URL saved and is sent to login.aspx.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Permissions for this table load between the Loading and Loaded hooks, and the login
            ' check repeats after them.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A logged-in user without add permission is sent back to the list page, with the
            ' current URL saved.
            If Not Security.CanAdd Then
                Security.SaveLastUrl()
                Page_Terminate("ClientCompanylist.aspx")
            End If
            Security.UserID_Loading()
            ' LoadUserID runs only for a logged-in user, between its two hooks.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj()

            ' Global page loading event (in userfn.vb)
            ParentPage.Page_Loading()

            ' Page load event, used in current page
            Page_Load()
        End Sub

        '
        '  Class terminate
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' An empty URL means Page_Terminate cleans up without redirecting.
            Page_Terminate("")
        End Sub

        ' Terminate page
        Public Sub Page_Terminate(ByVal url As String)

            ' Page Unload event
            Page_Unload()

            ' Global Page Unloaded event (in userfn.vb)
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Page_Redirecting(url)

            ' Close connection
            Conn.Dispose()

            ' Clean up ClientCompany object
            ClientCompany.Dispose()

            ' Clean up Users object
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(url) Then
                ' Buffered output is discarded before the redirect; by default Response.Redirect
                ' also ends the response, so code after a terminating call in the caller does not
                ' run.
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page main
        '
        Public Sub Page_Main()

            ' Process form if post back
            If ew_NotEmpty(ObjForm.GetValue("a_add")) Then
                ' The posted a_add value becomes the action code that the Select Case below acts
                ' on.
                ClientCompany.CurrentAction = ObjForm.GetValue("a_add") ' Get form action
                ' LoadOldRecord returns True when a ClientCompanyID key is stored, and it reads
                ' that row into the fields before the posted values overwrite them.
                CopyRecord = LoadOldRecord() ' Load old recordset
                LoadFormValues() ' Load form values

                ' Validate form
                If Not ValidateForm() Then
                    ' After a validation failure the action becomes I, so no insert happens; the
                    ' form is shown again with the user's values and the collected error text.
                    ClientCompany.CurrentAction = "I" ' Form error, reset action
                    ClientCompany.EventCancelled = True
                    RestoreFormValues() ' Restore form values
                    FailureMessage = gsFormError
                End If
            Else 'Not post back form, so clear form
                CopyRecord = True
                ' A ClientCompanyID in the query string selects copy mode. For example,
                ' ?ClientCompanyID=5 stores key 5 and sets action C, and LoadRow then fills the
                ' form from row 5.
                If ew_Get("ClientCompanyID") <> "" Then
                    ClientCompany.ClientCompanyID.QueryStringValue = ew_Get("ClientCompanyID") ' Set up key
                    ClientCompany.SetKey("ClientCompanyID", ClientCompany.ClientCompanyID.CurrentValue) ' Set up other key field(s)
                Else
                    ' With the key cleared, LoadOldRecord on the next post back finds no key, so
                    ' OldRecordset stays Nothing.
                    ClientCompany.SetKey("ClientCompanyID", "") ' Clear key
                    CopyRecord = False
                End If
                If CopyRecord Then

                    ' Copy if record specified
                    ClientCompany.CurrentAction = "C" ' Copy record
                Else
                    ClientCompany.CurrentAction = "I" ' Display blank record
                    LoadDefaultValues() ' Load default values
                End If
            End If

            ' Perform action based on action code
            Select Case ClientCompany.CurrentAction
                Case "I" ' Blank record, no action required
                Case "C" ' Copy a record
                    ' If the key matches no row, the user goes back to the list with a NoRecord
                    ' failure message.
                    If Not LoadRow() Then ' Load record based on key
                        FailureMessage = Language.Phrase("NoRecord") ' No record
                        Page_Terminate("ClientCompanylist.aspx") ' No matching record, return to list
                    End If
                Case "A" ' Add new record
                    ClientCompany.SendEmail = True ' Send email on add success
                    ' Conn.GetRow turns the old-row reader into the dictionary that AddRow hands
                    ' to the Row_Inserting and Row_Inserted events.
                    If AddRow(Conn.GetRow(OldRecordset)) Then ' Add success

                        SuccessMessage = Language.Phrase("AddSuccess") ' Set up success message
                        Dim sReturnUrl As String = ClientCompany.ReturnUrl
                        If ew_GetPageName(sReturnUrl) = "ClientCompanyview.aspx" Then sReturnUrl = ClientCompany.ViewUrl ' View paging, return to View page with keyurl directly
                        Page_Terminate(sReturnUrl) ' Return to caller
                    Else
                        ' A failed insert keeps the page open, showing the submitted values and
                        ' the failure message that AddRow set.
                        ClientCompany.EventCancelled = True ' Event cancelled
                        RestoreFormValues() ' Add failed, restore form values
                    End If
            End Select

            ' Render row based on row type
            ClientCompany.RowType = EW_ROWTYPE_ADD  ' Render add type

            ' Render row
            ClientCompany.ResetAttrs()
            ' RowType was set to the add type just above, so here RenderRow always takes its add
            ' branch and builds the client drop-down.
            RenderRow()
        End Sub

        '
        '  Get upload files
        '
        Sub GetUploadFiles()
            Dim bPostBack As Boolean
            ' Reading a_confirm at index 0 and then putting the saved index back means later
            ' indexed reads are unaffected.
            Dim index As Integer = ObjForm.Index ' Save form index
            ObjForm.Index = 0
            bPostBack = ew_NotEmpty(ObjForm.GetValue("a_confirm"))
            ObjForm.Index = index ' Restore form index
        End Sub

        ' Load default values
        Sub LoadDefaultValues()
            ' A blank add form starts with DBNull in all three fields, and each field's OldValue
            ' matches its CurrentValue.
            ClientCompany.ClientID.CurrentValue = DBNull.Value
            ClientCompany.ClientID.OldValue = ClientCompany.ClientID.CurrentValue
            ClientCompany.CompanyID.CurrentValue = DBNull.Value
            ClientCompany.CompanyID.OldValue = ClientCompany.CompanyID.CurrentValue
            ClientCompany.Date_Add.CurrentValue = DBNull.Value
            ClientCompany.Date_Add.OldValue = ClientCompany.Date_Add.CurrentValue
        End Sub

        ' Load form values
        Sub LoadFormValues()

            ' Load from form
            If Not ClientCompany.ClientID.FldIsDetailKey Then
                ' Fields flagged as detail keys are skipped, so their current value is kept
                ' instead of being replaced by posted input.
                ClientCompany.ClientID.FormValue = ObjForm.GetValue("x_ClientID")
            End If
            If Not ClientCompany.CompanyID.FldIsDetailKey Then
                ClientCompany.CompanyID.FormValue = ObjForm.GetValue("x_CompanyID")
            End If
            If Not ClientCompany.Date_Add.FldIsDetailKey Then
                ClientCompany.Date_Add.FormValue = ObjForm.GetValue("x_Date_Add")
                ' Date_Add is unformatted only when the form actually posted it, using the same
                ' format code 11 that RenderRow uses for display.
                If ObjForm.HasValue("x_Date_Add") Then
                    ClientCompany.Date_Add.CurrentValue = ew_UnformatDateTime(ClientCompany.Date_Add.CurrentValue, 11)
                End If
            End If
        End Sub

        ' Restore form values
        Sub RestoreFormValues()
            ' LoadOldRecord runs first and loads the old row's values; the posted FormValues then
            ' overwrite them, so the redisplayed form shows what the user typed.
            LoadOldRecord()
            ClientCompany.ClientID.CurrentValue = ClientCompany.ClientID.FormValue
            ClientCompany.CompanyID.CurrentValue = ClientCompany.CompanyID.FormValue
            ClientCompany.Date_Add.CurrentValue = ClientCompany.Date_Add.FormValue
            ClientCompany.Date_Add.CurrentValue = ew_UnformatDateTime(ClientCompany.Date_Add.CurrentValue, 11)
            ClientCompany.ClientCompanyID.CurrentValue = ClientCompany.ClientCompanyID.FormValue
        End Sub

        '
        '  Load row based on key values
        '
        Function LoadRow() As Boolean
            ' The Row_Selecting hook may change the key filter before it becomes CurrentFilter and
            ' shapes ClientCompany.SQL.
            Dim sFilter As String = ClientCompany.KeyFilter

            '  Call Row Selecting event
            ClientCompany.Row_Selecting(sFilter)

            '  Load SQL based on filter
            ClientCompany.CurrentFilter = sFilter
            Dim sSql As String = ClientCompany.SQL
            Dim res As Boolean = False
            Dim dr As SqlClient.SqlDataReader = Nothing
            Try
                ' Returns True only when a row is read; errors become False, unless
                ' EW_DEBUG_ENABLED makes them propagate.
                dr = Conn.GetTempDataReader(sSql)
                If dr.Read() Then
                    res = True
                    LoadRowValues(dr) ' Load row values
                Else
                    res = False
                End If
            Catch
                If EW_DEBUG_ENABLED Then
                    Throw
                End If
                res = False
            Finally
                ' The temporary reader is closed on every path, including a rethrown error.
                Conn.CloseTempDataReader()
            End Try
            Return res
        End Function

        '
        '  Load row values from recordset
        '
        Sub LoadRowValues(ByRef dr As SqlClient.SqlDataReader)
            If dr Is Nothing Then Exit Sub

            ' Call Row Selected event
            Dim row As OrderedDictionary = Conn.GetRow(dr)
            ClientCompany.Row_Selected(row)
            ClientCompany.ClientCompanyID.DbValue = row("ClientCompanyID")
            ClientCompany.ClientID.DbValue = row("ClientID")
            ClientCompany.CompanyID.DbValue = row("CompanyID")
            ClientCompany.Date_Add.DbValue = row("Date_Add")
        End Sub

        ' Load old record
        Public Function LoadOldRecord() As Boolean
            ' Returns False when no key is stored and True when the key's row is read; with a
            ' stored key whose row is missing it still returns True, because bValidKey stays True.
            Dim bValidKey As Boolean = True

            ' Load key values from QueryString
            If ew_NotEmpty(ClientCompany.GetKey("ClientCompanyID")) Then
                ClientCompany.ClientCompanyID.CurrentValue = ClientCompany.GetKey("ClientCompanyID") ' ClientCompanyID
            Else
                bValidKey = False
            End If

            ' Load old recordset
            If bValidKey Then
                ClientCompany.CurrentFilter = ClientCompany.KeyFilter
                Dim sSql As String = ClientCompany.SQL
                ' The reader is left open when the method returns, so Page_Main can still pass it
                ' to Conn.GetRow.
                OldRecordset = Conn.GetTempDataReader(sSql)
                If Not OldRecordset Is Nothing AndAlso OldRecordset.Read() Then
                    LoadRowValues(OldRecordset) ' Load row values
                    Return True
                End If
            Else
                OldRecordset = Nothing
            End If
            Return bValidKey
        End Function

        '
        ' Render row values based on field settings
        '
        Sub RenderRow()

            ' Call Row_Rendering event
            ClientCompany.Row_Rendering()

            ' Render row for view
            If ClientCompany.RowType = EW_ROWTYPE_VIEW Then ' View row

                ' ClientID
                If ew_NotEmpty(ClientCompany.ClientID.CurrentValue) Then
                    ' The view value is the matching ClientName. For example, ClientID 7 queries
                    ' [dbo].[Client] WHERE ([ClientID] = 7), with the value passed through
                    ' ew_AdjustSql. If no row matches, the raw ID is shown.
                    sFilterWrk = "[ClientID] = " & ew_AdjustSql(ClientCompany.ClientID.CurrentValue) & ""
                    sSqlWrk = "SELECT [ClientName] FROM [dbo].[Client]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    sSqlWrk = sSqlWrk & " ORDER BY [ClientName] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        ClientCompany.ClientID.ViewValue = drWrk("ClientName")
                    Else
                        ClientCompany.ClientID.ViewValue = ClientCompany.ClientID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ClientCompany.ClientID.ViewValue = DBNull.Value
                End If
                ClientCompany.ClientID.ViewCustomAttributes = ""

                ' CompanyID
                If ew_NotEmpty(ClientCompany.CompanyID.CurrentValue) Then
                    ' Same lookup for CompanyID, showing its Name_Unused column, or the raw ID
                    ' when no company row matches.
                    sFilterWrk = "[CompanyID] = " & ew_AdjustSql(ClientCompany.CompanyID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Company]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    sSqlWrk = sSqlWrk & " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        ClientCompany.CompanyID.ViewValue = drWrk("Name_Unused")
                    Else
                        ClientCompany.CompanyID.ViewValue = ClientCompany.CompanyID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ClientCompany.CompanyID.ViewValue = DBNull.Value
                End If
                ClientCompany.CompanyID.ViewCustomAttributes = ""

                ' Date_Add
                ClientCompany.Date_Add.ViewValue = ClientCompany.Date_Add.CurrentValue
                ' Format code 11 matches the one used when a posted Date_Add is unformatted.
                ClientCompany.Date_Add.ViewValue = ew_FormatDateTime(ClientCompany.Date_Add.ViewValue, 11)
                ClientCompany.Date_Add.ViewCustomAttributes = ""

                ' View refer script
                ' ClientID

                ClientCompany.ClientID.LinkCustomAttributes = ""
                ClientCompany.ClientID.HrefValue = ""
                ClientCompany.ClientID.TooltipValue = ""

                ' CompanyID
                ClientCompany.CompanyID.LinkCustomAttributes = ""
                ClientCompany.CompanyID.HrefValue = ""
                ClientCompany.CompanyID.TooltipValue = ""

                ' Date_Add
                ClientCompany.Date_Add.LinkCustomAttributes = ""
                ClientCompany.Date_Add.HrefValue = ""
                ClientCompany.Date_Add.TooltipValue = ""

                ' Render row for add
            ElseIf ClientCompany.RowType = EW_ROWTYPE_ADD Then ' Add row

                ' ClientID
                ClientCompany.ClientID.EditCustomAttributes = ""
                ' The add form lists every client ordered by name; the filter and where strings
                ' stay empty, so no WHERE clause is added.
                sFilterWrk = ""
                sSqlWrk = "SELECT [ClientID], [ClientName] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Client]"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                sSqlWrk = sSqlWrk & " ORDER BY [ClientName] Asc"
                alwrk = Conn.GetRows(sSqlWrk)
                ' A placeholder entry with the PleaseSelect caption goes in at position 0, so it
                ' heads the list ahead of every client row.
                alwrk.Insert(0, New OrderedDictionary)
                CType(alwrk(0), OrderedDictionary).Add("0", "")
                CType(alwrk(0), OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                ClientCompany.ClientID.EditValue = alwrk

                ' Edit refer script
                ' ClientID

                ClientCompany.ClientID.HrefValue = ""

                ' CompanyID
                ClientCompany.CompanyID.HrefValue = ""

                ' Date_Add
                ClientCompany.Date_Add.HrefValue = ""
            End If
            ' Field titles are set up only for input-style rows: add, edit or search.
            If ClientCompany.RowType = EW_ROWTYPE_ADD OrElse ClientCompany.RowType = EW_ROWTYPE_EDIT OrElse ClientCompany.RowType = EW_ROWTYPE_SEARCH Then ' Add / Edit / Search row
                ClientCompany.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If ClientCompany.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                ClientCompany.Row_Rendered()
            End If
        End Sub

        '
        '  Validate form
        '
        Function ValidateForm() As Boolean

            ' Initialize form error message
            gsFormError = ""
            ' ClientID is the only field checked here, because AddRow sets CompanyID and Date_Add
            ' itself.
            If ew_Empty(ClientCompany.ClientID.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & ClientCompany.ClientID.FldCaption)
            End If

            ' Return validate result
            ValidateForm = ew_Empty(gsFormError)

            ' Call Form_CustomValidate event
            Dim sFormCustomError As String = ""
            ' AndAlso short-circuits, so the custom hook runs only if the built-in checks passed;
            ' any error text it returns joins gsFormError, which Page_Main shows as the failure
            ' message.
            ValidateForm = ValidateForm AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
        End Function

        '
        '  Add record
        '
        Function AddRow(ByVal RsOld As OrderedDictionary) As Boolean
            Dim Result As Boolean = False
            Dim rs As OrderedDictionary = New OrderedDictionary()
            Try

                ' Field ClientID
                ClientCompany.ClientID.SetDbValue(rs, ClientCompany.ClientID.CurrentValue, 0, False)

                ' Field CompanyID
                ClientCompany.CompanyID.DbValue = CurrentParentUserID()
                rs("CompanyID") = ClientCompany.CompanyID.DbValue

                ' Field Date_Add
                ClientCompany.Date_Add.DbValue = ew_CurrentDateTime()
                rs("Date_Add") = ClientCompany.Date_Add.DbValue
            Catch ex As Exception
                ' If building rs fails, the method returns before any insert hook runs.
                FailureMessage = ex.Message
                Return False
            End Try

            ' Call Row Inserting event
            Dim InsertRow As Boolean = ClientCompany.Row_Inserting(RsOld, rs)
            If InsertRow Then
                Try
                    ClientCompany.Insert(rs)
                    Result = True
                Catch ex As Exception
                    FailureMessage = ex.Message
                    Result = False
                End Try
            Else
                If ClientCompany.CancelMessage <> "" Then
                    FailureMessage = ClientCompany.CancelMessage
                    ClientCompany.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("InsertCancelled")
                End If
                Result = False
            End If
            If Result Then

                ' Get insert id if necessary
                ClientCompany.ClientCompanyID.DbValue = Conn.GetLastInsertId()
                rs("ClientCompanyID") = ClientCompany.ClientCompanyID.DbValue
            End If
            If Result Then

                ' Call Row Inserted event
                ClientCompany.Row_Inserted(RsOld, rs)
            End If
            Return Result
        End Function

        '
        ' Page Load event
        '
        Sub Page_Load()
        End Sub

        '
        ' Page Unload event
        '
        Sub Page_Unload()
        End Sub

        '
        ' Page Redirecting event
        '
        Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        ' type = ""|"success"|"failure"
        Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event
        Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Form Custom Validate event
        Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            ' Return error message in CustomError
            Form_CustomValidate = True
        End Function

    End Class
End Class
