Partial Class AspNetMaker9_Travel_System_Centralized
    Public CompanyBranch As cCompanyBranch

    '
    ' Table class for CompanyBranch
    '
    Public Class cCompanyBranch
        Inherits cTable

        Public BranchID As cField
        Public CompanyID As cField
        Public BranchName As cField
        Public Phone As cField
        Public Address As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "CompanyBranch", "CompanyBranch")
            BranchID = NewField("BranchID", EW_DATATYPE_NUMBER)
            CompanyID = NewField("CompanyID", EW_DATATYPE_NUMBER)
            BranchName = NewField("BranchName", EW_DATATYPE_STRING)
            Phone = NewField("Phone", EW_DATATYPE_STRING)
            Address = NewField("Address", EW_DATATYPE_STRING)
            AddKey(BranchID)
        End Sub
    End Class
End Class
