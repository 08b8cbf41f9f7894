<%@ Page ClassName="WebsiteInfoedit" Language="vb" AutoEventWireup="true" CodeFile="WebsiteInfoedit.aspx.vb" Inherits="WebsiteInfoedit" ValidateRequest="false" CodePage="65001" MasterPageFile="masterpage.master" %>
<asp:Content ID="Content" ContentPlaceHolderID="Content" runat="server">
<script type="text/javascript"> 
<!--
var WebsiteInfo_edit = new ew_Form("WebsiteInfo_edit");

// extend page with validate function
WebsiteInfo_edit.Validate = function(fobj) {
	if (!this.ValidateRequired)
		return true; // ignore validation
	var elm;
	elm = ewForms.GetElements("x" + this.PrefixSeparator + "Logo");
	if (elm && !ewForms.HasValue(elm))
		return this.OnError(elm, "Please enter a value");

	// fire extra validate event
	return this.Form_CustomValidate(fobj);
}

// extend page with client validate event
WebsiteInfo_edit.Form_CustomValidate = 
	function(fobj) { // DO NOT CHANGE THIS LINE!
		if (!this.ValidateRequired) return true; // ignore validation

    // Your custom validation code here, return false if invalid.
    return true;
}

WebsiteInfo_edit.ValidateRequired = true; // uses JavaScript validation

// Use this event to customize your own date formatting / input mask
// Return false to cancel default function, return [focus, "format"] in array for your own function

WebsiteInfo_edit.DatePattern = function(ctrlname) {
    return ["mdy", "/", 2000, 2099]; // Customize you own date formatting / input mask here
}

//-->
</script>
<p class="ewTitle"><%= Language.Phrase("Edit")%>&nbsp;<%= Language.Phrase("TblTypeTABLE")%><%= WebsiteInfo.TableCaption %></p>
<p class="aspnetmaker"><a href="<%= WebsiteInfo.ReturnUrl %>"><%= Language.Phrase("GoBack") %></a></p>
<% WebsiteInfo_edit.ShowPageHeader() %>
<% WebsiteInfo_edit.ShowMessage() %>
<form name="fWebsiteInfoedit" id="WebsiteInfo_edit" action="WebsiteInfoedit.aspx" method="post" enctype="multipart/form-data">
<input type="hidden" name="a_edit" id="a_edit" value="U">
<div class="ewEditDiv"><table cellspacing="0" class="ewGrid">
<tr><td class="ewGridContent">
<div style="overflow: auto; height:380px;" class="ewGridMiddlePanel">
<table id="tbl_WebsiteInfoedit" class="ewTable ewTableSeparate">
<% If WebsiteInfo.WebsiteName_AR.Visible Then %>
	<tr id="r_WebsiteName_AR"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.WebsiteName_AR.FldCaption %></td>
		<td<%= WebsiteInfo.WebsiteName_AR.CellAttributes %>><span id="el_WebsiteName_AR">
<input type="text" name="x_WebsiteName_AR" id="x_WebsiteName_AR" size="85" maxlength="500" value="<%= WebsiteInfo.WebsiteName_AR.EditValue %>"<%= WebsiteInfo.WebsiteName_AR.EditAttributes %> />
</span><%= WebsiteInfo.WebsiteName_AR.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.WebsiteName_EN.Visible Then %>
	<tr id="r_WebsiteName_EN"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.WebsiteName_EN.FldCaption %></td>
		<td<%= WebsiteInfo.WebsiteName_EN.CellAttributes %>><span id="el_WebsiteName_EN">
<input type="text" name="x_WebsiteName_EN" id="x_WebsiteName_EN" size="85" maxlength="500" value="<%= WebsiteInfo.WebsiteName_EN.EditValue %>"<%= WebsiteInfo.WebsiteName_EN.EditAttributes %> />
</span><%= WebsiteInfo.WebsiteName_EN.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.AddressAR.Visible Then %>
	<tr id="r_AddressAR"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.AddressAR.FldCaption %></td>
		<td<%= WebsiteInfo.AddressAR.CellAttributes %>><span id="el_AddressAR">
<textarea name="x_AddressAR" id="x_AddressAR" cols="35" rows="4"<%= WebsiteInfo.AddressAR.EditAttributes %>><%= WebsiteInfo.AddressAR.EditValue %></textarea>
</span><%= WebsiteInfo.AddressAR.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.AddressEN.Visible Then %>
	<tr id="r_AddressEN"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.AddressEN.FldCaption %></td>
		<td<%= WebsiteInfo.AddressEN.CellAttributes %>><span id="el_AddressEN">
<textarea name="x_AddressEN" id="x_AddressEN" cols="35" rows="4"<%= WebsiteInfo.AddressEN.EditAttributes %>><%= WebsiteInfo.AddressEN.EditValue %></textarea>
</span><%= WebsiteInfo.AddressEN.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.Hotline.Visible Then %>
	<tr id="r_Hotline"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.Hotline.FldCaption %></td>
		<td<%= WebsiteInfo.Hotline.CellAttributes %>><span id="el_Hotline">
<input type="text" name="x_Hotline" id="x_Hotline" size="85" value="<%= WebsiteInfo.Hotline.EditValue %>"<%= WebsiteInfo.Hotline.EditAttributes %> />
</span><%= WebsiteInfo.Hotline.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.Mobile.Visible Then %>
	<tr id="r_Mobile"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.Mobile.FldCaption %></td>
		<td<%= WebsiteInfo.Mobile.CellAttributes %>><span id="el_Mobile">
<input type="text" name="x_Mobile" id="x_Mobile" size="85" maxlength="50" value="<%= WebsiteInfo.Mobile.EditValue %>"<%= WebsiteInfo.Mobile.EditAttributes %> />
</span><%= WebsiteInfo.Mobile.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.Phone.Visible Then %>
	<tr id="r_Phone"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.Phone.FldCaption %></td>
		<td<%= WebsiteInfo.Phone.CellAttributes %>><span id="el_Phone">
<input type="text" name="x_Phone" id="x_Phone" size="85" value="<%= WebsiteInfo.Phone.EditValue %>"<%= WebsiteInfo.Phone.EditAttributes %> />
</span><%= WebsiteInfo.Phone.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.Logo.Visible Then %>
	<tr id="r_Logo"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.Logo.FldCaption %></td>
		<td<%= WebsiteInfo.Logo.CellAttributes %>><span id="el_Logo">
<div id="old_x_Logo">
<% If ew_NotEmpty(WebsiteInfo.Logo.LinkAttributes) Then %>
<% If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then %>
<a<%= WebsiteInfo.Logo.LinkAttributes %>><%= WebsiteInfo.Logo.EditValue %></a>
<% End If %>
<% Else %>
<% If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then %>
<%= WebsiteInfo.Logo.EditValue() %>
<% End If %>
<% End If %>
</div>
<div id="new_x_Logo">
<% If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then %>
<label><input type="radio" name="a_Logo" id="a_Logo" value="1" checked="checked"><%= Language.Phrase("Keep") %></label>&nbsp;
<label><input type="radio" name="a_Logo" id="a_Logo" value="2"><%= Language.Phrase("Remove") %></label>&nbsp;
<label><input type="radio" name="a_Logo" id="a_Logo" value="3"><%= Language.Phrase("Replace") %></label><br />
<% Else %>
<input type="hidden" name="a_Logo" id="a_Logo" value="3">
<% End If %>
<% WebsiteInfo.Logo.EditAttrs("onchange") = "if (this.form.a_Logo[2]) this.form.a_Logo[2].checked=true;" %>
<input type="file" name="x_Logo" id="x_Logo" size="30"<%= WebsiteInfo.Logo.EditAttributes %>>
</div>
</span><%= WebsiteInfo.Logo.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.Domain.Visible Then %>
	<tr id="r_Domain"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.Domain.FldCaption %></td>
		<td<%= WebsiteInfo.Domain.CellAttributes %>><span id="el_Domain">
<input type="text" name="x_Domain" id="x_Domain" size="85" maxlength="500" value="<%= WebsiteInfo.Domain.EditValue %>"<%= WebsiteInfo.Domain.EditAttributes %> />
</span><%= WebsiteInfo.Domain.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.BCC_Emails.Visible Then %>
	<tr id="r_BCC_Emails"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.BCC_Emails.FldCaption %></td>
		<td<%= WebsiteInfo.BCC_Emails.CellAttributes %>><span id="el_BCC_Emails">
<input type="text" name="x_BCC_Emails" id="x_BCC_Emails" size="85" value="<%= WebsiteInfo.BCC_Emails.EditValue %>"<%= WebsiteInfo.BCC_Emails.EditAttributes %> />
</span><%= WebsiteInfo.BCC_Emails.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.Sender_Email.Visible Then %>
	<tr id="r_Sender_Email"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.Sender_Email.FldCaption %></td>
		<td<%= WebsiteInfo.Sender_Email.CellAttributes %>><span id="el_Sender_Email">
<input type="text" name="x_Sender_Email" id="x_Sender_Email" size="85" maxlength="50" value="<%= WebsiteInfo.Sender_Email.EditValue %>"<%= WebsiteInfo.Sender_Email.EditAttributes %> />
</span><%= WebsiteInfo.Sender_Email.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.AboutMailEn.Visible Then %>
	<tr id="r_AboutMailEn"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.AboutMailEn.FldCaption %></td>
		<td<%= WebsiteInfo.AboutMailEn.CellAttributes %>><span id="el_AboutMailEn">
<textarea name="x_AboutMailEn" id="x_AboutMailEn" cols="35" rows="4"<%= WebsiteInfo.AboutMailEn.EditAttributes %>><%= WebsiteInfo.AboutMailEn.EditValue %></textarea>
</span><%= WebsiteInfo.AboutMailEn.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.AboutMailAr.Visible Then %>
	<tr id="r_AboutMailAr"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.AboutMailAr.FldCaption %></td>
		<td<%= WebsiteInfo.AboutMailAr.CellAttributes %>><span id="el_AboutMailAr">
<textarea name="x_AboutMailAr" id="x_AboutMailAr" cols="35" rows="4"<%= WebsiteInfo.AboutMailAr.EditAttributes %>><%= WebsiteInfo.AboutMailAr.EditValue %></textarea>
</span><%= WebsiteInfo.AboutMailAr.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.Map.Visible Then %>
	<tr id="r_Map"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.Map.FldCaption %></td>
		<td<%= WebsiteInfo.Map.CellAttributes %>><span id="el_Map">
<textarea name="x_Map" id="x_Map" cols="35" rows="4"<%= WebsiteInfo.Map.EditAttributes %>><%= WebsiteInfo.Map.EditValue %></textarea>
</span><%= WebsiteInfo.Map.CustomMsg %></td>
	</tr>
<% End If %>
<% If WebsiteInfo.FacebookBlugen.Visible Then %>
	<tr id="r_FacebookBlugen"<%= WebsiteInfo.RowAttributes %>>
		<td class="ewTableHeader"><%= WebsiteInfo.FacebookBlugen.FldCaption %></td>
		<td<%= WebsiteInfo.FacebookBlugen.CellAttributes %>><span id="el_FacebookBlugen">
<textarea name="x_FacebookBlugen" id="x_FacebookBlugen" cols="35" rows="4"<%= WebsiteInfo.FacebookBlugen.EditAttributes %>><%= WebsiteInfo.FacebookBlugen.EditValue %></textarea>
</span><%= WebsiteInfo.FacebookBlugen.CustomMsg %></td>
	</tr>
<% End If %>
</table>
</div>
</td></tr></table>
<input type="hidden" name="x_WebsiteInfoID" id="x_WebsiteInfoID" value="<%= ew_HtmlEncode(WebsiteInfo.WebsiteInfoID.CurrentValue) %>" />
<p />
<input type="submit" name="btnAction" id="btnAction" value="<%= ew_BtnCaption(Language.Phrase("EditBtn")) %>" />
</form>
<% WebsiteInfo_edit.ShowPageFooter() %>
<script language="JavaScript" type="text/javascript">
<!--
// Write your table-specific startup script here
// document.write("page loaded");
//-->
</script>
</asp:Content>
