'
' Shared base of every page: request-scoped objects, settings and the page object base class.
'
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ' Settings
    Public Const EW_PROJECT_NAME As String = "Travel_System_Centralized"
    ''' <summary>
    ''' Session keys are composed from the project name, so EW_SESSION_USER_NAME is
    ''' "Travel_System_Centralized_status_UserName" and two projects sharing a session do not
    ''' collide.
    ''' </summary>
    Public Const EW_SESSION_STATUS As String = EW_PROJECT_NAME & "_status"
    Public Const EW_SESSION_USER_NAME As String = EW_SESSION_STATUS & "_UserName"
    Public Const EW_SESSION_USER_ID As String = EW_SESSION_STATUS & "_UserID"
    Public Const EW_SESSION_PARENT_USER_ID As String = EW_SESSION_STATUS & "_ParentUserID"
    Public Const EW_SESSION_USER_LEVEL_ID As String = EW_SESSION_STATUS & "_UserLevel"
    Public Const EW_SESSION_LAST_URL As String = EW_PROJECT_NAME & "_LastUrl"
    ''' <summary>
    ''' Prefix for keys of per-table settings such as the sort, filter and paging values named
    ''' below.
    ''' </summary>
    Public Const EW_TABLE_PREFIX As String = "||ASPNET_TABLE||"
    Public Const EW_TABLE_REC_PER_PAGE As String = "recperpage"
    Public Const EW_TABLE_START_REC As String = "start"
    Public Const EW_TABLE_PAGE_NO As String = "pageno"
    Public Const EW_TABLE_ADVANCED_SEARCH As String = "advsrch"
    Public Const EW_TABLE_SEARCH_WHERE As String = "searchwhere"
    Public Const EW_TABLE_WHERE As String = "where"
    Public Const EW_TABLE_ORDER_BY As String = "orderby"
    Public Const EW_TABLE_SORT As String = "sort"
    Public Const EW_TABLE_KEY As String = "key"
    Public Const EW_TABLE_MASTER_TABLE As String = "MasterTable"
    Public Const EW_TABLE_RETURN_URL As String = "return"
    Public Const EW_CLIENT_VALIDATE As Boolean = True
    Public Const EW_DEBUG_ENABLED As Boolean = False
    Public Const EW_UPLOAD_DEST_PATH As String = "uploads/"

    ' Data types
    Public Const EW_DATATYPE_NUMBER As Integer = 1
    Public Const EW_DATATYPE_DATE As Integer = 2
    Public Const EW_DATATYPE_STRING As Integer = 3
    Public Const EW_DATATYPE_BOOLEAN As Integer = 4
    Public Const EW_DATATYPE_MEMO As Integer = 5
    Public Const EW_DATATYPE_TIME As Integer = 7

    ' Row types
    Public Const EW_ROWTYPE_VIEW As Integer = 1
    Public Const EW_ROWTYPE_ADD As Integer = 2
    Public Const EW_ROWTYPE_EDIT As Integer = 3
    Public Const EW_ROWTYPE_SEARCH As Integer = 4
    ''' <summary>
    ''' Row type numbers compared against cTable.RowType in RenderRow; the row-rendered event is
    ''' skipped only for EW_ROWTYPE_AGGREGATEINIT.
    ''' </summary>
    Public Const EW_ROWTYPE_AGGREGATEINIT As Integer = 6

    ' Markup work variables
    Public emptywrk As Boolean
    ''' <summary>
    ''' Scratch values used by page markup while rendering lookups; they live on the page instance,
    ''' so each request has its own.
    ''' </summary>
    Public selwrk As String
    Public alwrk As ArrayList
    Public odwrk As OrderedDictionary
    Public sSqlWrk As String
    Public sWhereWrk As String

    ' Request-scoped objects
    Private Shared Property Item(ByVal Name As String) As Object
        Get
            ' Shared properties are backed by HttpContext.Current.Items, so despite being Shared
            ' they hold one value per request and vanish when the request ends; the "ew_" prefix
            ' keeps them apart from other items.
            Return HttpContext.Current.Items("ew_" & Name)
        End Get
        Set(ByVal v As Object)
            HttpContext.Current.Items("ew_" & Name) = v
        End Set
    End Property

    ''' <summary>
    ''' A page object creates the connection only when this is Nothing and Page_Terminate disposes
    ''' it, so one connection serves every page object in a request.
    ''' </summary>
    Public Shared Property Conn As cConnection
        Get
            Return Item("Conn")
        End Get
        Set(ByVal v As cConnection)
            Item("Conn") = v
        End Set
    End Property

    Public Shared Property Security As cAdvancedSecurity
        Get
            Return Item("Security")
        End Get
        Set(ByVal v As cAdvancedSecurity)
            Item("Security") = v
        End Set
    End Property

    Public Shared Property Language As cLanguage
        Get
            Return Item("Language")
        End Get
        Set(ByVal v As cLanguage)
            Item("Language") = v
        End Set
    End Property

    Public Shared Property ObjForm As cFormObj
        Get
            Return Item("ObjForm")
        End Get
        Set(ByVal v As cFormObj)
            Item("ObjForm") = v
        End Set
    End Property

    ''' <summary>
    ''' Set by each page's Page_Load before Page_Init, so it is Nothing until a page object has been
    ''' created.
    ''' </summary>
    Public Shared Property CurrentPage As AspNetMakerPage
        Get
            Return Item("CurrentPage")
        End Get
        Set(ByVal v As AspNetMakerPage)
            Item("CurrentPage") = v
        End Set
    End Property

    Public Shared Property CurrentTable As cTable
        Get
            Return Item("CurrentTable")
        End Get
        Set(ByVal v As cTable)
            Item("CurrentTable") = v
        End Set
    End Property

    ''' <summary>
    ''' Convert.ToString turns a missing item into an empty string, so this and the other string
    ''' properties below never return Nothing.
    ''' </summary>
    Public Shared Property gsFormError As String
        Get
            Return Convert.ToString(Item("FormError"))
        End Get
        Set(ByVal v As String)
            Item("FormError") = v
        End Set
    End Property

    Public Shared Property gsSearchError As String
        Get
            Return Convert.ToString(Item("SearchError"))
        End Get
        Set(ByVal v As String)
            Item("SearchError") = v
        End Set
    End Property

    ''' <summary>
    ''' Read by the master page: the value "print" hides the menu.
    ''' </summary>
    Public Shared Property gsExport As String
        Get
            Return Convert.ToString(Item("Export"))
        End Get
        Set(ByVal v As String)
            Item("Export") = v
        End Set
    End Property

    Public Shared Property gsExportFile As String
        Get
            Return Convert.ToString(Item("ExportFile"))
        End Get
        Set(ByVal v As String)
            Item("ExportFile") = v
        End Set
    End Property

    Public Shared Property sLookupTblFilter As String
        Get
            Return Convert.ToString(Item("LookupTblFilter"))
        End Get
        Set(ByVal v As String)
            Item("LookupTblFilter") = v
        End Set
    End Property

    ' Current user ID and parent user ID
    Public Shared Function CurrentUserID() As Object
        ' Reads the session, not the request items, so the value persists across requests until
        ' the session changes it.
        Return ew_Session(EW_SESSION_USER_ID)
    End Function

    Public Shared Function CurrentParentUserID() As Object
        Return ew_Session(EW_SESSION_PARENT_USER_ID)
    End Function

    ' Global page loading / unloaded events
    Public Sub Page_Loading()
    End Sub

    ''' <summary>
    ''' Empty global hooks called by every page object, Page_Loading from Page_Init and
    ''' Page_Unloaded from Page_Terminate.
    ''' </summary>
    Public Sub Page_Unloaded()
    End Sub

    '
    ' Page object base
    '
    Public Class AspNetMakerPage
        ''' <summary>
        ''' Set by the derived constructor; the ParentPage, Users and Application accessors all
        ''' depend on it, so it must be assigned first.
        ''' </summary>
        Protected m_ParentPage As AspNetMaker9_Travel_System_Centralized
        Protected m_Page As AspNetMakerPage
        Protected m_PageID As String
        Protected m_PageObjName As String
        Protected m_PageObjTypeName As String
        Protected m_TableName As String
        Protected m_Table As cTable

        Public ReadOnly Property ParentPage As AspNetMaker9_Travel_System_Centralized
            Get
                Return m_ParentPage
            End Get
        End Property

        Public ReadOnly Property PageObjName As String
            Get
                Return m_PageObjName
            End Get
        End Property

        Public ReadOnly Property TableName As String
            Get
                Return m_TableName
            End Get
        End Property

        ''' <summary>
        ''' Forwards to the request-scoped shared property, so a page object and its parent page see
        ''' the same language object.
        ''' </summary>
        Public Property Language As cLanguage
            Get
                Return AspNetMaker9_Travel_System_Centralized.Language
            End Get
            Set(ByVal v As cLanguage)
                AspNetMaker9_Travel_System_Centralized.Language = v
            End Set
        End Property

        ''' <summary>
        ''' Same forwarding as Language: setting Conn here replaces the connection for the whole
        ''' request.
        ''' </summary>
        Public Property Conn As cConnection
            Get
                Return AspNetMaker9_Travel_System_Centralized.Conn
            End Get
            Set(ByVal v As cConnection)
                AspNetMaker9_Travel_System_Centralized.Conn = v
            End Set
        End Property
    End Class
End Class
