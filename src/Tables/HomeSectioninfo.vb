Partial Class AspNetMaker9_Travel_System_Centralized
    Public HomeSection As cHomeSection

    '
    ' Table class for HomeSection
    '
    Public Class cHomeSection
        Inherits cTable

        Public HomeSectionID As cField
        Public Position As cField
        Public Title_AR As cField
        Public Title_EN As cField
        Public Photo As cField
        Public Caption_AR As cField
        Public Caption_EN As cField
        Public Description_AR As cField
        Public Description_EN As cField
        Public LinkAR As cField
        Public LinkEN As cField
        Public BootStrapIcon As cField
        Public Sort_AR As cField
        Public Sort_EN As cField
        Public Show_AR As cField
        Public Show_EN As cField
        Public Special_AR As cField
        Public Special_EN As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "HomeSection", "HomeSection")
            HomeSectionID = NewField("HomeSectionID", EW_DATATYPE_NUMBER)
            Position = NewField("Position", EW_DATATYPE_STRING)
            Title_AR = NewField("Title_AR", EW_DATATYPE_STRING)
            Title_EN = NewField("Title_EN", EW_DATATYPE_STRING)
            Photo = NewField("Photo", EW_DATATYPE_STRING) : Photo.Upload = New cUpload("HomeSection", "x_Photo")
            Caption_AR = NewField("Caption_AR", EW_DATATYPE_STRING)
            Caption_EN = NewField("Caption_EN", EW_DATATYPE_STRING)
            Description_AR = NewField("Description_AR", EW_DATATYPE_MEMO)
            Description_EN = NewField("Description_EN", EW_DATATYPE_MEMO)
            LinkAR = NewField("LinkAR", EW_DATATYPE_STRING)
            LinkEN = NewField("LinkEN", EW_DATATYPE_STRING)
            BootStrapIcon = NewField("BootStrapIcon", EW_DATATYPE_STRING)
            Sort_AR = NewField("Sort_AR", EW_DATATYPE_NUMBER)
            Sort_EN = NewField("Sort_EN", EW_DATATYPE_NUMBER)
            Show_AR = NewField("Show_AR", EW_DATATYPE_BOOLEAN)
            Show_EN = NewField("Show_EN", EW_DATATYPE_BOOLEAN)
            Special_AR = NewField("Special_AR", EW_DATATYPE_BOOLEAN)
            Special_EN = NewField("Special_EN", EW_DATATYPE_BOOLEAN)
            AddKey(HomeSectionID)
        End Sub
    End Class
End Class
