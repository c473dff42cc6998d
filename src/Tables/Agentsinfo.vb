Partial Class AspNetMaker9_Travel_System_Centralized
    ''' <summary>
    ''' Declared without New, so it is Nothing until something assigns a cAgents instance to it.
    ''' </summary>
    Public Agents As cAgents

    Public Class cAgents
        Inherits cTable

        Public AgentID As cField
        Public AgentName_Unused As cField
        Public CountryID As cField
        Public Phone As cField
        Public Fax As cField
        Public zEmail As cField
        Public WebSite As cField
        Public HotLine As cField
        Public SenderEmail As cField
        Public SenderName As cField
        Public BCC As cField
        Public GoogleMap As cField
        Public Show As cField
        Public UserID_Add As cField
        Public Date_Add As cField
        Public UserID_Edit As cField
        Public Date_Edit As cField

        ''' <summary>
        ''' Builds every field by passing its name and a data-type constant to NewField, then
        ''' registers the key. All seventeen fields are assigned here, so none is Nothing once
        ''' construction ends.
        ''' </summary>
        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "Agents", "Agents")
            AgentID = NewField("AgentID", EW_DATATYPE_NUMBER)
            AgentName_Unused = NewField("AgentName_Unused", EW_DATATYPE_STRING)
            CountryID = NewField("CountryID", EW_DATATYPE_NUMBER)
            Phone = NewField("Phone", EW_DATATYPE_STRING)
            Fax = NewField("Fax", EW_DATATYPE_STRING)
            ' Unlike the other fields, zEmail uses the NewField overload that takes a second name,
            ' Email, along with its own member name.
            zEmail = NewField("zEmail", "Email", EW_DATATYPE_STRING)
            WebSite = NewField("WebSite", EW_DATATYPE_STRING)
            HotLine = NewField("HotLine", EW_DATATYPE_STRING)
            SenderEmail = NewField("SenderEmail", EW_DATATYPE_STRING)
            SenderName = NewField("SenderName", EW_DATATYPE_STRING)
            BCC = NewField("BCC", EW_DATATYPE_STRING)
            GoogleMap = NewField("GoogleMap", EW_DATATYPE_MEMO)
            Show = NewField("Show", EW_DATATYPE_BOOLEAN)
            UserID_Add = NewField("UserID_Add", EW_DATATYPE_NUMBER)
            Date_Add = NewField("Date_Add", EW_DATATYPE_DATE)
            ' The format is set right after NewField because Date_Add is Nothing before that
            ' assignment.
            Date_Add.FldDateTimeFormat = 11
            UserID_Edit = NewField("UserID_Edit", EW_DATATYPE_NUMBER)
            Date_Edit = NewField("Date_Edit", EW_DATATYPE_DATE)
            ' Date_Edit is given the same format code, 11, as Date_Add.
            Date_Edit.FldDateTimeFormat = 11
            ' AgentID is the only field passed to AddKey. This call comes last, so AgentID already
            ' holds the field built above rather than Nothing.
            AddKey(AgentID)
        End Sub
    End Class
End Class
