Namespace ASP
''' <summary>
''' Master page of the admin pages: a plain HTML page around the ContentPlaceHolder "Content",
''' into which each page's content template is instantiated.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class masterpage_master
    Inherits System.Web.UI.MasterPage

    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Admin/masterpage.master"
        ' The name is registered in lowercase, and a page's Content template is matched to it
        ' without regard to case.
        Me.ContentPlaceHolders.Add("content")
    End Sub

    Private Function __BuildControlContent() As System.Web.UI.WebControls.ContentPlaceHolder
        Dim placeHolder As New System.Web.UI.WebControls.ContentPlaceHolder()
        placeHolder.ID = "Content"
        ' When the page supplies no Content template, the placeholder is returned empty and the
        ' body between the two literals renders nothing.
        If ContentTemplates IsNot Nothing AndAlso ContentTemplates("Content") IsNot Nothing Then
            CType(ContentTemplates("Content"), ITemplate).InstantiateIn(placeHolder)
        End If
        Return placeHolder
    End Function

    Private Sub __BuildControlTree(ByVal __ctrl As masterpage_master)
        Dim parser As IParserAccessor = __ctrl
        ' ew_Sort follows a column header's sort link
        parser.AddParsedSubObject(New LiteralControl("<!DOCTYPE html>" & vbCrLf & "<html>" & vbCrLf & "<head>" & vbCrLf & "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" />" & vbCrLf & "<title>Travel System Centralized</title>" & vbCrLf & "<script type=""text/javascript"">function ew_Sort(e, url) { window.location.href = url; }</script>" & vbCrLf & "</head>" & vbCrLf & "<body>" & vbCrLf))
        parser.AddParsedSubObject(__BuildControlContent())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
