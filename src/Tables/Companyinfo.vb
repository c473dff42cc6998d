Partial Class AspNetMaker9_Travel_System_Centralized
    Public Company As cCompany

    Public Class cCompany
        Inherits cTable

        Public CompanyID As cField
        Public Name_Unused As cField
        Public CompanyCode As cField
        Public AgentID As cField
        Public CountryID As cField
        Public CityID As cField
        Public CompanyLogo As cField
        Public WebSite As cField
        Public zEmail As cField
        Public SenderEmail As cField
        Public SenderName As cField
        Public BCC As cField
        Public HotLine As cField
        Public Phone As cField
        Public Fax As cField
        Public GoogleMap As cField
        Public CreateDate As cField
        Public Address As cField
        Public BestOffers_OfferActivation As cField
        Public UmrahPrice_OfferActivation As cField
        Public GoogleAnalytics As cField
        Public BookingConditions As cField
        Public FlightDepartueMinDay As cField
        Public BrawserTitle As cField
        Public MetaKeyword As cField
        Public MetaDescription As cField
        Public Photo As cField
        Public Code As cField
        Public Show_The_Travel_System_Website As cField
        Public Special_The_Travel_System_Website As cField
        Public CurrencyID As cField
        Public Views As cField
        Public UserID_Add As cField
        Public Date_Add As cField
        Public UserID_Edit As cField
        Public Date_Edit As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "Company", "Company")
            CompanyID = NewField("CompanyID", EW_DATATYPE_NUMBER)
            Name_Unused = NewField("Name_Unused", EW_DATATYPE_STRING)
            CompanyCode = NewField("CompanyCode", EW_DATATYPE_STRING)
            AgentID = NewField("AgentID", EW_DATATYPE_NUMBER)
            CountryID = NewField("CountryID", EW_DATATYPE_NUMBER)
            CityID = NewField("CityID", EW_DATATYPE_NUMBER)
            CompanyLogo = NewField("CompanyLogo", EW_DATATYPE_STRING)
            WebSite = NewField("WebSite", EW_DATATYPE_STRING)
            zEmail = NewField("zEmail", "Email", EW_DATATYPE_STRING)
            SenderEmail = NewField("SenderEmail", EW_DATATYPE_STRING)
            SenderName = NewField("SenderName", EW_DATATYPE_STRING)
            BCC = NewField("BCC", EW_DATATYPE_STRING)
            HotLine = NewField("HotLine", EW_DATATYPE_STRING)
            Phone = NewField("Phone", EW_DATATYPE_STRING)
            Fax = NewField("Fax", EW_DATATYPE_STRING)
            GoogleMap = NewField("GoogleMap", EW_DATATYPE_MEMO)
            CreateDate = NewField("CreateDate", EW_DATATYPE_DATE)
            CreateDate.FldDateTimeFormat = 7
            Address = NewField("Address", EW_DATATYPE_STRING)
            BestOffers_OfferActivation = NewField("BestOffers_OfferActivation", EW_DATATYPE_BOOLEAN)
            UmrahPrice_OfferActivation = NewField("UmrahPrice_OfferActivation", EW_DATATYPE_BOOLEAN)
            GoogleAnalytics = NewField("GoogleAnalytics", EW_DATATYPE_MEMO)
            BookingConditions = NewField("BookingConditions", EW_DATATYPE_MEMO)
            FlightDepartueMinDay = NewField("FlightDepartueMinDay", EW_DATATYPE_NUMBER)
            BrawserTitle = NewField("BrawserTitle", EW_DATATYPE_STRING)
            MetaKeyword = NewField("MetaKeyword", EW_DATATYPE_STRING)
            MetaDescription = NewField("MetaDescription", EW_DATATYPE_STRING)
            Photo = NewField("Photo", EW_DATATYPE_STRING)
            Code = NewField("Code", EW_DATATYPE_STRING)
            Show_The_Travel_System_Website = NewField("Show_The_Travel_System_Website", EW_DATATYPE_BOOLEAN)
            Special_The_Travel_System_Website = NewField("Special_The_Travel_System_Website", EW_DATATYPE_BOOLEAN)
            CurrencyID = NewField("CurrencyID", EW_DATATYPE_NUMBER)
            Views = NewField("Views", EW_DATATYPE_NUMBER)
            UserID_Add = NewField("UserID_Add", EW_DATATYPE_NUMBER)
            Date_Add = NewField("Date_Add", EW_DATATYPE_DATE)
            Date_Add.FldDateTimeFormat = 11
            UserID_Edit = NewField("UserID_Edit", EW_DATATYPE_NUMBER)
            Date_Edit = NewField("Date_Edit", EW_DATATYPE_DATE)
            Date_Edit.FldDateTimeFormat = 11
            CompanyLogo.Upload = New cUpload("Company", "x_CompanyLogo")
            Photo.Upload = New cUpload("Company", "x_Photo")
            SqlOrderBy = "[Name_Unused] ASC"
            AddKey(CompanyID)
        End Sub
    End Class
End Class
