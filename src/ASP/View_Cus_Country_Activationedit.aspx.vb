' Builds and renders the edit form for one View_Cus_Country_Activation record inside the Admin
' master page. The constructor fills shared resource and dependency state once.
' FrameworkInitialize then points the page at that resource, builds a control tree whose "Content"
' template hooks __RenderContent as its render delegate, and registers the dependencies.
' __RenderContent interleaves fixed markup slices from the string resource with captions,
' attributes and values read from View_Cus_Country_Activation. It writes one table row per visible
' field, then the hidden key, the submit button and a closing script block.
Imports AspNetMaker9_Travel_System_Centralized
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI

Namespace ASP
<CompilerGlobalScope>
Public Class View_Cus_Country_Activationedit
    Inherits Global.View_Cus_Country_Activationedit

    ''' <summary>
    ''' Shared across all instances of the page and set after the first constructor run, so later
    ''' constructions reuse __stringResource and __fileDependencies instead of reading them again.
    ''' </summary>
    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Admin/View_Cus_Country_Activationedit.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' Dim dependencies(5) allocates six slots, indexes 0 to 5, one per file whose change
            ' invalidates this page: the page, the menu control, the master page and their code
            ' files.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/View_Cus_Country_Activationedit.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/View_Cus_Country_Activationedit.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' Set on every construction, not only the first, and the value is in seconds.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControlContent(__ctrl As Control)
        ' The content placeholder is rendered through __RenderContent rather than through child
        ' controls, so all of its markup comes from the writes in that method.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
    End Sub

    Private Sub __RenderContent(__w As HtmlTextWriter, parameterContainer As Control)
        ' Static markup is copied from the string resource in contiguous slices: offset 0 length
        ' 1900, then offset 1900 length 277, then offset 2177 length 504, since 1900 + 277 = 2177.
        ' Changing one length means shifting every later offset.
        Me.WriteUTF8ResourceString(__w, 0, 1900, True)
        __w.Write(vbCrLf & "View_Cus_Country_Activation_edit.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        Me.WriteUTF8ResourceString(__w, 1900, 277, True)
        __w.Write(Language.Phrase("Edit"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeCUSTOMVIEW"))
        __w.Write(View_Cus_Country_Activation.TableCaption)
        __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        __w.Write(View_Cus_Country_Activation.ReturnUrl)
        __w.Write(""">")
        __w.Write(Language.Phrase("GoBack"))
        __w.Write("</a></p>" & vbCrLf)
        ' Called between writes, so anything they produce falls after the Go Back link and before
        ' the field table.
        View_Cus_Country_Activation_edit.ShowPageHeader()
        View_Cus_Country_Activation_edit.ShowMessage()
        Me.WriteUTF8ResourceString(__w, 2177, 504, True)
        ' Each field row is written only when its Visible flag is set, and a hidden field leaves
        ' no row and posts no input.
        If View_Cus_Country_Activation.Name_Unused.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Name_Unused""")
            __w.Write(View_Cus_Country_Activation.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(View_Cus_Country_Activation.Name_Unused.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(View_Cus_Country_Activation.Name_Unused.CellAttributes)
            __w.Write("><span id=""el_Name_Unused"">" & vbCrLf & "<div")
            __w.Write(View_Cus_Country_Activation.Name_Unused.ViewAttributes)
            __w.Write(">")
            ' Name_Unused is shown read-only, and the hidden input below carries its HTML-encoded
            ' current value so it is still posted with the form.
            __w.Write(View_Cus_Country_Activation.Name_Unused.EditValue)
            __w.Write("</div>" & vbCrLf & "<input type=""hidden"" name=""x_Name_Unused"" id=""x_Name_Unused"" value=""")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(View_Cus_Country_Activation.Name_Unused.CurrentValue))
            __w.Write(""" />" & vbCrLf & "</span>")
            __w.Write(View_Cus_Country_Activation.Name_Unused.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If View_Cus_Country_Activation.IsActiveWebsite.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_IsActiveWebsite""")
            __w.Write(View_Cus_Country_Activation.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(View_Cus_Country_Activation.IsActiveWebsite.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(View_Cus_Country_Activation.IsActiveWebsite.CellAttributes)
            __w.Write("><span id=""el_IsActiveWebsite"">" & vbCrLf)
            ' The checkbox is checked only when the current value compares equal to "1": a value
            ' of "1" writes checked="checked", while "0" or an empty value writes nothing. A
            ' browser does not send an unchecked box at all.
            If AspNetMaker9_Travel_System_Centralized.ew_SameStr(View_Cus_Country_Activation.IsActiveWebsite.CurrentValue, "1") Then
                selwrk = " checked=""checked"""
            Else
                selwrk = ""
            End If
            __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_IsActiveWebsite"" id=""x_IsActiveWebsite"" value=""1""")
            __w.Write(selwrk)
            __w.Write(View_Cus_Country_Activation.IsActiveWebsite.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(View_Cus_Country_Activation.IsActiveWebsite.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If View_Cus_Country_Activation.AgentID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_AgentID""")
            __w.Write(View_Cus_Country_Activation.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(View_Cus_Country_Activation.AgentID.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(View_Cus_Country_Activation.AgentID.CellAttributes)
            __w.Write("><span id=""el_AgentID"">" & vbCrLf & "<input type=""text"" name=""x_AgentID"" id=""x_AgentID"" value=""")
            __w.Write(View_Cus_Country_Activation.AgentID.EditValue)
            __w.Write("""")
            __w.Write(View_Cus_Country_Activation.AgentID.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(View_Cus_Country_Activation.AgentID.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' CountryID is posted in a hidden input whatever the visibility of the fields above, so
        ' the edited record can be identified when the form comes back.
        __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<input type=""hidden"" name=""x_CountryID"" id=""x_CountryID"" value=""")
        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(View_Cus_Country_Activation.CountryID.CurrentValue))
        __w.Write(""" />" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("EditBtn")))
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        View_Cus_Country_Activation_edit.ShowPageFooter()
        __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControlTree(__ctrl As View_Cus_Country_Activationedit)
        ' 65001 is the UTF-8 code page, which matches the UTF-8 resource slices written during
        ' rendering.
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Must run before the control tree is built and rendered, because every
        ' WriteUTF8ResourceString call reads from this resource pointer.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <DebuggerNonUserCode>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 1757450867
    End Function

    <DebuggerNonUserCode>
    Public Overrides Sub ProcessRequest(context As HttpContext)
        ' Hands the request straight to the base page, which drives initialization, building the
        ' control tree and rendering.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
