' Runs the page that adds one row to the Agents table, either blank with defaults or pre-filled as
' a copy of an existing agent named by AgentID in the query string. The outer page creates the
' cAgents_add object, which checks login and add permission in Page_Init, then Page_Main picks an
' action code ("I" blank, "C" copy, "A" insert), loads and validates posted values, inserts and
' redirects, or renders the form again. The Agents and Users table objects, the Language object
' and the Session message keys are shared with the parent page and the rest of the site.
' Page_Terminate runs the unload hooks, disposes the connection and table objects, and redirects
' when given a url.
Imports System.Collections.Specialized
Imports System.Web

Partial Public Class Agentsadd
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' A new instance is created for each request in Page_Load and disposed in Page_Unload, so no
    ''' state carries between requests except what is kept in Session.
    ''' </summary>
    Public Agents_add As cAgents_add

    '
    ' Page_Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' CurrentPage is set before Page_Init so that code reached through CurrentPage during
        ' security checks and hooks already sees this page object.
        Agents_add = New cAgents_add(Me)
        CurrentPage = Agents_add

        ' Page Init
        Agents_add.Page_Init()
        ' Output is buffered so that Page_Terminate can still call Response.Clear and
        ' Response.Redirect after the page has started writing content.
        Response.Buffer = True
        ew_Header(False)

        ' Page Main
        Agents_add.Page_Main()
    End Sub

    '
    ' Page_Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The Nothing check covers requests where Page_Load never created the page object.
        If Not Agents_add Is Nothing Then Agents_add.Dispose()
    End Sub

    '
    ' Page class
    '
    Public Class cAgents_add
        Inherits AspNetMakerPage
        Implements IDisposable

        Private RsWrk As ArrayList
        ''' <summary>
        ''' drWrk, sSqlWrk, sWhereWrk, sFilterWrk, alwrk and odwrk are scratch values that RenderRow
        ''' overwrites for each lookup; nothing in them is meant to survive from one call to the
        ''' next.
        ''' </summary>
        Private drWrk As System.Data.Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk() As String
        Private alwrk As ArrayList
        Private odwrk As OrderedDictionary
        Private armultiwrk() As String

        ''' <summary>
        ''' Before it is written, the header text is passed by reference to Page_DataRendering,
        ''' which may change or blank it; an empty result writes nothing.
        ''' </summary>
        Public PageHeader As String = ""

        Public PageFooter As String = ""

        Public DbMasterFilter As String

        Public DbDetailFilter As String

        Public Priv As Integer

        ''' <summary>
        ''' Filled by LoadOldRecord and read in Page_Main, where Conn.GetRow turns it into the RsOld
        ''' dictionary handed to AddRow and on to the Row_Inserting and Row_Inserted events.
        ''' </summary>
        Public OldRecordset As System.Data.SqlClient.SqlDataReader = Nothing

        ''' <summary>
        ''' Set by Page_Main: on a post it takes the result of LoadOldRecord, and on a first visit
        ''' it is True only when the query string carries an AgentID.
        ''' </summary>
        Public CopyRecord As Boolean

        '
        ' Session message
        ' - Property Get
        '   Return Session("Travel_System_Centralized_Message")
        ' - Property Let
        '   Session("Travel_System_Centralized_Message") = Message
        '
        Public Property Message() As String
            Get
                ' The getter returns the stored text unchanged and never clears it; ShowMessage
                ' does the clearing after output.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' The setter does not replace the stored text: it reads the current Session value,
                ' lets ew_AddMessage combine it with v, and stores the result back, so two
                ' assignments in one request both reach the user.
                Dim msg = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        '
        ' Session message for failure
        ' - Property Get: Return Session("Travel_System_Centralized_Failure_Message")
        ' - Property Let: Session("Travel_System_Centralized_Failure_Message") = v
        '
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                ' Same read, combine and store pattern as Message, under its own Session key, so
                ' failure text adds to any failure text already pending.
                Dim msg = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        '
        ' Session message for success
        ' - Property Get: Return Session("Travel_System_Centralized_Success_Message")
        ' - Property Let: Session("Travel_System_Centralized_Success_Message") = v
        '
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                ' Same pattern again for success text; Page_Main sets it before redirecting so the
                ' next page can show it.
                Dim msg = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        '
        ' Show message
        '
        Public Sub ShowMessage()
            Dim sMessage As String, sSuccessMessage As String, sErrorMessage As String
            ' Each of the three kinds is read, offered by reference to Message_Showing with its
            ' type tag, written only if still non-empty, and then cleared.
            sMessage = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ' The Session key is written directly because assigning "" through the Message
                ' setter would combine with the old text rather than clear it; the entry is
                ' cleared only when text was written.
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message
            End If
            sSuccessMessage = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ' Cleared the same direct way as the plain message, for the reason given above.
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message
            End If
            sErrorMessage = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ' Cleared the same direct way; if Message_Showing blanks the text, the Session
                ' entry is left as it was.
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message
            End If
        End Sub

        '
        ' Page URL
        '
        Public ReadOnly Property PageUrl() As String
            Get
                ' The result always ends in "?" or "&", so callers can append "name=value" pairs
                ' directly, for example "page?t=<TableVar>&AgentID=3".
                Dim sUrl As String = ew_CurrentPage() & "?"
                ' With the token option on, the table variable travels in the url so IsPageRequest
                ' can tell which table a request is for.
                If Agents.UseTokenInUrl Then sUrl = sUrl & "t=" & Agents.TableVar & "&" ' Add page token
                Return sUrl
            End Get
        End Property

        '
        ' Show Page Header
        '
        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            ' Page_DataRendering gets the header by reference, so a hook can supply the whole
            ' header even when PageHeader is empty.
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        '
        ' Show Page Footer
        '
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            ' Same pattern as the header, through Page_DataRendered.
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        '
        ' Validate page request
        '
        Public Function IsPageRequest() As Boolean
            ' With the token option off, every request counts as a page request.
            If Agents.UseTokenInUrl Then
                Dim bPageRequest = False
                If Not ObjForm Is Nothing Then
                    ' A posted "t" is compared first; a "t" in the query string then overrides
                    ' that result, so with form t equal to TableVar and query t set to another
                    ' value the answer is False.
                    bPageRequest = (Agents.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    bPageRequest = (Agents.TableVar = ew_Get("t"))
                End If
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        ' Property to access the parent Page
        Public ReadOnly Property AspNetPage As Agentsadd
            Get
                ' Returns the parent page stored by the constructor, typed as the outer Agentsadd
                ' class.
                Return m_ParentPage
            End Get
        End Property

        ' Table Agents
        Public Property Agents As cAgents
            Get
                ' The table object lives on the parent page, so this page object and the parent
                ' share one cAgents instance.
                Return ParentPage.Agents
            End Get
            Set(v As cAgents)
                ParentPage.Agents = v
            End Set
        End Property

        ' Table Users
        Public Property Users As cUsers
            Get
                ' Users is held on the parent page in the same way; this page only creates and
                ' disposes it.
                Return ParentPage.Users
            End Get
            Set(v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        ''' <summary>
        ''' Wires this object to the parent page and creates the shared Language, Agents and Users
        ''' objects only where the parent does not already hold one, so existing instances are
        ''' reused.
        ''' </summary>
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "add"
            m_PageObjName = "Agents_add"
            m_PageObjTypeName = "cAgents_add"
            ' Language is created before the table objects, which receive this page in their
            ' constructor.
            If Language Is Nothing Then Language = New cLanguage(Me)
            If Agents Is Nothing Then Agents = New cAgents(Me)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Initialize table object
            m_TableName = "Agents"
            ' m_Table and CurrentTable both point at Agents, so generic base-class code acts on
            ' the Agents table.
            m_Table = Agents
            CurrentTable = Agents

            ' Open connection to database
            If Conn Is Nothing Then Conn = New cConnection
        End Sub

        '
        ' Page_Init
        '
        Public Sub Page_Init()
            ' The order matters: login is tried first, then the user level for this table is
            ' loaded, and only then is CanAdd checked.
            Security = New cAdvancedSecurity(Me)

            ' Check security for current user
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                ' Response.Redirect with one argument ends the request, so after a redirecting
                ' Page_Terminate the rest of Page_Init does not run.
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            ' TableName is "Agents", set in the constructor, so permissions are loaded for that
            ' table between the Loading and Loaded hooks.
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            If Not Security.CanAdd Then
                Security.SaveLastUrl()
                ' A logged-in user without add rights is sent to the list page instead of the
                ' login page, with the current url saved first.
                Page_Terminate("Agentslist.aspx")
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user; the surrounding hooks run either
            ' way.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj

            ' The form object is created before the global Page_Loading hook and the page's own
            ' Page_Load hook, so both can read posted values; Page_Main depends on it too.
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()
        End Sub

        '
        ' Class terminate
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Cleanup without a redirect: Page_Terminate with an empty url runs the hooks and
            ' disposes resources but does not touch the response.
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Public Sub Page_Terminate(ByVal url As String)

            ' Page Unload event
            Page_Unload()

            ' Global page unloaded event (in userfn.vb)
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Page_Redirecting(url)

            ' Close connection
            Conn.Dispose()

            ' Clean up table objects
            Agents.Dispose()
            ' The connection and both table objects are disposed before any redirect, so nothing
            ' may use Conn, Agents or Users after Page_Terminate returns.
            Users.Dispose()

            ' Go to url if specified
            If ew_NotEmpty(url) Then
                ' Page_Redirecting received url by reference above, so the url tested here may be
                ' one a hook replaced; Clear drops the buffered output before the redirect.
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        '  Page Main
        '
        Public Sub Page_Main()

            ' Process form if post back
            If ew_NotEmpty(ObjForm.GetValue("a_add")) Then ' Check if add / copy
                ' A non-empty a_add field marks a post-back; its value becomes the action code
                ' that the Select Case below acts on, "A" being the insert case.
                Agents.CurrentAction = ObjForm.GetValue("a_add") ' Get form action
                ' LoadOldRecord runs before LoadFormValues, so the posted values are read after
                ' any stored record has been loaded.
                CopyRecord = LoadOldRecord() ' Load old recordset
                LoadFormValues() ' Load form values

                ' Validate form
                If Not ValidateForm() Then
                    ' Resetting the action to "I" makes the Select Case below skip the insert and
                    ' simply render the form again.
                    Agents.CurrentAction = "I" ' Form error, reset action
                    Agents.EventCancelled = True ' Event cancelled
                    ' The posted values are copied back into CurrentValue so the re-rendered form
                    ' shows what the user typed, not the copied record.
                    RestoreFormValues() ' Restore form values
                    ' gsFormError was filled by ValidateForm; assigning it adds it to any failure
                    ' text already in Session.
                    FailureMessage = gsFormError ' Set validation message
                End If
            Else ' Not post back form

                ' Load key from QueryString
                CopyRecord = True
                ' On a first visit an AgentID in the query string means copy mode: the value is
                ' stored as the table key, which LoadRow and later LoadOldRecord read.
                If ew_Get("AgentID") <> "" Then
                    Agents.AgentID.QueryStringValue = ew_Get("AgentID")
                    Agents.SetKey("AgentID", Agents.AgentID.CurrentValue) ' Set up key
                Else
                    ' Clearing the key stops a key left from an earlier copy from being picked up
                    ' again by LoadOldRecord on the next post.
                    Agents.SetKey("AgentID", "") ' Clear key
                    CopyRecord = False
                End If
                If CopyRecord Then ' Copy record
                    ' Action "C" makes the Select Case below load the keyed record into the form
                    ' fields.
                    Agents.CurrentAction = "C" ' Set up action
                Else
                    Agents.CurrentAction = "I" ' Display blank record
                    ' Defaults are loaded only for a blank form; in copy mode LoadRow fills the
                    ' fields instead.
                    LoadDefaultValues() ' Load default values
                End If
            End If

            ' By this point the action is "I", "C" or whatever value was posted in a_add; a value
            ' other than these three skips every case and the form is only rendered.
            Select Case Agents.CurrentAction
                Case "I" ' Blank record, no action
                Case "C" ' Copy an existing record
                    ' If the copied AgentID no longer matches a row, the user is sent back to the
                    ' list page with a "NoRecord" message.
                    If Not LoadRow() Then ' Load record based on key
                        FailureMessage = Language.Phrase("NoRecord") ' Set no record message
                        Page_Terminate("Agentslist.aspx") ' Clean up and return
                    End If
                Case "A" ' Add new record
                    ' SendEmail is switched on only on the insert path, before AddRow runs.
                    Agents.SendEmail = True ' Send email on add success
                    ' The row loaded by LoadOldRecord is passed as RsOld so the insert events can
                    ' see the record being copied.
                    If AddRow(Conn.GetRow(OldRecordset)) Then ' Add successful
                        SuccessMessage = Language.Phrase("AddSuccess") ' Set up success message
                        Dim sReturnUrl As String = Agents.ReturnUrl
                        ' When the return url points at the view page, the table's own ViewUrl is
                        ' used instead, so the user lands on that page with the key in the url.
                        If ew_GetPageName(sReturnUrl) = "Agentsview.aspx" Then sReturnUrl = Agents.ViewUrl ' View paging, return to View page with keyurl directly
                        Page_Terminate(sReturnUrl) ' Clean up and return
                    Else
                        ' On a failed insert the event is marked cancelled and posted values are
                        ' restored; AddRow has already set the failure text.
                        Agents.EventCancelled = True ' Event cancelled
                        RestoreFormValues() ' Add failed, restore form values
                    End If
            End Select

            ' Render row based on row type
            Agents.RowType = EW_ROWTYPE_ADD ' Render add type

            ' Render row
            Agents.ResetAttrs()
            RenderRow()
        End Sub

        '
        ' Get upload files
        '
        Public Sub GetUploadFiles()

            ' Get upload data
            Dim Index As Integer
            ' Reads the a_confirm field at form index 0 into a local variable.
            Dim bCurrentUpload As Boolean

            ' Get upload index
            Index = ObjForm.Index
            ' The form index is saved, set to 0 for the read, and put back afterwards, so callers
            ' see ObjForm.Index unchanged.
            ObjForm.Index = 0

            ' Check current upload
            bCurrentUpload = ew_NotEmpty(ObjForm.GetValue("a_confirm"))

            ' Restore form index
            ObjForm.Index = Index
        End Sub

        '
        ' Load default values
        '
        Public Sub LoadDefaultValues()
            ' Every field starts as DBNull with OldValue equal to CurrentValue, so a blank form
            ' starts with no field marked as changed.
            Agents.AgentName_Unused.CurrentValue = DBNull.Value
            Agents.AgentName_Unused.OldValue = Agents.AgentName_Unused.CurrentValue
            Agents.CountryID.CurrentValue = DBNull.Value
            Agents.CountryID.OldValue = Agents.CountryID.CurrentValue
            Agents.Phone.CurrentValue = DBNull.Value
            Agents.Phone.OldValue = Agents.Phone.CurrentValue
            Agents.Fax.CurrentValue = DBNull.Value
            Agents.Fax.OldValue = Agents.Fax.CurrentValue
            Agents.zEmail.CurrentValue = DBNull.Value
            Agents.zEmail.OldValue = Agents.zEmail.CurrentValue
            Agents.WebSite.CurrentValue = DBNull.Value
            Agents.WebSite.OldValue = Agents.WebSite.CurrentValue
            Agents.HotLine.CurrentValue = DBNull.Value
            Agents.HotLine.OldValue = Agents.HotLine.CurrentValue
            Agents.SenderEmail.CurrentValue = DBNull.Value
            Agents.SenderEmail.OldValue = Agents.SenderEmail.CurrentValue
            Agents.SenderName.CurrentValue = DBNull.Value
            Agents.SenderName.OldValue = Agents.SenderName.CurrentValue
            Agents.BCC.CurrentValue = DBNull.Value
            Agents.BCC.OldValue = Agents.BCC.CurrentValue
            Agents.GoogleMap.CurrentValue = DBNull.Value
            Agents.GoogleMap.OldValue = Agents.GoogleMap.CurrentValue
            ' Show is the only field with a non-null default, 1, which RenderRow's add branch
            ' matches against the "1" option; its OldValue is not set here.
            Agents.Show.CurrentValue = 1
            ' UserID_Add and Date_Add start empty here; AddRow later fills them from the current
            ' user and the current time.
            Agents.UserID_Add.CurrentValue = DBNull.Value
            Agents.UserID_Add.OldValue = Agents.UserID_Add.CurrentValue
            Agents.Date_Add.CurrentValue = DBNull.Value
            Agents.Date_Add.OldValue = Agents.Date_Add.CurrentValue
        End Sub

        '
        ' Load form values
        '
        Public Sub LoadFormValues()

            ' Load from form
            If Not Agents.AgentName_Unused.FldIsDetailKey Then
                ' A field marked as a detail key keeps the value it already has instead of taking
                ' a posted value; AgentID, UserID_Edit and Date_Edit are never read from the form.
                Agents.AgentName_Unused.FormValue = ObjForm.GetValue("x_AgentName_Unused")
            End If
            If Not Agents.CountryID.FldIsDetailKey Then
                Agents.CountryID.FormValue = ObjForm.GetValue("x_CountryID")
            End If
            If Not Agents.Phone.FldIsDetailKey Then
                Agents.Phone.FormValue = ObjForm.GetValue("x_Phone")
            End If
            If Not Agents.Fax.FldIsDetailKey Then
                Agents.Fax.FormValue = ObjForm.GetValue("x_Fax")
            End If
            If Not Agents.zEmail.FldIsDetailKey Then
                Agents.zEmail.FormValue = ObjForm.GetValue("x_zEmail")
            End If
            If Not Agents.WebSite.FldIsDetailKey Then
                Agents.WebSite.FormValue = ObjForm.GetValue("x_WebSite")
            End If
            If Not Agents.HotLine.FldIsDetailKey Then
                Agents.HotLine.FormValue = ObjForm.GetValue("x_HotLine")
            End If
            If Not Agents.SenderEmail.FldIsDetailKey Then
                Agents.SenderEmail.FormValue = ObjForm.GetValue("x_SenderEmail")
            End If
            If Not Agents.SenderName.FldIsDetailKey Then
                Agents.SenderName.FormValue = ObjForm.GetValue("x_SenderName")
            End If
            If Not Agents.BCC.FldIsDetailKey Then
                Agents.BCC.FormValue = ObjForm.GetValue("x_BCC")
            End If
            If Not Agents.GoogleMap.FldIsDetailKey Then
                Agents.GoogleMap.FormValue = ObjForm.GetValue("x_GoogleMap")
            End If
            If Not Agents.Show.FldIsDetailKey Then
                Agents.Show.FormValue = ObjForm.GetValue("x_Show")
            End If
            If Not Agents.UserID_Add.FldIsDetailKey Then
                Agents.UserID_Add.FormValue = ObjForm.GetValue("x_UserID_Add")
            End If
            If Not Agents.Date_Add.FldIsDetailKey Then
                Agents.Date_Add.FormValue = ObjForm.GetValue("x_Date_Add")
                ' Date_Add is unformatted only when the form actually posted it, using format code
                ' 11, the same code RenderRow passes to ew_FormatDateTime for this field.
                If ObjForm.HasValue("x_Date_Add") Then Agents.Date_Add.CurrentValue = ew_UnformatDateTime(Agents.Date_Add.CurrentValue, 11)
            End If
        End Sub

        '
        ' Restore form values
        '
        Public Sub RestoreFormValues()
            ' LoadOldRecord runs first, so the stored record is reloaded and then overwritten
            ' field by field with the posted values below.
            LoadOldRecord()
            Agents.AgentName_Unused.CurrentValue = Agents.AgentName_Unused.FormValue
            Agents.CountryID.CurrentValue = Agents.CountryID.FormValue
            Agents.Phone.CurrentValue = Agents.Phone.FormValue
            Agents.Fax.CurrentValue = Agents.Fax.FormValue
            Agents.zEmail.CurrentValue = Agents.zEmail.FormValue
            Agents.WebSite.CurrentValue = Agents.WebSite.FormValue
            Agents.HotLine.CurrentValue = Agents.HotLine.FormValue
            Agents.SenderEmail.CurrentValue = Agents.SenderEmail.FormValue
            Agents.SenderName.CurrentValue = Agents.SenderName.FormValue
            Agents.BCC.CurrentValue = Agents.BCC.FormValue
            Agents.GoogleMap.CurrentValue = Agents.GoogleMap.FormValue
            Agents.Show.CurrentValue = Agents.Show.FormValue
            Agents.UserID_Add.CurrentValue = Agents.UserID_Add.FormValue
            Agents.Date_Add.CurrentValue = Agents.Date_Add.FormValue
            ' Unlike LoadFormValues, the date is unformatted here whether or not the form posted
            ' it.
            Agents.Date_Add.CurrentValue = ew_UnformatDateTime(Agents.Date_Add.CurrentValue, 11)
            Agents.AgentID.CurrentValue = Agents.AgentID.FormValue
        End Sub

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            ' Loads the row matching the table's key filter into the field objects; returns True
            ' only when a row was read.
            Dim rs As System.Data.SqlClient.SqlDataReader = Nothing
            Dim sFilter As String = Agents.KeyFilter

            ' Call Row Selecting event
            Agents.Row_Selecting(sFilter)

            ' Load SQL based on filter
            Agents.CurrentFilter = sFilter
            Dim sSql As String = Agents.SQL
            Try
                ' Any exception while opening or reading the reader is caught and reported only as
                ' a False result.
                rs = Conn.GetTempDataReader(sSql)
                ' When the query returns no row, the fields are left as they were and the result
                ' is False.
                If Not rs.Read Then
                    Return False
                Else
                    LoadRowValues(rs) ' Load row values
                    Return True
                End If
            Catch ex As Exception
                Return False
            Finally
                ' The Finally block closes the temporary reader on every path, including the early
                ' Return statements inside the Try.
                Conn.CloseTempDataReader()
            End Try
        End Function

        '
        ' Load row values from recordset
        '
        Public Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            ' A Nothing reader leaves every field unchanged.
            If dr Is Nothing Then Exit Sub

            ' Call Row Selected event
            Dim rsRow As OrderedDictionary = Conn.GetRow(dr)
            ' Row_Selected receives the row dictionary before any field is set, so changes a hook
            ' makes to its values flow into the fields below.
            Agents.Row_Selected(rsRow)
            Agents.AgentID.DbValue = rsRow("AgentID")
            Agents.AgentName_Unused.DbValue = rsRow("AgentName_Unused")
            Agents.CountryID.DbValue = rsRow("CountryID")
            Agents.Phone.DbValue = rsRow("Phone")
            Agents.Fax.DbValue = rsRow("Fax")
            ' The database column is named Email while the field object is zEmail; the column name
            ' is what the row dictionary is keyed by.
            Agents.zEmail.DbValue = rsRow("Email")
            Agents.WebSite.DbValue = rsRow("WebSite")
            Agents.HotLine.DbValue = rsRow("HotLine")
            Agents.SenderEmail.DbValue = rsRow("SenderEmail")
            Agents.SenderName.DbValue = rsRow("SenderName")
            Agents.BCC.DbValue = rsRow("BCC")
            Agents.GoogleMap.DbValue = rsRow("GoogleMap")
            ' Show is normalised to the strings "1" or "0", for example a true bit column becomes
            ' "1", which is what RenderRow and the Show options compare against.
            Agents.Show.DbValue = IIf(ew_ConvertToBool(rsRow("Show")), "1", "0")
            Agents.UserID_Add.DbValue = rsRow("UserID_Add")
            Agents.Date_Add.DbValue = rsRow("Date_Add")
            Agents.UserID_Edit.DbValue = rsRow("UserID_Edit")
            Agents.Date_Edit.DbValue = rsRow("Date_Edit")
        End Sub

        '
        ' Load old record
        '
        Public Function LoadOldRecord() As Boolean

            ' Load key values from Session
            Dim bValidKey As Boolean = True
            ' The key read here is the one Page_Main passed to SetKey on an earlier request, for
            ' example "7" after a visit with ?AgentID=7; an empty key skips the query.
            If ew_NotEmpty(Agents.GetKey("AgentID")) Then
                Agents.AgentID.CurrentValue = Agents.GetKey("AgentID") ' AgentID
            Else
                bValidKey = False
            End If

            ' Load old recordset
            If bValidKey Then
                Agents.CurrentFilter = Agents.KeyFilter
                Dim sSql As String = Agents.SQL
                ' The reader is kept in OldRecordset rather than closed here, because Page_Main
                ' reads it again with Conn.GetRow for the insert events.
                OldRecordset = Conn.GetTempDataReader(sSql)
                ' The Nothing check comes first so Read is never called on a missing reader.
                If Not OldRecordset Is Nothing AndAlso OldRecordset.Read Then
                    LoadRowValues(OldRecordset) ' Load row values
                    Return True
                End If
            Else
                OldRecordset = Nothing
            End If
            ' Reached when no row was read or no key exists, so a stored key with no matching row
            ' still returns True; only a missing key gives False.
            Return bValidKey
        End Function

        '
        ' Render row values based on field settings
        '
        Public Sub RenderRow()

            ' Call Row_Rendering event
            Agents.Row_Rendering()

            ' ----------------
            '  Render view codes
            ' ----------------

            If Agents.RowType = EW_ROWTYPE_VIEW Then ' View row

                ' AgentID
                Agents.AgentID.ViewValue = Agents.AgentID.CurrentValue
                ' RenderRow's view branch copies each CurrentValue into ViewValue; Page_Main sets
                ' the row type to add before calling, so on this page the add branch below is the
                ' one it takes.
                Agents.AgentID.ViewCustomAttributes = ""

                ' AgentName_Unused
                Agents.AgentName_Unused.ViewValue = Agents.AgentName_Unused.CurrentValue
                Agents.AgentName_Unused.ViewCustomAttributes = ""

                ' CountryID
                If ew_NotEmpty(Agents.CountryID.CurrentValue) Then
                    ' For a country ID of 5, and assuming ew_AdjustSql returns it unchanged, the
                    ' query becomes SELECT [Name_Unused] FROM [dbo].[Country] WHERE
                    ' ([IsActiveWebsite] = 1) AND ([CountryID] = 5) ORDER BY [Name_Unused] Asc.
                    sFilterWrk = "[CountryID] = " & ew_AdjustSql(Agents.CountryID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Country]"
                    sWhereWrk = ""
                    sLookupTblFilter = "[IsActiveWebsite] = 1"
                    If ew_NotEmpty(sLookupTblFilter) Then
                        ' Each condition is wrapped in parentheses and joined with AND only when
                        ' an earlier one exists, so an empty condition adds no stray AND.
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk = sWhereWrk & "(" & sLookupTblFilter & ")"
                    End If
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Agents.CountryID.ViewValue = drWrk("Name_Unused")
                    Else
                        ' When no active country matches, the raw ID is shown instead of a name.
                        Agents.CountryID.ViewValue = Agents.CountryID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ' An empty ID shows DBNull and runs no query.
                    Agents.CountryID.ViewValue = DBNull.Value
                End If
                Agents.CountryID.ViewCustomAttributes = ""

                ' Phone
                Agents.Phone.ViewValue = Agents.Phone.CurrentValue
                Agents.Phone.ViewCustomAttributes = ""

                ' Fax
                Agents.Fax.ViewValue = Agents.Fax.CurrentValue
                Agents.Fax.ViewCustomAttributes = ""

                ' zEmail
                Agents.zEmail.ViewValue = Agents.zEmail.CurrentValue
                Agents.zEmail.ViewCustomAttributes = ""

                ' WebSite
                Agents.WebSite.ViewValue = Agents.WebSite.CurrentValue
                Agents.WebSite.ViewCustomAttributes = ""

                ' HotLine
                Agents.HotLine.ViewValue = Agents.HotLine.CurrentValue
                Agents.HotLine.ViewCustomAttributes = ""

                ' SenderEmail
                Agents.SenderEmail.ViewValue = Agents.SenderEmail.CurrentValue
                Agents.SenderEmail.ViewCustomAttributes = ""

                ' SenderName
                Agents.SenderName.ViewValue = Agents.SenderName.CurrentValue
                Agents.SenderName.ViewCustomAttributes = ""

                ' BCC
                Agents.BCC.ViewValue = Agents.BCC.CurrentValue
                Agents.BCC.ViewCustomAttributes = ""

                ' GoogleMap
                Agents.GoogleMap.ViewValue = Agents.GoogleMap.CurrentValue
                Agents.GoogleMap.ViewCustomAttributes = ""

                ' Show
                If Convert.ToString(Agents.Show.CurrentValue) = "1" Then
                    ' A non-empty tag caption takes precedence; "Y" and "N" are the fallbacks, and
                    ' any value other than "1", null included, shows as the second caption.
                    Agents.Show.ViewValue = IIf(Agents.Show.FldTagCaption(1) <> "", Agents.Show.FldTagCaption(1), "Y")
                Else
                    Agents.Show.ViewValue = IIf(Agents.Show.FldTagCaption(2) <> "", Agents.Show.FldTagCaption(2), "N")
                End If
                Agents.Show.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(Agents.UserID_Add.CurrentValue) Then
                    ' Same lookup pattern as the country, against Users for the full name, with no
                    ' extra filter; an unmatched ID is shown as is.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Agents.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Agents.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        Agents.UserID_Add.ViewValue = Agents.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Agents.UserID_Add.ViewValue = DBNull.Value
                End If
                Agents.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                Agents.Date_Add.ViewValue = Agents.Date_Add.CurrentValue
                ' The raw date is copied first and then replaced by its formatted text, format
                ' code 11.
                Agents.Date_Add.ViewValue = ew_FormatDateTime(Agents.Date_Add.ViewValue, 11)
                Agents.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(Agents.UserID_Edit.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Agents.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Agents.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        Agents.UserID_Edit.ViewValue = Agents.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Agents.UserID_Edit.ViewValue = DBNull.Value
                End If
                Agents.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                Agents.Date_Edit.ViewValue = Agents.Date_Edit.CurrentValue
                Agents.Date_Edit.ViewValue = ew_FormatDateTime(Agents.Date_Edit.ViewValue, 11)
                Agents.Date_Edit.ViewCustomAttributes = ""

                ' AgentName_Unused
                Agents.AgentName_Unused.LinkCustomAttributes = ""
                Agents.AgentName_Unused.HrefValue = ""
                Agents.AgentName_Unused.TooltipValue = ""

                ' CountryID
                Agents.CountryID.LinkCustomAttributes = ""
                Agents.CountryID.HrefValue = ""
                Agents.CountryID.TooltipValue = ""

                ' Phone
                Agents.Phone.LinkCustomAttributes = ""
                Agents.Phone.HrefValue = ""
                Agents.Phone.TooltipValue = ""

                ' Fax
                Agents.Fax.LinkCustomAttributes = ""
                Agents.Fax.HrefValue = ""
                Agents.Fax.TooltipValue = ""

                ' zEmail
                Agents.zEmail.LinkCustomAttributes = ""
                If Not IsDBNull(Agents.zEmail.CurrentValue) Then
                    ' The link target is the shown value when non-empty, otherwise the raw value;
                    ' a DBNull email gives no link at all.
                    Agents.zEmail.HrefValue = IIf(ew_NotEmpty(Agents.zEmail.ViewValue), Convert.ToString(Agents.zEmail.ViewValue), Convert.ToString(Agents.zEmail.CurrentValue)) ' Add prefix/suffix
                    Agents.zEmail.LinkAttrs("target") = "_blank" ' Add target
                    ' When exporting, the link is turned into a full url, because a relative link
                    ' would not work outside the site.
                    If Agents.Export <> "" Then Agents.zEmail.HrefValue = ew_ConvertFullUrl(Convert.ToString(Agents.zEmail.HrefValue))
                Else
                    Agents.zEmail.HrefValue = ""
                End If
                Agents.zEmail.TooltipValue = ""

                ' WebSite
                Agents.WebSite.LinkCustomAttributes = ""
                If Not IsDBNull(Agents.WebSite.CurrentValue) Then
                    ' Same link rules as the email field, applied to the web site value.
                    Agents.WebSite.HrefValue = IIf(ew_NotEmpty(Agents.WebSite.ViewValue), Convert.ToString(Agents.WebSite.ViewValue), Convert.ToString(Agents.WebSite.CurrentValue)) ' Add prefix/suffix
                    Agents.WebSite.LinkAttrs("target") = "_blank" ' Add target
                    If Agents.Export <> "" Then Agents.WebSite.HrefValue = ew_ConvertFullUrl(Convert.ToString(Agents.WebSite.HrefValue))
                Else
                    Agents.WebSite.HrefValue = ""
                End If
                Agents.WebSite.TooltipValue = ""

                ' HotLine
                Agents.HotLine.LinkCustomAttributes = ""
                Agents.HotLine.HrefValue = ""
                Agents.HotLine.TooltipValue = ""

                ' SenderEmail
                Agents.SenderEmail.LinkCustomAttributes = ""
                Agents.SenderEmail.HrefValue = ""
                Agents.SenderEmail.TooltipValue = ""

                ' SenderName
                Agents.SenderName.LinkCustomAttributes = ""
                Agents.SenderName.HrefValue = ""
                Agents.SenderName.TooltipValue = ""

                ' BCC
                Agents.BCC.LinkCustomAttributes = ""
                Agents.BCC.HrefValue = ""
                Agents.BCC.TooltipValue = ""

                ' GoogleMap
                Agents.GoogleMap.LinkCustomAttributes = ""
                Agents.GoogleMap.HrefValue = ""
                Agents.GoogleMap.TooltipValue = ""

                ' Show
                Agents.Show.LinkCustomAttributes = ""
                Agents.Show.HrefValue = ""
                Agents.Show.TooltipValue = ""

                ' UserID_Add
                Agents.UserID_Add.LinkCustomAttributes = ""
                Agents.UserID_Add.HrefValue = ""
                Agents.UserID_Add.TooltipValue = ""

                ' Date_Add
                Agents.Date_Add.LinkCustomAttributes = ""
                Agents.Date_Add.HrefValue = ""
                Agents.Date_Add.TooltipValue = ""

            ElseIf Agents.RowType = EW_ROWTYPE_ADD Then ' Add row

                ' AgentName_Unused
                Agents.AgentName_Unused.EditCustomAttributes = ""
                ' Text fields are HTML-encoded as they go into EditValue, so quotes and angle
                ' brackets in stored data render as text in the input.
                Agents.AgentName_Unused.EditValue = ew_HtmlEncode(Agents.AgentName_Unused.CurrentValue)

                ' CountryID
                Agents.CountryID.EditCustomAttributes = ""
                sFilterWrk = ""
                sSqlWrk = "SELECT [CountryID], [Name_Unused] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Country]"
                sWhereWrk = ""
                sLookupTblFilter = "[IsActiveWebsite] = 1"
                If ew_NotEmpty(sLookupTblFilter) Then
                    If sWhereWrk <> "" Then sWhereWrk &= " AND "
                    sWhereWrk = sWhereWrk & "(" & sLookupTblFilter & ")"
                End If
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk &= " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                ' Each row returned by GetRows carries the ID first and the display name second,
                ' in the order of the SELECT list.
                alwrk = Conn.GetRows(sSqlWrk)
                ' A first entry is inserted at index 0 so the list opens on a blank "PleaseSelect"
                ' choice; submitting it leaves CountryID empty, which ValidateForm rejects.
                alwrk.Insert(0, New OrderedDictionary)
                CType(alwrk(0), OrderedDictionary).Add("0", "")
                CType(alwrk(0), OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                Agents.CountryID.EditValue = alwrk

                ' Phone
                Agents.Phone.EditCustomAttributes = ""
                Agents.Phone.EditValue = ew_HtmlEncode(Agents.Phone.CurrentValue)

                ' Fax
                Agents.Fax.EditCustomAttributes = ""
                Agents.Fax.EditValue = ew_HtmlEncode(Agents.Fax.CurrentValue)

                ' zEmail
                Agents.zEmail.EditCustomAttributes = ""
                Agents.zEmail.EditValue = ew_HtmlEncode(Agents.zEmail.CurrentValue)

                ' WebSite
                Agents.WebSite.EditCustomAttributes = ""
                Agents.WebSite.EditValue = ew_HtmlEncode(Agents.WebSite.CurrentValue)

                ' HotLine
                Agents.HotLine.EditCustomAttributes = ""
                Agents.HotLine.EditValue = ew_HtmlEncode(Agents.HotLine.CurrentValue)

                ' SenderEmail
                Agents.SenderEmail.EditCustomAttributes = ""
                Agents.SenderEmail.EditValue = ew_HtmlEncode(Agents.SenderEmail.CurrentValue)

                ' SenderName
                Agents.SenderName.EditCustomAttributes = ""
                Agents.SenderName.EditValue = ew_HtmlEncode(Agents.SenderName.CurrentValue)

                ' BCC
                Agents.BCC.EditCustomAttributes = ""
                Agents.BCC.EditValue = ew_HtmlEncode(Agents.BCC.CurrentValue)

                ' GoogleMap
                Agents.GoogleMap.EditCustomAttributes = ""
                Agents.GoogleMap.EditValue = ew_HtmlEncode(Agents.GoogleMap.CurrentValue)

                ' Show
                Agents.Show.EditCustomAttributes = ""
                alwrk = New ArrayList()
                odwrk = New OrderedDictionary
                ' The option keys "1" and "0" match the strings LoadRowValues produces for Show,
                ' so a loaded or default value selects the right option.
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(Agents.Show.FldTagCaption(1)), Agents.Show.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New OrderedDictionary
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(Agents.Show.FldTagCaption(2)), Agents.Show.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                Agents.Show.EditValue = alwrk

                ' AgentName_Unused
                Agents.AgentName_Unused.HrefValue = ""

                ' CountryID
                Agents.CountryID.HrefValue = ""

                ' Phone
                Agents.Phone.HrefValue = ""

                ' Fax
                Agents.Fax.HrefValue = ""

                ' zEmail
                If Not IsDBNull(Agents.zEmail.CurrentValue) Then
                    ' In the add row the link is built from the HTML-encoded EditValue, not from
                    ' ViewValue as in the view branch.
                    Agents.zEmail.HrefValue = IIf(ew_NotEmpty(Agents.zEmail.EditValue), Convert.ToString(Agents.zEmail.EditValue), Convert.ToString(Agents.zEmail.CurrentValue)) ' Add prefix/suffix
                    Agents.zEmail.LinkAttrs("target") = "_blank" ' Add target
                    If Agents.Export <> "" Then Agents.zEmail.HrefValue = ew_ConvertFullUrl(Convert.ToString(Agents.zEmail.HrefValue))
                Else
                    Agents.zEmail.HrefValue = ""
                End If

                ' WebSite
                If Not IsDBNull(Agents.WebSite.CurrentValue) Then
                    Agents.WebSite.HrefValue = IIf(ew_NotEmpty(Agents.WebSite.EditValue), Convert.ToString(Agents.WebSite.EditValue), Convert.ToString(Agents.WebSite.CurrentValue)) ' Add prefix/suffix
                    Agents.WebSite.LinkAttrs("target") = "_blank" ' Add target
                    If Agents.Export <> "" Then Agents.WebSite.HrefValue = ew_ConvertFullUrl(Convert.ToString(Agents.WebSite.HrefValue))
                Else
                    Agents.WebSite.HrefValue = ""
                End If

                ' HotLine
                Agents.HotLine.HrefValue = ""

                ' SenderEmail
                Agents.SenderEmail.HrefValue = ""

                ' SenderName
                Agents.SenderName.HrefValue = ""

                ' BCC
                Agents.BCC.HrefValue = ""

                ' GoogleMap
                Agents.GoogleMap.HrefValue = ""

                ' Show
                Agents.Show.HrefValue = ""

                ' UserID_Add
                Agents.UserID_Add.HrefValue = ""

                ' Date_Add
                Agents.Date_Add.HrefValue = ""
            End If
            ' Field titles are set up only for the row types that show input fields.
            If Agents.RowType = EW_ROWTYPE_ADD OrElse Agents.RowType = EW_ROWTYPE_EDIT OrElse Agents.RowType = EW_ROWTYPE_SEARCH Then ' Add/Edit/Search row
                Agents.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If Agents.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                ' Row_Rendered runs after all values above are set, so a hook can still change any
                ' of them; aggregate-init rows skip it.
                Agents.Row_Rendered()
            End If
        End Sub

        '
        ' Validate form
        '
        Public Function ValidateForm() As Boolean

            ' Initialize form error message
            gsFormError = ""

            ' Only the agent name and the country are required; each empty one adds its own line
            ' to gsFormError, so both empty gives two lines.
            If ew_Empty(Agents.AgentName_Unused.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Agents.AgentName_Unused.FldCaption)
            End If

            If ew_Empty(Agents.CountryID.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Agents.CountryID.FldCaption)
            End If

            ' Return validate result
            ValidateForm = ew_Empty(gsFormError)

            ' Call Form_CustomValidate event
            Dim sFormCustomError As String = ""
            ' Because of AndAlso, Form_CustomValidate runs only when the required-field checks
            ' have passed. Whatever it puts in sFormCustomError is then added to gsFormError.
            ValidateForm = ValidateForm AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
            Return ValidateForm
        End Function

        '
        ' Add record
        '
        Public Function AddRow(ByVal RsOld As OrderedDictionary) As Boolean
            ' Builds an insert dictionary from the current field values, lets Row_Inserting veto
            ' it, inserts it, and then records the new AgentID.
            Dim bInsertRow As Boolean = False
            Dim rsIns As OrderedDictionary
            ' rsIns holds column values keyed by column name and is what Agents.Insert and both
            ' insert events receive.
            rsIns = New OrderedDictionary()
            Try

                ' Field AgentName_Unused
                Agents.AgentName_Unused.SetDbValue(rsIns, Agents.AgentName_Unused.CurrentValue, "", False)

                ' Field CountryID
                Agents.CountryID.SetDbValue(rsIns, Agents.CountryID.CurrentValue, 0, False)

                ' Field Phone
                Agents.Phone.SetDbValue(rsIns, Agents.Phone.CurrentValue, DBNull.Value, False)

                ' Field Fax
                Agents.Fax.SetDbValue(rsIns, Agents.Fax.CurrentValue, DBNull.Value, False)

                ' Field zEmail
                Agents.zEmail.SetDbValue(rsIns, Agents.zEmail.CurrentValue, DBNull.Value, False)

                ' Field WebSite
                Agents.WebSite.SetDbValue(rsIns, Agents.WebSite.CurrentValue, DBNull.Value, False)

                ' Field HotLine
                Agents.HotLine.SetDbValue(rsIns, Agents.HotLine.CurrentValue, DBNull.Value, False)

                ' Field SenderEmail
                Agents.SenderEmail.SetDbValue(rsIns, Agents.SenderEmail.CurrentValue, DBNull.Value, False)

                ' Field SenderName
                Agents.SenderName.SetDbValue(rsIns, Agents.SenderName.CurrentValue, DBNull.Value, False)

                ' Field BCC
                Agents.BCC.SetDbValue(rsIns, Agents.BCC.CurrentValue, DBNull.Value, False)

                ' Field GoogleMap
                Agents.GoogleMap.SetDbValue(rsIns, Agents.GoogleMap.CurrentValue, DBNull.Value, False)

                ' Field Show
                Agents.Show.SetDbValue(rsIns, ew_ConvertToBool(Agents.Show.CurrentValue), False, False)

                ' Field UserID_Add
                Agents.UserID_Add.DbValue = CurrentUserID()
                ' The inserting user comes from CurrentUserID, not from the form, so a posted
                ' x_UserID_Add value never reaches the insert.
                rsIns("UserID_Add") = Agents.UserID_Add.DbValue

                ' Field Date_Add
                Agents.Date_Add.DbValue = ew_CurrentDateTime()
                ' Date_Add is likewise set to the current time, replacing any posted or
                ' unformatted date.
                rsIns("Date_Add") = Agents.Date_Add.DbValue
            Catch ex As Exception
                ' Any exception while building the dictionary ends the add before Row_Inserting
                ' runs, with the exception text as the failure message.
                FailureMessage = ex.Message
                Return False
            End Try

            ' Call Row Inserting event
            If Agents.Row_Inserting(RsOld, rsIns) Then

                ' Insert
                Try
                    ' A failed insert is caught below and its message shown; bInsertRow stays
                    ' False so no ID is fetched and Row_Inserted does not run.
                    Agents.Insert(rsIns)
                    bInsertRow = True
                Catch ex As Exception
                    FailureMessage = ex.Message
                    bInsertRow = False
                End Try
            Else
                ' A cancel message set by Row_Inserting is shown once and then cleared so it
                ' cannot reappear on a later add; otherwise the generic "InsertCancelled" phrase
                ' is used.
                If Agents.CancelMessage <> "" Then
                    FailureMessage = Agents.CancelMessage
                    Agents.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("InsertCancelled")
                End If
                bInsertRow = False
            End If
            If bInsertRow Then

                ' Get insert id if necessary
                Agents.AgentID.DbValue = Conn.GetLastInsertId()
                ' The new ID is stored both on the field and in rsIns, so Row_Inserted and the
                ' ViewUrl used by Page_Main after the insert can see it.
                rsIns("AgentID") = Agents.AgentID.DbValue
            End If

            ' Call Row Inserted event
            If bInsertRow Then
                ' Row_Inserted runs only after a successful insert, with the old row and the
                ' completed dictionary.
                Agents.Row_Inserted(RsOld, rsIns)
            End If
            ' True only when Row_Inserting allowed the row and Agents.Insert raised no exception.
            Return bInsertRow
        End Function

        ' Page Load event
        Public Sub Page_Load()
        End Sub

        ' Page Unload event
        Public Sub Page_Unload()
        End Sub

        ' Page Redirecting event
        Public Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        ' Type = ""|success|failure
        Public Sub Message_Showing(ByRef msg As String, type As String)
        End Sub

        ' Page Render event
        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Form Custom Validate event
        Public Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            ' Return error message in CustomError
            Return True
        End Function

    End Class

End Class
