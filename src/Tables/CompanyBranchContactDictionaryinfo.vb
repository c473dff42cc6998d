Partial Class AspNetMaker9_Travel_System_Centralized
    Public CompanyBranchContactDictionary As cCompanyBranchContactDictionary

    '
    ' Table class for CompanyBranchContactDictionary, detail of CompanyBranch
    '
    Public Class cCompanyBranchContactDictionary
        Inherits cTable

        Public DictionaryID As cField
        Public BranchID As cField
        Public LanguageID As cField
        Public Title As cField
        Public Details As cField
        Public Sort As cField
        Public Show As cField
        Public UserID_Add As cField
        Public Date_Add As cField
        Public UserID_Edit As cField
        Public Date_Edit As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "CompanyBranchContactDictionary", "CompanyBranchContactDictionary")
            DictionaryID = NewField("DictionaryID", EW_DATATYPE_NUMBER)
            BranchID = NewField("BranchID", EW_DATATYPE_NUMBER)
            LanguageID = NewField("LanguageID", EW_DATATYPE_NUMBER)
            Title = NewField("Title", EW_DATATYPE_STRING)
            Details = NewField("Details", EW_DATATYPE_MEMO)
            Sort = NewField("Sort", EW_DATATYPE_NUMBER)
            Show = NewField("Show", EW_DATATYPE_BOOLEAN)
            UserID_Add = NewField("UserID_Add", EW_DATATYPE_NUMBER)
            Date_Add = NewField("Date_Add", EW_DATATYPE_DATE) : Date_Add.FldDateTimeFormat = 11
            UserID_Edit = NewField("UserID_Edit", EW_DATATYPE_NUMBER)
            Date_Edit = NewField("Date_Edit", EW_DATATYPE_DATE) : Date_Edit.FldDateTimeFormat = 11
            AddKey(DictionaryID)
            SqlOrderBy = "[Sort] ASC"
        End Sub

        ' Master/detail link: the key of the master CompanyBranch is kept in session
        Public Property MasterBranchID As Integer
            Get
                Return ew_ConvertToInt(SessionValue("MasterBranchID"))
            End Get
            Set(ByVal v As Integer)
                SessionValue("MasterBranchID") = v
            End Set
        End Property

        ' Filter of the master branch, the same for its detail rows (both tables name the key [BranchID])
        Public ReadOnly Property MasterFilter As String
            Get
                If CurrentMasterTable <> "CompanyBranch" Then Return ""
                Return "[BranchID] = " & MasterBranchID
            End Get
        End Property
    End Class
End Class
