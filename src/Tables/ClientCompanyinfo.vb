Partial Class AspNetMaker9_Travel_System_Centralized
    Public ClientCompany As cClientCompany

    Public Class cClientCompany
        Inherits cTable

        Public ClientCompanyID As cField
        Public ClientID As cField
        Public CompanyID As cField
        Public Date_Add As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "ClientCompany", "ClientCompany")
            ClientCompanyID = NewField("ClientCompanyID", EW_DATATYPE_NUMBER)
            ClientID = NewField("ClientID", EW_DATATYPE_NUMBER)
            CompanyID = NewField("CompanyID", EW_DATATYPE_NUMBER)
            Date_Add = NewField("Date_Add", EW_DATATYPE_DATE)
            Date_Add.FldDateTimeFormat = 11
            AddKey(ClientCompanyID)
        End Sub
    End Class
End Class
