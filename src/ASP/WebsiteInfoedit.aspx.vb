Namespace ASP
''' <summary>
''' Page that renders the edit form for the website information row inside the master page's
''' "Content" region. Data and field state come from the inherited page and its table objects.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope>
Public Class WebsiteInfoedit
    Inherits Global.WebsiteInfoedit

    ''' <summary>
    ''' These are shared by every instance. They are filled once, by the first instance built, and
    ''' reused afterwards.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds the result of GetWrappedFileDependencies for the six paths below. Every instance reads
    ''' it in FrameworkInitialize, which runs after the constructor, so the first page built already
    ''' has it set.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Admin/WebsiteInfoedit.aspx"
        ' Only the first construction builds the dependency list; later pages reuse it.
        If Not __initialized Then
            ' Declared with upper bound 5, so it holds six paths at indices 0 to 5: the page, the
            ' menu control, the master page and the code file of each.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/WebsiteInfoedit.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/WebsiteInfoedit.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' Set only after the list is stored, so every later construction skips this block.
            __initialized = True
        End If
        ' ScriptTimeout is in seconds, so this value effectively removes the request time limit
        ' for this page.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControlContent(__ctrl As Control)
        ' The Content placeholder is drawn by __RenderContent through this delegate rather than
        ' from child controls, so all of the form's markup comes from that one method.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
    End Sub

    Private Sub __RenderContent(__w As HtmlTextWriter, parameterContainer As Control)
        ' Every literal piece of the markup is written as it stands, the line breaks between the
        ' code blocks included.
        __w.Write(vbCrLf & "<script type=""text/javascript""> " & vbCrLf & "<!--" & vbCrLf)
        ' The client form object is named WebsiteInfo_edit, the same as the id of the form written
        ' further down. The Validate, Form_CustomValidate and DatePattern functions below are
        ' attached to it.
        __w.Write("var WebsiteInfo_edit = new ew_Form(""WebsiteInfo_edit"");" & vbCrLf & vbCrLf)
        __w.Write("// extend page with validate function" & vbCrLf & "WebsiteInfo_edit.Validate = function(fobj) {" & vbCrLf)
        __w.Write(vbTab & "if (!this.ValidateRequired)" & vbCrLf & vbTab & vbTab & "return true; // ignore validation" & vbCrLf)
        __w.Write(vbTab & "var elm;" & vbCrLf)
        ' Only the Logo field is checked on the client. When its element exists and has no value,
        ' Validate returns what OnError returns. When the Logo row is not rendered, elm is not
        ' found and the check passes.
        __w.Write(vbTab & "elm = ewForms.GetElements(""x"" + this.PrefixSeparator + ""Logo"");" & vbCrLf)
        __w.Write(vbTab & "if (elm && !ewForms.HasValue(elm))" & vbCrLf)
        __w.Write(vbTab & vbTab & "return this.OnError(elm, ""Please enter a value"");" & vbCrLf & vbCrLf)
        ' Once the required check passes, the final answer is Form_CustomValidate's, and as
        ' written that function returns true.
        __w.Write(vbTab & "// fire extra validate event" & vbCrLf & vbTab & "return this.Form_CustomValidate(fobj);" & vbCrLf)
        __w.Write("}" & vbCrLf & vbCrLf & "// extend page with client validate event" & vbCrLf)
        __w.Write("WebsiteInfo_edit.Form_CustomValidate = " & vbCrLf)
        __w.Write(vbTab & "function(fobj) { // DO NOT CHANGE THIS LINE!" & vbCrLf)
        __w.Write(vbTab & vbTab & "if (!this.ValidateRequired) return true; // ignore validation" & vbCrLf & vbCrLf)
        __w.Write("    // Your custom validation code here, return false if invalid." & vbCrLf & "    return true;" & vbCrLf)
        ' Setting ValidateRequired to true turns on both checks above. With false, each function
        ' returns true at once.
        __w.Write("}" & vbCrLf & vbCrLf & "WebsiteInfo_edit.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        __w.Write(vbCrLf & "// Use this event to customize your own date formatting / input mask" & vbCrLf)
        __w.Write("// Return false to cancel default function, return [focus, ""format""] in array for your own function" & vbCrLf)
        __w.Write(vbCrLf & "WebsiteInfo_edit.DatePattern = function(ctrlname) {" & vbCrLf)
        ' The array asks for month/day/year with "/" as separator, the same order that
        ' ew_FormatDateTime writes and ew_UnformatDateTime reads.
        __w.Write("    return [""mdy"", ""/"", 2000, 2099]; // Customize you own date formatting / input mask here" & vbCrLf)
        __w.Write("}" & vbCrLf & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf & "<p class=""ewTitle"">")
        ' Language is read from the current request's items, so the request must set it before
        ' rendering reaches this line.
        __w.Write(Language.Phrase("Edit"))
        __w.Write("&nbsp;")
        ' The TblTypeTABLE phrase and the table caption are written back to back with nothing
        ' between them, so any spacing comes from the phrase text.
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(WebsiteInfo.TableCaption)
        __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        __w.Write(WebsiteInfo.ReturnUrl)
        __w.Write(""">")
        __w.Write(Language.Phrase("GoBack"))
        __w.Write("</a></p>" & vbCrLf)
        ' The header and the messages are written by the page object itself, between the pieces
        ' of markup.
        WebsiteInfo_edit.ShowPageHeader()
        __w.Write(vbCrLf)
        WebsiteInfo_edit.ShowMessage()
        __w.Write(vbCrLf)
        ' multipart/form-data lets the browser send the contents of the file chosen in x_Logo, not
        ' just its name. The form posts back to this same page.
        __w.Write("<form name=""fWebsiteInfoedit"" id=""WebsiteInfo_edit"" action=""WebsiteInfoedit.aspx"" method=""post"" enctype=""multipart/form-data"">" & vbCrLf)
        ' a_edit is posted with the value U on every submit, whichever fields are visible.
        __w.Write("<input type=""hidden"" name=""a_edit"" id=""a_edit"" value=""U"">" & vbCrLf)
        __w.Write("<div class=""ewEditDiv""><table cellspacing=""0"" class=""ewGrid"">" & vbCrLf)
        __w.Write("<tr><td class=""ewGridContent"">" & vbCrLf)
        ' The fixed 380px height with overflow auto makes the field rows scroll inside this panel
        ' once they are taller than it.
        __w.Write("<div style=""overflow: auto; height:380px;"" class=""ewGridMiddlePanel"">" & vbCrLf)
        __w.Write("<table id=""tbl_WebsiteInfoedit"" class=""ewTable ewTableSeparate"">" & vbCrLf)
        ' Each field row is emitted only when that field is visible. A hidden field leaves no row
        ' and posts no value.
        If WebsiteInfo.WebsiteName_AR.Visible Then
            ' A row's id is r_ plus the field name and its span's id is el_ plus the field name.
            ' The input's name and id are x_ plus the field name, which is the name the value is
            ' posted under.
            __w.Write(vbCrLf & vbTab & "<tr id=""r_WebsiteName_AR""")
            ' RowAttributes belongs to the table, not to the field, so every visible row gets the
            ' same row attributes.
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.WebsiteName_AR.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.WebsiteName_AR.CellAttributes)
            __w.Write("><span id=""el_WebsiteName_AR"">" & vbCrLf)
            ' maxlength 500 limits typing in the browser only. Nothing in this markup limits the
            ' length of the posted value.
            __w.Write("<input type=""text"" name=""x_WebsiteName_AR"" id=""x_WebsiteName_AR"" size=""85"" maxlength=""500"" value=""")
            __w.Write(WebsiteInfo.WebsiteName_AR.EditValue)
            __w.Write("""")
            ' EditAttributes is written after the closing quote of value, so it adds further
            ' attributes to the same input. CustomMsg follows the span, inside the same cell.
            __w.Write(WebsiteInfo.WebsiteName_AR.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.WebsiteName_AR.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' This line break between field blocks is written whether or not the field above was
        ' visible.
        __w.Write(vbCrLf)
        If WebsiteInfo.WebsiteName_EN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_WebsiteName_EN""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.WebsiteName_EN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.WebsiteName_EN.CellAttributes)
            __w.Write("><span id=""el_WebsiteName_EN"">" & vbCrLf)
            __w.Write("<input type=""text"" name=""x_WebsiteName_EN"" id=""x_WebsiteName_EN"" size=""85"" maxlength=""500"" value=""")
            __w.Write(WebsiteInfo.WebsiteName_EN.EditValue)
            __w.Write("""")
            __w.Write(WebsiteInfo.WebsiteName_EN.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.WebsiteName_EN.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf)
        If WebsiteInfo.AddressAR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_AddressAR""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.AddressAR.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.AddressAR.CellAttributes)
            __w.Write("><span id=""el_AddressAR"">" & vbCrLf)
            ' A textarea takes its attributes before the closing ">" and its value between the
            ' tags. The text inputs carry their value in the value attribute instead.
            __w.Write("<textarea name=""x_AddressAR"" id=""x_AddressAR"" cols=""35"" rows=""4""")
            __w.Write(WebsiteInfo.AddressAR.EditAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.AddressAR.EditValue)
            __w.Write("</textarea>" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.AddressAR.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf)
        If WebsiteInfo.AddressEN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_AddressEN""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.AddressEN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.AddressEN.CellAttributes)
            __w.Write("><span id=""el_AddressEN"">" & vbCrLf)
            __w.Write("<textarea name=""x_AddressEN"" id=""x_AddressEN"" cols=""35"" rows=""4""")
            __w.Write(WebsiteInfo.AddressEN.EditAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.AddressEN.EditValue)
            __w.Write("</textarea>" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.AddressEN.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf)
        If WebsiteInfo.Hotline.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Hotline""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Hotline.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Hotline.CellAttributes)
            __w.Write("><span id=""el_Hotline"">" & vbCrLf)
            ' Hotline has no maxlength, unlike Mobile's 50, so the browser does not limit its
            ' length. Phone, BCC_Emails and the other inputs without maxlength behave the same
            ' way.
            __w.Write("<input type=""text"" name=""x_Hotline"" id=""x_Hotline"" size=""85"" value=""")
            __w.Write(WebsiteInfo.Hotline.EditValue)
            __w.Write("""")
            __w.Write(WebsiteInfo.Hotline.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.Hotline.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf)
        If WebsiteInfo.Mobile.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Mobile""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Mobile.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Mobile.CellAttributes)
            __w.Write("><span id=""el_Mobile"">" & vbCrLf)
            __w.Write("<input type=""text"" name=""x_Mobile"" id=""x_Mobile"" size=""85"" maxlength=""50"" value=""")
            __w.Write(WebsiteInfo.Mobile.EditValue)
            __w.Write("""")
            __w.Write(WebsiteInfo.Mobile.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.Mobile.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf)
        If WebsiteInfo.Phone.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Phone""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Phone.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Phone.CellAttributes)
            __w.Write("><span id=""el_Phone"">" & vbCrLf)
            __w.Write("<input type=""text"" name=""x_Phone"" id=""x_Phone"" size=""85"" value=""")
            __w.Write(WebsiteInfo.Phone.EditValue)
            __w.Write("""")
            __w.Write(WebsiteInfo.Phone.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.Phone.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf)
        If WebsiteInfo.Logo.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Logo""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Logo.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Logo.CellAttributes)
            ' The Logo cell has two parts. old_x_Logo shows the stored logo, and new_x_Logo holds
            ' the choice of what to do with it along with the file input.
            __w.Write("><span id=""el_Logo"">" & vbCrLf & "<div id=""old_x_Logo"">" & vbCrLf)
            ' The current logo is shown as a link when it has link attributes, else as plain text;
            ' nothing is shown when the row holds no logo.
            If ew_NotEmpty(WebsiteInfo.Logo.LinkAttributes) Then
                __w.Write(vbCrLf)
                ' A DBNull Upload.DbValue means the row holds no logo, so the branch writes only
                ' the line breaks around it.
                If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then
                    __w.Write(vbCrLf & "<a")
                    __w.Write(WebsiteInfo.Logo.LinkAttributes)
                    __w.Write(">")
                    __w.Write(WebsiteInfo.Logo.EditValue)
                    __w.Write("</a>" & vbCrLf)
                End If
                __w.Write(vbCrLf)
            Else
                __w.Write(vbCrLf)
                If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then
                    __w.Write(vbCrLf)
                    __w.Write(WebsiteInfo.Logo.EditValue)
                    __w.Write(vbCrLf)
                End If
                __w.Write(vbCrLf)
            End If
            ' old_x_Logo is closed before new_x_Logo opens, so the two divs sit side by side
            ' inside the span.
            __w.Write(vbCrLf & "</div>" & vbCrLf & "<div id=""new_x_Logo"">" & vbCrLf)
            ' When a logo is stored, three radios share the name a_Logo. They post 1 to keep it
            ' (checked by default), 2 to remove it or 3 to replace it. Without a stored logo, a
            ' hidden a_Logo of 3 is posted instead, so any uploaded file is taken as a
            ' replacement.
            If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then
                __w.Write(vbCrLf & "<label><input type=""radio"" name=""a_Logo"" id=""a_Logo"" value=""1"" checked=""checked"">")
                __w.Write(Language.Phrase("Keep"))
                __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_Logo"" id=""a_Logo"" value=""2"">")
                __w.Write(Language.Phrase("Remove"))
                __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_Logo"" id=""a_Logo"" value=""3"">")
                __w.Write(Language.Phrase("Replace"))
                __w.Write("</label><br />" & vbCrLf)
            Else
                __w.Write(vbCrLf & "<input type=""hidden"" name=""a_Logo"" id=""a_Logo"" value=""3"">" & vbCrLf)
            End If
            __w.Write(vbCrLf)
            ' Picking a file selects "Replace" when the Keep/Remove/Replace choice is shown.
            WebsiteInfo.Logo.EditAttrs("onchange") = "if (this.form.a_Logo[2]) this.form.a_Logo[2].checked=true;"
            ' The file input gets no value written, so the browser shows it empty on every render.
            __w.Write(vbCrLf & "<input type=""file"" name=""x_Logo"" id=""x_Logo"" size=""30""")
            __w.Write(WebsiteInfo.Logo.EditAttributes)
            __w.Write(">" & vbCrLf & "</div>" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.Logo.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf)
        If WebsiteInfo.Domain.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Domain""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Domain.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Domain.CellAttributes)
            __w.Write("><span id=""el_Domain"">" & vbCrLf)
            __w.Write("<input type=""text"" name=""x_Domain"" id=""x_Domain"" size=""85"" maxlength=""500"" value=""")
            __w.Write(WebsiteInfo.Domain.EditValue)
            __w.Write("""")
            __w.Write(WebsiteInfo.Domain.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.Domain.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf)
        If WebsiteInfo.BCC_Emails.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_BCC_Emails""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.BCC_Emails.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.BCC_Emails.CellAttributes)
            __w.Write("><span id=""el_BCC_Emails"">" & vbCrLf)
            __w.Write("<input type=""text"" name=""x_BCC_Emails"" id=""x_BCC_Emails"" size=""85"" value=""")
            __w.Write(WebsiteInfo.BCC_Emails.EditValue)
            __w.Write("""")
            __w.Write(WebsiteInfo.BCC_Emails.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.BCC_Emails.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf)
        If WebsiteInfo.Sender_Email.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Sender_Email""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Sender_Email.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Sender_Email.CellAttributes)
            __w.Write("><span id=""el_Sender_Email"">" & vbCrLf)
            ' Sender_Email, like Mobile, is limited to 50 characters in the browser, while
            ' BCC_Emails above has no limit.
            __w.Write("<input type=""text"" name=""x_Sender_Email"" id=""x_Sender_Email"" size=""85"" maxlength=""50"" value=""")
            __w.Write(WebsiteInfo.Sender_Email.EditValue)
            __w.Write("""")
            __w.Write(WebsiteInfo.Sender_Email.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.Sender_Email.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf)
        If WebsiteInfo.AboutMailEn.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_AboutMailEn""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.AboutMailEn.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.AboutMailEn.CellAttributes)
            __w.Write("><span id=""el_AboutMailEn"">" & vbCrLf)
            __w.Write("<textarea name=""x_AboutMailEn"" id=""x_AboutMailEn"" cols=""35"" rows=""4""")
            __w.Write(WebsiteInfo.AboutMailEn.EditAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.AboutMailEn.EditValue)
            __w.Write("</textarea>" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.AboutMailEn.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf)
        If WebsiteInfo.AboutMailAr.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_AboutMailAr""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.AboutMailAr.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.AboutMailAr.CellAttributes)
            __w.Write("><span id=""el_AboutMailAr"">" & vbCrLf)
            __w.Write("<textarea name=""x_AboutMailAr"" id=""x_AboutMailAr"" cols=""35"" rows=""4""")
            __w.Write(WebsiteInfo.AboutMailAr.EditAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.AboutMailAr.EditValue)
            __w.Write("</textarea>" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.AboutMailAr.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf)
        If WebsiteInfo.Map.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Map""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Map.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Map.CellAttributes)
            __w.Write("><span id=""el_Map"">" & vbCrLf & "<textarea name=""x_Map"" id=""x_Map"" cols=""35"" rows=""4""")
            __w.Write(WebsiteInfo.Map.EditAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.Map.EditValue)
            __w.Write("</textarea>" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.Map.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf)
        If WebsiteInfo.FacebookBlugen.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_FacebookBlugen""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.FacebookBlugen.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.FacebookBlugen.CellAttributes)
            __w.Write("><span id=""el_FacebookBlugen"">" & vbCrLf)
            __w.Write("<textarea name=""x_FacebookBlugen"" id=""x_FacebookBlugen"" cols=""35"" rows=""4""")
            __w.Write(WebsiteInfo.FacebookBlugen.EditAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.FacebookBlugen.EditValue)
            __w.Write("</textarea>" & vbCrLf & "</span>")
            __w.Write(WebsiteInfo.FacebookBlugen.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' The key is written outside every visibility check, so x_WebsiteInfoID is always posted
        ' with the form.
        __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf)
        __w.Write("<input type=""hidden"" name=""x_WebsiteInfoID"" id=""x_WebsiteInfoID"" value=""")
        ' Convert.ToString turns a Nothing or DBNull key into an empty string before it is encoded
        ' for the attribute. For example, a key of 7 is posted as x_WebsiteInfoID=7.
        __w.Write(ew_HtmlEncode(WebsiteInfo.WebsiteInfoID.CurrentValue))
        __w.Write(""" />" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
        ' ew_BtnCaption returns the phrase unchanged.
        __w.Write(ew_BtnCaption(Language.Phrase("EditBtn")))
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        ' ShowPageFooter is called after the form closes, so its output comes below the submit
        ' button.
        WebsiteInfo_edit.ShowPageFooter()
        __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf)
        __w.Write("// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf)
        __w.Write("//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControlTree(__ctrl As WebsiteInfoedit)
        ' 65001 is UTF-8.
        __ctrl.CodePage = 65001
        ' MasterPageFile is set during FrameworkInitialize, before the master is built. The
        ' Content template added below fills the master's placeholder whose ID is Content.
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' The template is only a builder. __BuildControlContent runs when the master instantiates
        ' the template in its placeholder.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim __parser As IParserAccessor = __ctrl
        ' The line break after the Content block is added to the page as a literal child.
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode>
    Protected Overrides Sub FrameworkInitialize()
        ' The order of these calls matters. The base setup runs first, then the control tree with
        ' its master page and template, and then the shared dependency list built in the
        ' constructor is attached.
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <DebuggerNonUserCode>
    Public Overrides Function GetTypeHashCode() As Integer
        ' A fixed value is returned for this page type; nothing is computed at run time.
        Return 1127935162
    End Function

    <DebuggerNonUserCode>
    Public Overrides Sub ProcessRequest(context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
