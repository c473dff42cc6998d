Partial Class AspNetMaker9_Travel_System_Centralized
    Public CompanyDictionary As cCompanyDictionary

    Public Class cCompanyDictionary
        Inherits cTable

        Public DictionaryID As cField
        Public CompanyID As cField

        ' Filter of the details of a company
        Public SqlDetailFilter_Company As String = "[CompanyID] = @CompanyID@"

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "CompanyDictionary", "CompanyDictionary")
            DictionaryID = NewField("DictionaryID", EW_DATATYPE_NUMBER)
            CompanyID = NewField("CompanyID", EW_DATATYPE_NUMBER)
            AddKey(DictionaryID)
        End Sub
    End Class
End Class
