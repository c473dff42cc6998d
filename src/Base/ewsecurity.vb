'
' Security: the logged-in user from the Users table and the permissions of the user's level
'
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Permission bits in UserLevelPermissions.Permission
    Public Const EW_ALLOW_ADD As Integer = 1
    ''' <summary>
    ''' Each permission is one bit, so a level's Permission value is the sum of its rights. For
    ''' example, 24 = 8 + 16 allows listing and viewing only.
    ''' </summary>
    Public Const EW_ALLOW_DELETE As Integer = 2
    Public Const EW_ALLOW_EDIT As Integer = 4
    Public Const EW_ALLOW_LIST As Integer = 8
    Public Const EW_ALLOW_VIEW As Integer = 16
    Public Const EW_ALLOW_SEARCH As Integer = 32
    Public Const EW_ALLOW_ADMIN As Integer = 64

    ' User level of the administrators, who may do everything
    Public Const EW_USER_LEVEL_ADMIN As Integer = -1

    ''' <summary>
    ''' Keeps login state in the session, written by ValidateUser and read by IsLoggedIn and
    ''' CurrentUserLevelID. It also caches one table's permission bits in CurrentUserLevel, which
    ''' the Can properties test. The page passed to the constructor is not kept.
    ''' </summary>
    Public Class cAdvancedSecurity
        ''' <summary>
        ''' Holds permission bits, not the level ID. It stays 0, denying everything, until
        ''' LoadCurrentUserLevel is called.
        ''' </summary>
        Public CurrentUserLevel As Integer

        Public Sub New(ByVal APage As AspNetMakerPage)
        End Sub

        Public Function IsLoggedIn() As Boolean
            ' Logged in means a user ID is in the session. In this class, only ValidateUser puts
            ' it there.
            Return ew_NotEmpty(ew_Session(EW_SESSION_USER_ID))
        End Function

        Public ReadOnly Property CurrentUserLevelID As Integer
            Get
                ' A missing or non-numeric session value gives 0.
                Return ew_ConvertToInt(ew_Session(EW_SESSION_USER_LEVEL_ID))
            End Get
        End Property

        ' Check the user name and password against the Users table and log the user in
        Public Function ValidateUser(ByVal usr As String, ByVal pwd As String) As Boolean
            ' The user name goes in as parameter @p0, and only the first matching row is used.
            Dim rows As ArrayList = Conn.GetRows("SELECT [UserID], [ParentUserID], [UserLevelID], [Password] FROM [dbo].[Users] WHERE [UserName] = @p0", New Object() {usr})
            ' An unknown user or a password that differs (ordinal, case-sensitive) returns False
            ' without touching the session.
            If rows.Count = 0 OrElse Convert.ToString(rows(0)("Password")) <> pwd Then Return False
            ' The four session values written here are what IsLoggedIn, CurrentUserLevelID and
            ' TablePermission read on later requests.
            ew_Session(EW_SESSION_USER_NAME) = usr
            ew_Session(EW_SESSION_USER_ID) = rows(0)("UserID")
            ew_Session(EW_SESSION_PARENT_USER_ID) = rows(0)("ParentUserID")
            ew_Session(EW_SESSION_USER_LEVEL_ID) = rows(0)("UserLevelID")
            Return True
        End Function

        ' No "remember me" cookie is issued, so there is no automatic login
        Public Function AutoLogin() As Boolean
            Return False
        End Function

        ' URL to return to after logging in
        Public Sub SaveLastUrl()
            ' RawUrl keeps the query string, so returning to this URL restores the page with its
            ' parameters.
            ew_Session(EW_SESSION_LAST_URL) = HttpContext.Current.Request.RawUrl
        End Sub

        Public ReadOnly Property LastUrl As String
            Get
                Return Convert.ToString(ew_Session(EW_SESSION_LAST_URL))
            End Get
        End Property

        ' Permission of the user's level on a table
        Public Function TablePermission(ByVal table As String) As Integer
            ' Not logged in gives 0, so every Can and Allow check is False.
            If Not IsLoggedIn() Then Return 0
            ' The administrator level returns -1, which has every bit set, so every permission
            ' test passes without a database lookup.
            If CurrentUserLevelID = EW_USER_LEVEL_ADMIN Then Return -1
            ' A missing row or a non-numeric result is turned into 0 by ew_ConvertToInt, which
            ' denies everything for that table.
            Return ew_ConvertToInt(Conn.ExecuteScalar("SELECT [Permission] FROM [dbo].[UserLevelPermissions] WHERE [UserLevelID] = @p0 AND [TableName] = @p1", New Object() {CurrentUserLevelID, table}))
        End Function

        Public Sub LoadCurrentUserLevel(ByVal table As String)
            ' Must run before any Can property is read, and again for each table, since
            ' CurrentUserLevel holds only one table's bits.
            CurrentUserLevel = TablePermission(table)
        End Sub

        ' The user ID and parent user ID are kept in the session at login (CurrentUserID, CurrentParentUserID)
        Public Sub LoadUserID()
        End Sub

        Public ReadOnly Property CanAdd As Boolean
            Get
                ' The Can properties test the cached bits. With Permission 5 (1 + 4), CanAdd and
                ' CanEdit are True and CanDelete is False.
                Return (CurrentUserLevel And EW_ALLOW_ADD) <> 0
            End Get
        End Property

        Public ReadOnly Property CanDelete As Boolean
            Get
                Return (CurrentUserLevel And EW_ALLOW_DELETE) <> 0
            End Get
        End Property

        Public ReadOnly Property CanEdit As Boolean
            Get
                Return (CurrentUserLevel And EW_ALLOW_EDIT) <> 0
            End Get
        End Property

        Public ReadOnly Property CanList As Boolean
            Get
                Return (CurrentUserLevel And EW_ALLOW_LIST) <> 0
            End Get
        End Property

        Public ReadOnly Property CanView As Boolean
            Get
                Return (CurrentUserLevel And EW_ALLOW_VIEW) <> 0
            End Get
        End Property

        Public ReadOnly Property CanSearch As Boolean
            Get
                Return (CurrentUserLevel And EW_ALLOW_SEARCH) <> 0
            End Get
        End Property

        Public ReadOnly Property CanAdmin As Boolean
            Get
                Return (CurrentUserLevel And EW_ALLOW_ADMIN) <> 0
            End Get
        End Property

        Public Function AllowAdd(ByVal table As String) As Boolean
            ' The Allow functions query TablePermission on each call and ignore CurrentUserLevel,
            ' so they work for any table without loading it first.
            Return (TablePermission(table) And EW_ALLOW_ADD) <> 0
        End Function

        Public Function AllowEdit(ByVal table As String) As Boolean
            Return (TablePermission(table) And EW_ALLOW_EDIT) <> 0
        End Function

        Public Function AllowList(ByVal table As String) As Boolean
            Return (TablePermission(table) And EW_ALLOW_LIST) <> 0
        End Function

        ' Events
        Public Sub TablePermission_Loading()
        End Sub

        Public Sub TablePermission_Loaded()
        End Sub

        Public Sub UserID_Loading()
        End Sub

        Public Sub UserID_Loaded()
        End Sub
    End Class
End Class
