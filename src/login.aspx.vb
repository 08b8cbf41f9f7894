' Login: the user name and password are checked against [dbo].[Users]; then back to the page that
' sent the browser here, else to the company list
Partial Public Class login
    Inherits AspNetMaker9_Travel_System_Centralized

    Public UserName As String = ""
    Public FailureMessage As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Language = New cLanguage(Nothing)
        Conn = New cConnection
        Security = New cAdvancedSecurity(Nothing)
        ew_Header(False)
        If Request.HttpMethod = "POST" Then
            UserName = Convert.ToString(Request.Form("username"))
            Dim password As String = Convert.ToString(Request.Form("password"))
            If Security.ValidateUser(UserName, password) Then
                If Request.Form("rememberme") IsNot Nothing Then Security.WriteAutoLoginCookie(UserName, password)
                Dim url As String = Security.LastUrl
                If url = "" Then url = "Companylist.aspx"
                Response.Redirect(url)
            Else
                FailureMessage = Language.Phrase("InvalidUidPwd")
            End If
        End If
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If Conn IsNot Nothing Then Conn.Dispose()
    End Sub
End Class
