<%@ Page Language="vb" AutoEventWireup="true" Inherits="AspNetMaker9_Travel_System_Centralized" %>
<script runat="server">
' Options of a lookup list, for ew_UpdateOpt: the list's SQL, encrypted by its page (s), run with the
' parent list's values (f) as parameters in place of {filter_value}; with no parent value such a list has no options
Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
    Dim sSql As String = cTEA.Decrypt(ew_Post("s"), "YOUR_ENCRYPTION_KEY")
    Dim arValues As New ArrayList
    If sSql.Contains("{filter_value}") Then
        For Each sValue As String In If(Request.Form.GetValues("f"), New String() {})
            If sValue <> "" Then arValues.Add(sValue)
        Next
        If arValues.Count = 0 Then Return
        Dim arNames(arValues.Count - 1) As String
        For i As Integer = 0 To arValues.Count - 1
            arNames(i) = "@p" & i
        Next
        sSql = sSql.Replace("{filter_value}", String.Join(", ", arNames))
    End If
    Conn = New cConnection
    For Each od As OrderedDictionary In Conn.GetRows(sSql, arValues)
        Response.Write("<option value=""" & ew_HtmlEncode(od(0)) & """>" & ew_HtmlEncode(od(1)) & "</option>" & vbCrLf)
    Next
    Conn.Dispose()
End Sub
</script>
