Partial Class AspNetMaker9_Travel_System_Centralized
    Public Users As cUsers

    Public Class cUsers
        Inherits cTable

        Public UserID As cField
        Public UserName As cField
        Public Password As cField
        Public FullName As cField
        Public UserLevelID As cField
        Public ParentUserID As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "Users", "Users")
            UserID = NewField("UserID", EW_DATATYPE_NUMBER)
            UserName = NewField("UserName", EW_DATATYPE_STRING)
            Password = NewField("Password", EW_DATATYPE_STRING)
            FullName = NewField("FullName", EW_DATATYPE_STRING)
            UserLevelID = NewField("UserLevelID", EW_DATATYPE_NUMBER)
            ParentUserID = NewField("ParentUserID", EW_DATATYPE_NUMBER)
            AddKey(UserID)
        End Sub
    End Class
End Class
