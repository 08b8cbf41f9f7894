Namespace ASP
''' <summary>
''' Page that renders the login form inside the master page's "Content" region.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class login
    Inherits Global.login

    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Admin/login.aspx"
    End Sub

    Private Sub __BuildControlContent(ByVal __ctrl As Control)
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
    End Sub

    ''' <summary>
    ''' FailureMessage is written as it stands, and only when it is not empty. An empty string
    ''' leaves no error paragraph.
    ''' </summary>
    Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        __w.Write(vbCrLf & "<p class=""ewTitle"">")
        __w.Write(Language.Phrase("Login"))
        __w.Write("</p>" & vbCrLf)
        If FailureMessage <> "" Then
            __w.Write("<p class=""ewErrorMessage"">")
            __w.Write(FailureMessage)
            __w.Write("</p>" & vbCrLf)
        End If
        ' The form posts back to login.aspx with the fields username, password and rememberme.
        __w.Write("<form name=""flogin"" id=""flogin"" action=""login.aspx"" method=""post"">" & vbCrLf & "<table class=""ewTable"">" & vbCrLf & vbTab & "<tr><td>")
        __w.Write(Language.Phrase("UserName"))
        __w.Write("</td><td><input type=""text"" name=""username"" id=""username"" size=""20"" value=""")
        ' UserName goes through ew_HtmlEncode so that a posted name refills the box with quotes
        ' escaped: a"b becomes a&quot;b. The password box is never refilled.
        __w.Write(ew_HtmlEncode(UserName))
        __w.Write(""" /></td></tr>" & vbCrLf & vbTab & "<tr><td>")
        __w.Write(Language.Phrase("Password"))
        ' rememberme posts 1 only when it is ticked. An unticked box sends nothing.
        __w.Write("</td><td><input type=""password"" name=""password"" id=""password"" size=""20"" /></td></tr>" & vbCrLf & vbTab & "<tr><td>&nbsp;</td><td><label><input type=""checkbox"" name=""rememberme"" id=""rememberme"" value=""1"" />")
        __w.Write(Language.Phrase("RememberMe"))
        __w.Write("</label></td></tr>" & vbCrLf & "</table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnSubmit"" id=""btnSubmit"" value=""")
        __w.Write(ew_BtnCaption(Language.Phrase("LoginBtn")))
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
    End Sub

    Private Sub __BuildControlTree(ByVal __ctrl As login)
        ' 65001 is UTF-8, as on the edit page. Unlike that page, no file dependencies are
        ' registered here.
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
    End Sub

    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
    End Sub

    Public Overrides Function GetTypeHashCode() As Integer
        Return 1201853710
    End Function
End Class
End Namespace
