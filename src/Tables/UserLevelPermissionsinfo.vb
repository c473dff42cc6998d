Partial Class AspNetMaker9_Travel_System_Centralized
    Public UserLevelPermissions As cUserLevelPermissions

    Public Class cUserLevelPermissions
        Inherits cTable

        Public UserLevelID As cField
        Public zTableName As cField
        Public Permission As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "UserLevelPermissions", "UserLevelPermissions")
            UserLevelID = NewField("UserLevelID", EW_DATATYPE_NUMBER)
            zTableName = NewField("zTableName", "TableName", EW_DATATYPE_STRING)
            Permission = NewField("Permission", EW_DATATYPE_NUMBER)
            AddKey(UserLevelID)
            AddKey(zTableName)
        End Sub
    End Class
End Class
