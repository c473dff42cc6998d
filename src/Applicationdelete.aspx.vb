''' <summary>
''' Deletes one or more records of the Application table and shows the outcome through session
''' messages. Page_Load builds a cApplication_delete, publishes it as CurrentPage, then calls
''' Page_Init (login, user level and delete-permission checks, any of which may redirect) and
''' Page_Main (collect keys, build the filter, delete on a "D" action). Page_Terminate is the single
''' exit path: it runs the unload hooks, closes the request's connection and table objects, and
''' redirects when given a URL. Connection, security, language and form objects live in the request
''' items, and messages live in session so they survive a redirect.
''' </summary>
Public Class Applicationdelete
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Assigned at the start of each load and read by Page_Unload; if the constructor throws it
    ''' stays Nothing, which is why Page_Unload tests it before disposing.
    ''' </summary>
    Public Application_delete As cApplication_delete

    '
    ' Page Load event
    '
    Protected Sub Page_Load(sender As Object, e As System.EventArgs)
        Application_delete = New cApplication_delete(Me)
        ' Published before Page_Init so anything reached during the security checks, deletion or
        ' rendering can find the active page object through the request-scoped CurrentPage.
        CurrentPage = Application_delete
        ' Page_Init can end the request with a redirect to the login page or the list, in which
        ' case Page_Main is never reached.
        Application_delete.Page_Init()
        ' Output is buffered so that Page_Terminate can clear whatever was already written before
        ' it redirects.
        Response.Buffer = True
        ew_Header(False)
        Application_delete.Page_Main()
    End Sub

    '
    ' Page Unload event
    '
    Protected Sub Page_Unload(sender As Object, e As System.EventArgs)
        ' Dispose routes through Page_Terminate with an empty URL, so the connection and table
        ' objects are closed without redirecting.
        If Application_delete IsNot Nothing Then Application_delete.Dispose()
    End Sub

    '
    ' Page class
    '
    Public Class cApplication_delete
        Inherits AspNetMakerPage
        Implements IDisposable

        Public PageHeader As String = ""
        Public PageFooter As String = ""
        ''' <summary>
        ''' Set by LoadRecordset by reading every row of the current filter once; stays 0 when the
        ''' filter matches nothing.
        ''' </summary>
        Public TotalRecs As Integer
        Public RecCnt As Integer
        ''' <summary>
        ''' Holds, in posted order, each numeric key Page_Main accepted; duplicates are kept as
        ''' posted.
        ''' </summary>
        Public RecKeys As New ArrayList
        Public Recordset As System.Data.SqlClient.SqlDataReader

        '
        ' Page Message
        '
        Public Property Message As String
            Get
                ' Messages are kept in session rather than in a field so a message set just before
                ' a redirect is still there when the next page calls ShowMessage.
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(value As String)
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ' The setter does not replace the stored text: ew_AddMessage merges the new value
                ' into what is already in session, so several messages set in one request are
                ' shown together.
                ew_AddMessage(sMessage, value)
                ew_Session("Travel_System_Centralized_Message") = sMessage
            End Set
        End Property

        Public Property FailureMessage As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Failure_Message"))
            End Get
            Set(value As String)
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sMessage, value)
                ew_Session("Travel_System_Centralized_Failure_Message") = sMessage
            End Set
        End Property

        Public Property SuccessMessage As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Success_Message"))
            End Get
            Set(value As String)
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sMessage, value)
                ew_Session("Travel_System_Centralized_Success_Message") = sMessage
            End Set
        End Property

        '
        ' Show message
        '
        Public Sub ShowMessage()
            ' Shows the general, success and failure messages in that order and clears each one
            ' from session after writing it, so a message appears on exactly one page view.
            Dim sMessage As String = Message
            ' A Message_Showing handler may rewrite or blank the text; a blanked message is
            ' neither written nor cleared, so it stays in session.
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If
            sMessage = SuccessMessage
            Message_Showing(sMessage, "success")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If
            sMessage = FailureMessage
            Message_Showing(sMessage, "failure")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        '
        ' Page URL
        '
        Public ReadOnly Property PageUrl() As String
            Get
                ' The result always ends in "?" or "&", so a caller can append "name=value"
                ' directly without checking for an existing query string.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If Application.UseTokenInUrl Then sUrl &= "t=" & Application.TableVar & "&"
                Return sUrl
            End Get
        End Property

        '
        ' Show Page Header
        '
        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            ' Page_DataRendering gets the header by reference and may change or blank it; an empty
            ' result writes nothing.
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        '
        ' Show Page Footer
        '
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        '
        ' Table object (Application)
        '
        Public Shadows Property Application() As cApplication
            Get
                ' The table object is stored on the parent page, so the page object and the parent
                ' page always refer to the same instance.
                Return ParentPage.Application
            End Get
            Set(value As cApplication)
                ParentPage.Application = value
            End Set
        End Property

        '
        ' User table object (Users)
        '
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(value As cUsers)
                ParentPage.Users = value
            End Set
        End Property

        '
        ' Constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' m_ParentPage must be set first: the Application and Users properties used below read
            ' and write through ParentPage.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "delete"
            m_PageObjName = "Application_delete"
            m_PageObjTypeName = "cApplication_delete"

            ' Language object
            If Language Is Nothing Then Language = New cLanguage(Me)

            ' Table objects
            If Application Is Nothing Then Application = New cApplication(Me)
            ' Table objects are created only when the parent page does not already hold one, so an
            ' instance created earlier in the request is reused.
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Initialize table object
            m_TableName = "Application"
            ' m_TableName drives the permission lookup in Page_Init, and CurrentTable exposes the
            ' same table object to request-wide code.
            m_Table = Application
            CurrentTable = Application

            ' Open connection to the database
            If Conn Is Nothing Then Conn = New cConnection
        End Sub

        '
        ' Page_Init
        '
        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' An automatic login is attempted once before the user is treated as logged out.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                ' Page_Terminate with a URL calls Response.Redirect, which ends the response, so
                ' none of the later checks run for a user who is not logged in.
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            ' Loads the permissions of the current user level for this page's table name, which is
            ' why the table name must be set in the constructor first.
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            ' Checked again because loading the user level can leave the user logged out.
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Users without delete rights go back to the list and nothing is deleted.
            If Not Security.CanDelete Then
                ' The current URL is saved before leaving so a later page can return here.
                Security.SaveLastUrl()
                Page_Terminate("Applicationlist.aspx")
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user; the loading and loaded events run
            ' either way.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj

            ' Global hook on the parent page, run after security and the form object are ready and
            ' before this page's own Page_Load.
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()
        End Sub

        '
        ' Dispose
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Called from the parent page's unload event, possibly after an earlier Page_Terminate
            ' already ran for a redirect.
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Public Sub Page_Terminate(url As String)
            ' Order matters: the unload hooks run first, then Page_Redirecting may change url,
            ' then the connection and table objects are closed, and the redirect comes last so
            ' nothing after it depends on the request continuing.
            Page_Unload()
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Page_Redirecting(url)

            ' Close connection
            Conn.Dispose()

            ' Table objects
            Application.Dispose()
            ' Both table objects come from the parent page and are shared with the rest of the
            ' request, so they are unusable after this point.
            Users.Dispose()

            ' Redirect
            If ew_NotEmpty(url) Then
                ' Clearing the buffered output keeps anything already written from being sent
                ' along with the redirect.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page Main
        '
        Public Sub Page_Main()

            ' Load keys from the query string or from the posted key_m values
            Dim arKeys() As String
            ' A key in the query string takes priority; only when it is absent are the posted
            ' key_m values used, so a request carrying both deletes just the query-string record.
            If ew_Get("ApplicationID") <> "" Then
                arKeys = New String() {ew_Get("ApplicationID")}
            Else
                arKeys = ObjForm.GetValues("key_m")
            End If

            ' Build the filter; non-numeric keys are skipped
            Dim sFilter As String = ""
            ' GetValues returns Nothing when no key_m field was posted, which leaves the filter
            ' empty.
            If arKeys IsNot Nothing Then
                For Each sKey As String In arKeys
                    ' Keys that are not numeric are skipped instead of being rejected: for keys
                    ' "3", "x" and "7" RecKeys gets "3" and "7" and the filter gets two clauses
                    ' joined by OR.
                    If Not IsNumeric(sKey) Then Continue For
                    RecKeys.Add(sKey)
                    If sFilter <> "" Then sFilter &= " OR "
                    sFilter &= "([ApplicationID] = " & ew_AdjustSql(ew_ConvertToInt(sKey)) & ")"
                Next
            End If
            ' With no usable key there is nothing to delete or show, so the user goes back to the
            ' list.
            If sFilter = "" Then Page_Terminate("Applicationlist.aspx") ' No key specified, return to list

            ' Set up filter
            Application.CurrentFilter = sFilter

            ' Get action
            If ew_NotEmpty(ObjForm.GetValue("a_delete")) Then
                ' The posted a_delete value chooses the action; without it the page only displays
                ' the selected records for confirmation.
                Application.CurrentAction = ObjForm.GetValue("a_delete")
            Else
                Application.CurrentAction = "I" ' Display record
            End If
            ' Only the "D" action deletes; any other posted value just displays the records.
            If Application.CurrentAction = "D" Then ' Delete
                Application.SendEmail = True ' Send email on delete success
                ' On failure DeleteRows has already stored a failure message and the page renders
                ' again instead of redirecting, so the user sees the message beside the records.
                If DeleteRows() Then
                    SuccessMessage = Language.Phrase("DeleteSuccess")
                    Page_Terminate(Application.ReturnUrl) ' Return to caller
                End If
            End If
        End Sub

        ' -------------------------------------------------------------------------------
        ' Function DeleteRows
        ' - Delete the records of the current filter
        Public Function DeleteRows() As Boolean
            ' Reads every matching row into memory first so the deleting events can inspect all
            ' rows before any is removed.
            Dim Rows As ArrayList
            Try
                Rows = Conn.GetRows(Application.SQL)
            Catch ex As Exception
                FailureMessage = ex.Message
                Return False
            End Try
            ' A filter that matches nothing, for example because the records were already deleted,
            ' is reported as a failure rather than as success.
            If Rows.Count = 0 Then
                FailureMessage = Language.Phrase("NoRecord") ' No record found
                Return False
            End If

            ' Call Row Deleting event for every row before deleting any
            Dim bDelete As Boolean = True
            ' Row_Deleting runs on each row before any deletion, so one refusal cancels the whole
            ' batch; the loop stops at the first refusal.
            For Each row As OrderedDictionary In Rows
                bDelete = Application.Row_Deleting(row)
                If Not bDelete Then Exit For
            Next
            If Not bDelete Then
                ' A cancel message set by the table's event is shown and then cleared so it does
                ' not carry into a later request; otherwise a generic phrase is used.
                If Application.CancelMessage <> "" Then
                    FailureMessage = Application.CancelMessage
                    Application.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("DeleteCancelled")
                End If
                Return False
            End If

            ' Delete the rows one by one
            Try
                ' Each row is deleted and then passed to Row_Deleted; no transaction is opened
                ' here, so rows deleted before an exception stay deleted.
                For Each row As OrderedDictionary In Rows
                    Application.Delete(row)
                    Application.Row_Deleted(row)
                Next
            Catch ex As Exception
                ' The exception text becomes the failure message and the method returns False, so
                ' Page_Main does not redirect.
                FailureMessage = ex.Message
                Return False
            End Try
            Return True
        End Function

        ' -------------------------------------------------------------------------------
        ' Function LoadRecordset
        ' - Load the records to delete
        Public Function LoadRecordset() As System.Data.SqlClient.SqlDataReader

            ' Call Recordset Selecting event
            Application.Recordset_Selecting(Application.CurrentFilter)
            ' The SQL is read after Recordset_Selecting, so changes the event makes to the filter
            ' take effect.
            Dim sSql As String = Application.SQL

            ' Get record count
            TotalRecs = 0
            Dim drRs As System.Data.SqlClient.SqlDataReader = Conn.GetDataReader(sSql)
            ' A data reader is forward-only, so rows are counted by reading them all and a second
            ' reader is opened for the caller; with no rows the first, still-open reader is
            ' returned and TotalRecs stays 0.
            If drRs IsNot Nothing AndAlso drRs.HasRows Then
                Do While drRs.Read
                    TotalRecs += 1
                Loop
                drRs.Close()
                ' Each reader owns its own connection, which closes with it, so the caller must
                ' close the returned reader.
                drRs = Conn.GetDataReader(sSql)
            End If

            ' Call Recordset Selected event
            Application.Recordset_Selected(drRs)
            ' Recordset_Selected sees the reader before the caller reads any row from it.
            Return drRs
        End Function

        ' -------------------------------------------------------------------------------
        ' LoadRowValues
        ' - Load row values from datareader
        Public Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            ' Reads the reader's current row, so the caller must have called Read first.
            If dr Is Nothing Then Return
            Dim row As OrderedDictionary = Conn.GetRow(dr)

            ' Call Row_Selected event
            Application.Row_Selected(row)
            ' Row_Selected runs before the values are copied, so an event that changes the
            ' dictionary changes what is loaded.
            Application.ApplicationID.DbValue = row("ApplicationID")
            Application.ApplicationName.DbValue = row("ApplicationName")
            Application.ApplicationName_EN.DbValue = row("ApplicationName_EN")
            ' Boolean columns are normalised to the strings "1" and "0", which RenderRow compares
            ' against when choosing the display text.
            Application.Show_About.DbValue = IIf(ew_ConvertToBool(row("Show_About")), "1", "0")
            Application.Show_Terms.DbValue = IIf(ew_ConvertToBool(row("Show_Terms")), "1", "0")
            Application.Show_FAQ.DbValue = IIf(ew_ConvertToBool(row("Show_FAQ")), "1", "0")
            Application.Show_The_Travel_System_Website.DbValue = IIf(ew_ConvertToBool(row("Show_The_Travel_System_Website")), "1", "0")
            Application.ViewsAR.DbValue = row("ViewsAR")
            Application.ViewsEN.DbValue = row("ViewsEN")
        End Sub

        ' -------------------------------------------------------------------------------
        ' RenderRow
        ' - Render row values based on field settings
        Public Sub RenderRow()

            ' Row render event
            Application.Row_Rendering()

            ' Render view codes
            If Application.RowType = EW_ROWTYPE_VIEW Then ' View row

                ' ApplicationID
                Application.ApplicationID.ViewValue = Application.ApplicationID.CurrentValue
                Application.ApplicationID.ViewCustomAttributes = ""

                ' ApplicationName
                Application.ApplicationName.ViewValue = Application.ApplicationName.CurrentValue
                Application.ApplicationName.ViewCustomAttributes = ""

                ' ApplicationName_EN
                Application.ApplicationName_EN.ViewValue = Application.ApplicationName_EN.CurrentValue
                Application.ApplicationName_EN.ViewCustomAttributes = ""

                ' Show_About
                If Convert.ToString(Application.Show_About.CurrentValue) = "1" Then
                    ' A stored "1" shows the field's first tag caption and anything else shows the
                    ' second; either falls back to "Y" or "N" when its caption is empty.
                    Application.Show_About.ViewValue = IIf(Application.Show_About.FldTagCaption(1) <> "", Application.Show_About.FldTagCaption(1), "Y")
                Else
                    Application.Show_About.ViewValue = IIf(Application.Show_About.FldTagCaption(2) <> "", Application.Show_About.FldTagCaption(2), "N")
                End If
                Application.Show_About.ViewCustomAttributes = ""

                ' Show_Terms
                If Convert.ToString(Application.Show_Terms.CurrentValue) = "1" Then
                    Application.Show_Terms.ViewValue = IIf(Application.Show_Terms.FldTagCaption(1) <> "", Application.Show_Terms.FldTagCaption(1), "Y")
                Else
                    Application.Show_Terms.ViewValue = IIf(Application.Show_Terms.FldTagCaption(2) <> "", Application.Show_Terms.FldTagCaption(2), "N")
                End If
                Application.Show_Terms.ViewCustomAttributes = ""

                ' Show_FAQ
                If Convert.ToString(Application.Show_FAQ.CurrentValue) = "1" Then
                    Application.Show_FAQ.ViewValue = IIf(Application.Show_FAQ.FldTagCaption(1) <> "", Application.Show_FAQ.FldTagCaption(1), "Y")
                Else
                    Application.Show_FAQ.ViewValue = IIf(Application.Show_FAQ.FldTagCaption(2) <> "", Application.Show_FAQ.FldTagCaption(2), "N")
                End If
                Application.Show_FAQ.ViewCustomAttributes = ""

                ' Show_The_Travel_System_Website
                If Convert.ToString(Application.Show_The_Travel_System_Website.CurrentValue) = "1" Then
                    Application.Show_The_Travel_System_Website.ViewValue = IIf(Application.Show_The_Travel_System_Website.FldTagCaption(1) <> "", Application.Show_The_Travel_System_Website.FldTagCaption(1), "Y")
                Else
                    Application.Show_The_Travel_System_Website.ViewValue = IIf(Application.Show_The_Travel_System_Website.FldTagCaption(2) <> "", Application.Show_The_Travel_System_Website.FldTagCaption(2), "N")
                End If
                Application.Show_The_Travel_System_Website.ViewCustomAttributes = ""

                ' ViewsAR
                Application.ViewsAR.ViewValue = Application.ViewsAR.CurrentValue
                Application.ViewsAR.ViewCustomAttributes = ""

                ' ViewsEN
                Application.ViewsEN.ViewValue = Application.ViewsEN.CurrentValue
                Application.ViewsEN.ViewCustomAttributes = ""
            End If

            ' Call Row Rendered event
            If Application.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                ' Aggregate-initialisation rows skip the rendered event; every other row type,
                ' including ones not rendered above, raises it.
                Application.Row_Rendered()
            End If
        End Sub

        '
        ' Page Load event
        '
        Public Sub Page_Load()
        End Sub

        '
        ' Page Unload event
        '
        Public Sub Page_Unload()
        End Sub

        '
        ' Page Redirecting event
        '
        Public Sub Page_Redirecting(ByRef url As String)
        End Sub

        '
        ' Message Showing event
        ' type = ""|"success"|"failure"
        '
        Public Sub Message_Showing(ByRef msg As String, [type] As String)
        End Sub

        '
        ' Page Data Rendering event
        '
        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        '
        ' Page Data Rendered event
        '
        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub

    End Class

End Class
