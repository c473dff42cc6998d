Partial Class AspNetMaker9_Travel_System_Centralized
    ''' <summary>
    ''' Shadows hides any member named Application that this partial class inherits, so code in the
    ''' class that refers to Application reaches this cApplication field.
    ''' </summary>
    Public Shadows Application As cApplication

    '
    ' Table class for Application
    '
    Public Class cApplication
        Inherits cTable

        Public ApplicationID As cField
        Public ApplicationName As cField
        Public ApplicationName_EN As cField
        Public Show_About As cField
        Public Show_Terms As cField
        Public Show_FAQ As cField
        Public Show_The_Travel_System_Website As cField
        Public ViewsAR As cField
        Public ViewsEN As cField

        ''' <summary>
        ''' Creates all nine fields through NewField, each named after its member. The four Show_
        ''' fields are booleans, and ViewsAR and ViewsEN are numbers.
        ''' </summary>
        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "Application", "Application")
            ApplicationID = NewField("ApplicationID", EW_DATATYPE_NUMBER)
            ApplicationName = NewField("ApplicationName", EW_DATATYPE_STRING)
            ApplicationName_EN = NewField("ApplicationName_EN", EW_DATATYPE_STRING)
            Show_About = NewField("Show_About", EW_DATATYPE_BOOLEAN)
            Show_Terms = NewField("Show_Terms", EW_DATATYPE_BOOLEAN)
            Show_FAQ = NewField("Show_FAQ", EW_DATATYPE_BOOLEAN)
            Show_The_Travel_System_Website = NewField("Show_The_Travel_System_Website", EW_DATATYPE_BOOLEAN)
            ViewsAR = NewField("ViewsAR", EW_DATATYPE_NUMBER)
            ViewsEN = NewField("ViewsEN", EW_DATATYPE_NUMBER)
            ' ApplicationID is the only field passed to AddKey. It is registered after all
            ' NewField calls, when it already holds its field.
            AddKey(ApplicationID)
        End Sub
    End Class
End Class
