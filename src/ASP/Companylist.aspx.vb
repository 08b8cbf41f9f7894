Option Explicit On

Imports System
Imports AspNetMaker9_Travel_System_Centralized

Namespace ASP
''' <summary>
''' Page class for the "~/Admin/Companylist.aspx" list screen. It writes the whole Content area of
''' the master page through one render delegate, reading its data and paging state from the Company
''' and Company_list objects.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class Companylist

	Inherits global.Companylist

	''' <summary>
	''' Shared across all instances and set only after the first constructor run. Later instances
	''' then reuse the string resource and dependency list instead of reading them again.
	''' </summary>
	Private Shared __initialized As Boolean

	''' <summary>
	''' Pointer returned by ReadStringResource. FrameworkInitialize hands it to
	''' SetStringResourcePointer, and each WriteUTF8ResourceString call in __RenderContent copies a
	''' byte range out of it.
	''' </summary>
	Private Shared __stringResource As Object

	''' <summary>
	''' Wrapped form of the six paths listed in the constructor. Each instance registers it in
	''' FrameworkInitialize, so a change to the page, menu control, master page or their code files
	''' marks this page as out of date.
	''' </summary>
	Private Shared __fileDependencies As Object

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		' Set on every instance, outside the one-time block, so each page object reports its own
		' virtual path.
		Me.AppRelativeVirtualPath = "~/Admin/Companylist.aspx"
		' The resource and dependency reads run only while the shared flag is still False. They
		' are stored in shared fields so that later instances skip this block.
		If Not __initialized Then
			__stringResource = Me.ReadStringResource()
			' VB array bounds are inclusive, so dependencies(5) has six slots, 0 through 5, and
			' each one is filled below.
			Dim dependencies(5) As String
			dependencies(0) = "~/Admin/Companylist.aspx"
			dependencies(1) = "~/Admin/ewmenu.ascx"
			dependencies(2) = "~/Admin/ewmenu.ascx.vb"
			dependencies(3) = "~/Admin/masterpage.master"
			dependencies(4) = "~/Admin/masterpage.master.vb"
			dependencies(5) = "~/Admin/Companylist.aspx.vb"
			__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
			__initialized = True
		End If
		' ScriptTimeout is measured in seconds. Because it is set in the constructor, it applies
		' to every request served by a new instance of this page.
		Server.ScriptTimeout = 30000000

	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
		' The placeholder gets no child controls. Instead it calls __RenderContent when it
		' renders, so all markup is written imperatively onto the same HtmlTextWriter.
		__ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__RenderContent))
	End Sub

	''' <summary>
	''' Writes the page top to bottom: client script blocks, the title with export options, the
	''' search panel, the upper pager and add links, the data grid, the lower pager, a client script
	''' and the footer. It opens the recordset itself and closes it before the lower pager. Paging
	''' values (StartRec, DisplayRecs, StopRec, RecCnt) are shared with the Pager object and the row
	''' loop.
	''' </summary>
	Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
		__w.Write(vbCrLf)
		' Script and validation setup is only emitted for the normal screen. When Company.Export
		' holds an export type such as "print", these blocks are left out.
		If ew_Empty(Company.Export) Then
			' The resource ranges used in this method are contiguous: 16214 plus 984 gives 17198,
			' the start of the next block. That block runs to 17616, the next to 17874, and the
			' last ends at 18333.
			Me.WriteUTF8ResourceString(__w, 16214, 984, True)
			' Emitted between the two resource blocks so the client-side list object has
			' ValidateRequired set to true.
			__w.Write(vbCrLf & "Company_list.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
			Me.WriteUTF8ResourceString(__w, 17198, 418, True)
		End If
		If Not ew_Empty(Company.Export) AndAlso Company.Export = "print" Then
		End If
		' Loaded once here and read forward-only by the skip loop and the row loop further down.
		' It is closed and disposed after the grid is written.
		Company_list.Recordset = Company_list.LoadRecordset()
		' StartRec is reset to 1 before any adjustment, so a stale value from an earlier request
		' cannot leak into the pager.
		Company_list.StartRec = 1
		' A non-positive page size means "all rows on one page". For example, DisplayRecs 0 with
		' TotalRecs 37 becomes 37, so StopRec later also works out to 37.
		If Company_list.DisplayRecs <= 0 Then Company_list.DisplayRecs = Company_list.TotalRecs
		' SetUpStartRec is skipped only when ExportAll is set and an export type is present. In
		' that case StartRec stays 1, so an export covers every record from the first one.
		If Not Company.ExportAll OrElse Not ew_NotEmpty(Company.Export) Then Company_list.SetUpStartRec()
		__w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
		__w.Write(Language.Phrase("TblTypeTABLE"))
		__w.Write(Company.TableCaption)
		__w.Write(vbCrLf & "&nbsp;&nbsp;")
		Company_list.ExportOptions.Render("body")
		__w.Write(vbCrLf & "</p>" & vbCrLf)
		' The search panel needs search permission, no export and no pending action. Because of
		' the action check, it is not shown while a grid add or edit is in progress.
		If Security.CanSearch Then
			If Company.Export = "" AndAlso Company.CurrentAction = "" Then
				' The toggle link and its image id are tied to the client-side Company_list object
				' by name.
				__w.Write(vbCrLf & "<a href=""javascript:ew_ToggleSearchPanel(Company_list);"" style=""text-decoration: none;""><img id=""Company_list_SearchImage"" src=""aspximages/collapse.gif"" alt="""" width=""9"" height=""9"" border=""0""></a><span class=""aspnetmaker"">&nbsp;")
				__w.Write(Language.Phrase("Search"))
				' Third contiguous resource block, 17616 to 17874, written right after the
				' localized "Search" label.
				Me.WriteUTF8ResourceString(__w, 17616, 258, True)
				' Stored search values are reloaded only when no search error is pending. After an
				' error, the field values already in place are rendered unchanged.
				If gsSearchError = "" Then Company_list.LoadAdvancedSearch()
				' The row type is set and the attributes are cleared before RenderRow. The select
				' lists below read the EditValue and EditAttributes that this render prepares, so
				' these three calls must come first.
				Company.RowType = 4
				Company.ResetAttrs()
				Company_list.RenderRow()
				__w.Write(vbCrLf & "<div id=""xsr_1"" class=""ewCssTableRow"">" & vbCrLf & vbTab & "<span id=""xsc_CountryID"" class=""ewCssTableCell"">" & vbCrLf & vbTab & vbTab & "<span class=""ewSearchCaption"">")
				__w.Write(Company.CountryID.FldCaption)
				__w.Write("</span>" & vbCrLf & vbTab & vbTab & "<span class=""ewSearchOprCell"">")
				__w.Write(Language.Phrase("="))
				' The search operator for the country field is fixed to "=" and posted as the
				' hidden z_CountryID field. No operator choice is offered.
				__w.Write("<input type=""hidden"" name=""z_CountryID"" id=""z_CountryID"" value=""="" /></span>" & vbCrLf & vbTab & vbTab & "<span class=""ewSearchField"">" & vbCrLf)
				' Assigned before EditAttributes is written on the next lines, so the onchange
				' handler ends up inside the select tag. It asks the client to refresh x_CityID
				' from the chosen x_CountryID.
				Company.CountryID.EditAttrs("onchange") = "ew_UpdateOpt('x_CityID','x_CountryID',true);"
				__w.Write(vbCrLf & "<select id=""x_CountryID"" name=""x_CountryID""")
				__w.Write(Company.CountryID.EditAttributes)
				__w.Write(">" & vbCrLf)
				' Reset before each select list and cleared when an option matches the current
				' search value.
				emptywrk = True
				' EditValue is expected to be an ArrayList of OrderedDictionary rows, where entry
				' 0 is the option value and entry 1 is the display text. Any other type leaves the
				' select with no options.
				If ew_IsArrayList(Company.CountryID.EditValue) Then
					alwrk = CType(Company.CountryID.EditValue, System.Collections.ArrayList)
					For countryIndex As Integer = 0 To alwrk.Count - 1
						odwrk = CType(alwrk(countryIndex), System.Collections.Specialized.OrderedDictionary)
						' Every row whose value matches AdvancedSearch.SearchValue (compared by
						' ew_SameStr) is marked selected. With no match, no option carries the
						' attribute.
						If ew_SameStr(odwrk(0), Company.CountryID.AdvancedSearch.SearchValue) Then
							selwrk = " selected=""selected"""
							emptywrk = False
						Else
							selwrk = ""
						End If
						__w.Write(vbCrLf & "<option value=""")
						__w.Write(ew_HtmlEncode(odwrk(0)))
						__w.Write("""")
						__w.Write(selwrk)
						__w.Write(">" & vbCrLf)
						__w.Write(odwrk(1))
						__w.Write(vbCrLf & "</option>" & vbCrLf)
					Next
				End If
				__w.Write(vbCrLf & "</select>" & vbCrLf)
				' Lookup query for the country list: only countries joined to Agents, with
				' active-website countries first, then by name. The three empty Disp columns pad
				' the result to five columns.
				sSqlWrk = "SELECT dbo.Country.CountryID, dbo.Country.Name_Unused, '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld] FROM dbo.Country INNER JOIN dbo.Agents ON dbo.Agents.CountryID = dbo.Country.CountryID"
				sWhereWrk = ""
				' The WHERE clause is added only when a filter exists. Here sWhereWrk is empty, so
				' the query goes straight to ORDER BY.
				If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
				sSqlWrk &= " ORDER BY dbo.Country.IsActiveWebsite DESC, dbo.Country.Name_Unused"
				' The finished SQL text is passed through cTEA.Encrypt, and the result is written
				' into the hidden s_x_CountryID field below.
				sSqlWrk = cTEA.Encrypt(sSqlWrk, "YOUR_TEA_KEY")
				__w.Write(vbCrLf & "<input type=""hidden"" name=""s_x_CountryID"" id=""s_x_CountryID"" value=""")
				__w.Write(sSqlWrk)
				' The country lookup's lft field is written empty. The city lookup's lft field
				' further down is written as "1".
				__w.Write(""">" & vbCrLf & "<input type=""hidden"" name=""lft_x_CountryID"" id=""lft_x_CountryID"" value="""">" & vbCrLf & "</span>" & vbCrLf & vbTab & vbTab & "</span>" & vbCrLf & "</div>" & vbCrLf & "<div id=""xsr_2"" class=""ewCssTableRow"">" & vbCrLf & vbTab & "<span id=""xsc_CityID"" class=""ewCssTableCell"">" & vbCrLf & vbTab & vbTab & "<span class=""ewSearchCaption"">")
				__w.Write(Company.CityID.FldCaption)
				__w.Write("</span>" & vbCrLf & vbTab & vbTab & "<span class=""ewSearchOprCell"">")
				__w.Write(Language.Phrase("="))
				' The city select gets no onchange handler here. Only the country select drives
				' updates.
				__w.Write("<input type=""hidden"" name=""z_CityID"" id=""z_CityID"" value=""="" /></span>" & vbCrLf & vbTab & vbTab & "<span class=""ewSearchField"">" & vbCrLf & "<select id=""x_CityID"" name=""x_CityID""")
				__w.Write(Company.CityID.EditAttributes)
				__w.Write(">" & vbCrLf)
				emptywrk = True
				If ew_IsArrayList(Company.CityID.EditValue) Then
					alwrk = CType(Company.CityID.EditValue, System.Collections.ArrayList)
					For cityIndex As Integer = 0 To alwrk.Count - 1
						odwrk = CType(alwrk(cityIndex), System.Collections.Specialized.OrderedDictionary)
						If ew_SameStr(odwrk(0), Company.CityID.AdvancedSearch.SearchValue) Then
							selwrk = " selected=""selected"""
							emptywrk = False
						Else
							selwrk = ""
						End If
						__w.Write(vbCrLf & "<option value=""")
						__w.Write(ew_HtmlEncode(odwrk(0)))
						__w.Write("""")
						__w.Write(selwrk)
						__w.Write(">" & vbCrLf)
						__w.Write(odwrk(1))
						__w.Write(vbCrLf & "</option>" & vbCrLf)
					Next
				End If
				__w.Write(vbCrLf & "</select>" & vbCrLf)
				sSqlWrk = "SELECT [CityID], [Name_Unused], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld] FROM [dbo].[City]"
				' The {filter_value} token stays literal in the SQL text. Nothing in this method
				' replaces it before encryption.
				sWhereWrk = "[CountryID] IN ({filter_value})"
				If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
				sSqlWrk &= " ORDER BY [Name_Unused] Asc"
				sSqlWrk = cTEA.Encrypt(sSqlWrk, "YOUR_TEA_KEY")
				__w.Write(vbCrLf & "<input type=""hidden"" name=""s_x_CityID"" id=""s_x_CityID"" value=""")
				__w.Write(sSqlWrk)
				__w.Write(""">" & vbCrLf & "<input type=""hidden"" name=""lft_x_CityID"" id=""lft_x_CityID"" value=""1"">" & vbCrLf & "</span>" & vbCrLf & vbTab & vbTab & "</span>" & vbCrLf & "</div>" & vbCrLf & "<div id=""xsr_3"" class=""ewCssTableRow"">" & vbCrLf & vbTab & vbTab & vbTab & "<input type=""Submit"" name=""Submit"" id=""Submit"" value=""")
				__w.Write(ew_BtnCaption(Language.Phrase("QuickSearchBtn")))
				__w.Write(""" />&nbsp;" & vbCrLf & vbTab & vbTab & vbTab & "<a href=""")
				' PageUrl is concatenated directly with "cmd=reset". The reset link is therefore
				' well formed only when PageUrl already ends with a query separator. The pager's
				' "start=" links follow the same rule.
				__w.Write(Company_list.PageUrl)
				__w.Write("cmd=reset"">")
				__w.Write(Language.Phrase("ShowAll"))
				__w.Write("</a>&nbsp;" & vbCrLf & vbTab & vbTab & vbTab)
				' The highlight toggle appears only when a search filter is active and found at
				' least one record. It passes Company.HighlightName to the client script.
				If Company_list.SearchWhere <> "" AndAlso Company_list.TotalRecs > 0 Then
					__w.Write(vbCrLf & vbTab & vbTab & vbTab & "<a href=""javascript:void(0);"" onclick=""ew_ToggleHighlight(Company_list, this, '")
					__w.Write(Company.HighlightName)
					__w.Write("');"">")
					__w.Write(Language.Phrase("HideHighlight"))
					__w.Write("</a>" & vbCrLf & vbTab & vbTab & vbTab)
				End If
				__w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf & "</div>" & vbCrLf)
			End If
		End If
		' Page header and any pending message are emitted before the grid, whether or not an
		' export is running.
		Company_list.ShowPageHeader()
		Company_list.ShowMessage()
		__w.Write(vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf)
		' The upper panel, with its pager and add links, exists only for the normal screen.
		' Exports get the bare table.
		If ew_Empty(Company.Export) Then
			__w.Write(vbCrLf & "<div class=""ewGridUpperPanel"">" & vbCrLf)
			' The pager is hidden during "gridadd" and "gridedit", so paging cannot leave a grid
			' that is being edited.
			If Company.CurrentAction <> "gridadd" AndAlso Company.CurrentAction <> "gridedit" Then
				__w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
				' Created lazily and kept on Company_list, so the lower panel reuses the same
				' instance. It is built from StartRec, DisplayRecs and TotalRecs, so those must be
				' final by this point.
				If Company_list.Pager Is Nothing Then Company_list.Pager = New cPrevNextPager(Company_list.StartRec, Company_list.DisplayRecs, Company_list.TotalRecs)
				' With records, the full navigation is drawn. Otherwise one of three messages is
				' chosen: "EnterSearchCriteria" when SearchWhere is "0=101", "NoRecord" for any
				' other filter, or "NoPermission" without list rights.
				If Company_list.Pager.RecordCount > 0 Then
					__w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
					__w.Write(Language.Phrase("Page"))
					__w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
					' Each of the four pager buttons becomes a link carrying that button's Start
					' offset when it is enabled. When disabled, it becomes the matching "disab"
					' image with no link.
					If Company_list.Pager.FirstButton.Enabled Then
						__w.Write(vbCrLf & vbTab & "<td><a href=""")
						__w.Write(Company_list.PageUrl)
						__w.Write("start=")
						__w.Write(Company_list.Pager.FirstButton.Start)
						__w.Write("""><img src=""aspximages/first.gif"" alt=""")
						__w.Write(Language.Phrase("PagerFirst"))
						__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
					Else
						__w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
						__w.Write(Language.Phrase("PagerFirst"))
						__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
					End If
					__w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
					If Company_list.Pager.PrevButton.Enabled Then
						__w.Write(vbCrLf & vbTab & "<td><a href=""")
						__w.Write(Company_list.PageUrl)
						__w.Write("start=")
						__w.Write(Company_list.Pager.PrevButton.Start)
						__w.Write("""><img src=""aspximages/prev.gif"" alt=""")
						__w.Write(Language.Phrase("PagerPrevious"))
						__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
					Else
						__w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
						__w.Write(Language.Phrase("PagerPrevious"))
						__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
					End If
					' The current page is shown in an editable text box named "pageno".
					__w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
					__w.Write("pageno")
					__w.Write(""" id=""")
					__w.Write("pageno")
					__w.Write(""" value=""")
					__w.Write(Company_list.Pager.CurrentPage)
					__w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
					If Company_list.Pager.NextButton.Enabled Then
						__w.Write(vbCrLf & vbTab & "<td><a href=""")
						__w.Write(Company_list.PageUrl)
						__w.Write("start=")
						__w.Write(Company_list.Pager.NextButton.Start)
						__w.Write("""><img src=""aspximages/next.gif"" alt=""")
						__w.Write(Language.Phrase("PagerNext"))
						__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
					Else
						__w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
						__w.Write(Language.Phrase("PagerNext"))
						__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
					End If
					__w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
					If Company_list.Pager.LastButton.Enabled Then
						__w.Write(vbCrLf & vbTab & "<td><a href=""")
						__w.Write(Company_list.PageUrl)
						__w.Write("start=")
						__w.Write(Company_list.Pager.LastButton.Start)
						__w.Write("""><img src=""aspximages/last.gif"" alt=""")
						__w.Write(Language.Phrase("PagerLast"))
						__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
					Else
						__w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
						__w.Write(Language.Phrase("PagerLast"))
						__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
					End If
					__w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
					__w.Write(Language.Phrase("Of"))
					__w.Write("&nbsp;")
					__w.Write(Company_list.Pager.PageCount)
					__w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
					__w.Write(Language.Phrase("Record"))
					__w.Write("&nbsp;")
					' FromIndex, ToIndex and RecordCount come from the pager, not from StartRec or
					' StopRec.
					__w.Write(Company_list.Pager.FromIndex)
					__w.Write("&nbsp;")
					__w.Write(Language.Phrase("To"))
					__w.Write("&nbsp;")
					__w.Write(Company_list.Pager.ToIndex)
					__w.Write("&nbsp;")
					__w.Write(Language.Phrase("Of"))
					__w.Write("&nbsp;")
					__w.Write(Company_list.Pager.RecordCount)
					__w.Write("</span>" & vbCrLf)
				Else
					If Security.CanList Then
						If Company_list.SearchWhere = "0=101" Then
							__w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
							__w.Write(Language.Phrase("EnterSearchCriteria"))
							__w.Write("</span>" & vbCrLf & vbTab)
						Else
							__w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
							__w.Write(Language.Phrase("NoRecord"))
							__w.Write("</span>" & vbCrLf & vbTab)
						End If
					Else
						__w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
						__w.Write(Language.Phrase("NoPermission"))
						__w.Write("</span>" & vbCrLf & vbTab)
					End If
				End If
				__w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
				' The page-size selector submits its own form on change and sends t=Company with
				' the choice. The option is pre-selected by matching DisplayRecs to 20, 50, 100 or
				' 1000. Any other size, such as 37 from the all-rows case, matches none of these,
				' so only "ALL" can be marked, and only when RecordsPerPage is -1.
				If Company_list.TotalRecs > 0 Then
					__w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
					__w.Write(Language.Phrase("RecordsPerPage"))
					__w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""Company"" />" & vbCrLf & "<select name=""")
					__w.Write("RecPerPage")
					__w.Write(""" id=""")
					__w.Write("RecPerPage")
					__w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
					If Company_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
					__w.Write(">20</option>" & vbCrLf & "<option value=""50""")
					If Company_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
					__w.Write(">50</option>" & vbCrLf & "<option value=""100""")
					If Company_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
					__w.Write(">100</option>" & vbCrLf & "<option value=""1000""")
					If Company_list.DisplayRecs = 1000 Then __w.Write(" selected=""selected""")
					__w.Write(">1000</option>" & vbCrLf & "<option value=""ALL""")
					If Company.RecordsPerPage = -1 Then __w.Write(" selected=""selected""")
					__w.Write(">")
					__w.Write(Language.Phrase("AllRecords"))
					__w.Write("</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
				End If
				__w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
			End If
			__w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
			' The plain add link needs CanAdd. The master/detail add link also needs
			' CompanyDictionary.DetailAdd and add rights on "CompanyDictionary". It appends
			' "?showdetail=CompanyDictionary" to Company.AddUrl.
			If Security.CanAdd Then
				__w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
				__w.Write(Company_list.AddUrl)
				__w.Write(""">")
				__w.Write(Language.Phrase("AddLink"))
				__w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
				If CompanyDictionary.DetailAdd AndAlso Security.AllowAdd("CompanyDictionary") Then
					__w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
					__w.Write(Company.AddUrl & "?showdetail=CompanyDictionary")
					__w.Write(""">")
					__w.Write(Language.Phrase("AddLink"))
					__w.Write("&nbsp;")
					__w.Write(Company.TableCaption)
					__w.Write("/")
					__w.Write(CompanyDictionary.TableCaption)
					__w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
				End If
			End If
			__w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
		End If
		' The posting form and grid panel are written even when there are no records. Only the
		' table inside depends on TotalRecs.
		__w.Write(vbCrLf & "<form name=""fCompanylist"" id=""fCompanylist"" class=""ewForm"" method=""post"">" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""Company"" />" & vbCrLf & "<div id=""gmp_Company"" class=""ewGridMiddlePanel"">" & vbCrLf)
		If Company_list.TotalRecs > 0 Then
			__w.Write(vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
			__w.Write(Company.TableCustomInnerHtml)
			__w.Write(vbCrLf & "<thead><!-- Table header -->" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf)
			' List options are rendered once for the header row. Their left and right parts frame
			' the data column headers, matching how each body row is framed.
			Company_list.RenderListOptions()
			Company_list.ListOptions.Render("header", "left")
			' Each column header is written only when its field is Visible. With an empty SortUrl
			' it is a plain caption. Otherwise it is a clickable header that calls ew_Sort,
			' showing an up or down arrow for "ASC" or "DESC" and no arrow for any other Sort
			' value. The six columns must keep the same order as the body cells.
			If Company.Name_Unused.Visible Then
				If Company.SortUrl(Company.Name_Unused) = "" Then
					__w.Write(vbCrLf & vbTab & vbTab & "<td>")
					__w.Write(Company.Name_Unused.FldCaption)
					__w.Write("</td>" & vbCrLf & vbTab)
				Else
					__w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
					__w.Write(Company.SortUrl(Company.Name_Unused))
					__w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
					__w.Write(Company.Name_Unused.FldCaption)
					__w.Write("</td><td style=""width: 10px;"">")
					If Company.Name_Unused.Sort = "ASC" Then
						__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
					ElseIf Company.Name_Unused.Sort = "DESC" Then
						__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
					End If
					__w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
				End If
			End If
			If Company.CompanyCode.Visible Then
				If Company.SortUrl(Company.CompanyCode) = "" Then
					__w.Write(vbCrLf & vbTab & vbTab & "<td>")
					__w.Write(Company.CompanyCode.FldCaption)
					__w.Write("</td>" & vbCrLf & vbTab)
				Else
					__w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
					__w.Write(Company.SortUrl(Company.CompanyCode))
					__w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
					__w.Write(Company.CompanyCode.FldCaption)
					__w.Write("</td><td style=""width: 10px;"">")
					If Company.CompanyCode.Sort = "ASC" Then
						__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
					ElseIf Company.CompanyCode.Sort = "DESC" Then
						__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
					End If
					__w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
				End If
			End If
			If Company.CountryID.Visible Then
				If Company.SortUrl(Company.CountryID) = "" Then
					__w.Write(vbCrLf & vbTab & vbTab & "<td>")
					__w.Write(Company.CountryID.FldCaption)
					__w.Write("</td>" & vbCrLf & vbTab)
				Else
					__w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
					__w.Write(Company.SortUrl(Company.CountryID))
					__w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
					__w.Write(Company.CountryID.FldCaption)
					__w.Write("</td><td style=""width: 10px;"">")
					If Company.CountryID.Sort = "ASC" Then
						__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
					ElseIf Company.CountryID.Sort = "DESC" Then
						__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
					End If
					__w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
				End If
			End If
			If Company.CityID.Visible Then
				If Company.SortUrl(Company.CityID) = "" Then
					__w.Write(vbCrLf & vbTab & vbTab & "<td>")
					__w.Write(Company.CityID.FldCaption)
					__w.Write("</td>" & vbCrLf & vbTab)
				Else
					__w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
					__w.Write(Company.SortUrl(Company.CityID))
					__w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
					__w.Write(Company.CityID.FldCaption)
					__w.Write("</td><td style=""width: 10px;"">")
					If Company.CityID.Sort = "ASC" Then
						__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
					ElseIf Company.CityID.Sort = "DESC" Then
						__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
					End If
					__w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
				End If
			End If
			If Company.HotLine.Visible Then
				If Company.SortUrl(Company.HotLine) = "" Then
					__w.Write(vbCrLf & vbTab & vbTab & "<td>")
					__w.Write(Company.HotLine.FldCaption)
					__w.Write("</td>" & vbCrLf & vbTab)
				Else
					__w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
					__w.Write(Company.SortUrl(Company.HotLine))
					__w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
					__w.Write(Company.HotLine.FldCaption)
					__w.Write("</td><td style=""width: 10px;"">")
					If Company.HotLine.Sort = "ASC" Then
						__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
					ElseIf Company.HotLine.Sort = "DESC" Then
						__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
					End If
					__w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
				End If
			End If
			If Company.Phone.Visible Then
				If Company.SortUrl(Company.Phone) = "" Then
					__w.Write(vbCrLf & vbTab & vbTab & "<td>")
					__w.Write(Company.Phone.FldCaption)
					__w.Write("</td>" & vbCrLf & vbTab)
				Else
					__w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
					__w.Write(Company.SortUrl(Company.Phone))
					__w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
					__w.Write(Company.Phone.FldCaption)
					__w.Write("</td><td style=""width: 10px;"">")
					If Company.Phone.Sort = "ASC" Then
						__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
					ElseIf Company.Phone.Sort = "DESC" Then
						__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
					End If
					__w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
				End If
			End If
			Company_list.ListOptions.Render("header", "right")
			__w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf)
			' StopRec is the last record number to render. For example, StartRec 21 with
			' DisplayRecs 20 gives 40. TotalRecs 45 is greater than 40, so StopRec is 40.
			' TotalRecs 35 is not, so StopRec is 35. Exporting all sets it to TotalRecs.
			If Company.ExportAll AndAlso ew_NotEmpty(Company.Export) Then
				Company_list.StopRec = Company_list.TotalRecs
			Else
				If Company_list.TotalRecs > Company_list.StartRec + Company_list.DisplayRecs - 1 Then
					Company_list.StopRec = Company_list.StartRec + Company_list.DisplayRecs - 1
				Else
					Company_list.StopRec = Company_list.TotalRecs
				End If
			End If
			' Moves the forward-only reader past the rows before StartRec, counting each
			' successful read in RecCnt. StartRec 21 means 20 reads. RecCnt grows from the value
			' it holds on entry and is not reset here.
			If Company_list.Recordset IsNot Nothing AndAlso Company_list.Recordset.HasRows Then
				For skipIndex As Integer = 1 To Company_list.StartRec - 1
					If Company_list.Recordset.Read() Then
						Company_list.RecCnt += 1
					End If
				Next
			ElseIf Not Company.AllowAddDeleteRow AndAlso Company_list.StopRec = 0 Then
				Company_list.StopRec = Company.GridAddRowCount
			End If
			' This render with row type 6 happens once, before any data row is loaded.
			Company.RowType = 6
			Company.ResetAttrs()
			Company_list.RenderRow()
			' RowCnt counts only the rows actually written. It numbers the per-row anchors, for
			' example "_row_3" for the third row on the page.
			Company_list.RowCnt = 0
			Dim isEof As Boolean = False
			While Company_list.RecCnt < Company_list.StopRec
				' Reads the next record except during "gridadd". Once Read returns False, isEof
				' stays True and no further reads occur, but RecCnt still advances until it
				' reaches StopRec.
				If Company.CurrentAction <> "gridadd" AndAlso Not isEof Then isEof = Not Company_list.Recordset.Read()
				Company_list.RecCnt += 1
				' After a full skip, RecCnt is already StartRec - 1, so the first pass renders. If
				' the skip loop read fewer rows than requested, the early passes consume rows
				' without rendering them until RecCnt reaches StartRec.
				If Company_list.RecCnt >= Company_list.StartRec Then
					Company_list.RowCnt += 1
					' KeyCount is refreshed from RowIndex for each rendered row.
					Company_list.KeyCount = ew_ConvertToInt(Company_list.RowIndex)
					' Attributes and CSS class are cleared first, so nothing from the previous row
					' carries over.
					Company.ResetAttrs()
					Company.CssClass = ""
					If Company.CurrentAction = "gridadd" Then
					Else
						' Copies the current record's values into the Company fields before the
						' row is rendered.
						Company_list.LoadRowValues(Company_list.Recordset)
					End If
					Company.RowType = 1
					' The mouse and click handlers are set after ResetAttrs and before RenderRow,
					' so RowAttributes written below includes them.
					ew_SetAttr(Company.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
					Company_list.RenderRow()
					' List options are rebuilt per row, so their links refer to the record just
					' loaded.
					Company_list.RenderListOptions()
					__w.Write(vbCrLf & vbTab & "<tr")
					__w.Write(Company.RowAttributes)
					__w.Write(">" & vbCrLf)
					Company_list.ListOptions.Render("body", "left")
					' The name and code cells are wrapped in a link when the field has
					' LinkAttributes, and written as plain ListViewValue otherwise. The name cell
					' also carries an anchor named from PageObjName and RowCnt.
					If Company.Name_Unused.Visible Then
						__w.Write(vbCrLf & vbTab & vbTab & "<td")
						__w.Write(Company.Name_Unused.CellAttributes)
						__w.Write(">" & vbCrLf & "<div")
						__w.Write(Company.Name_Unused.ViewAttributes)
						__w.Write(">" & vbCrLf)
						If ew_NotEmpty(Company.Name_Unused.LinkAttributes) Then
							__w.Write(vbCrLf & "<a")
							__w.Write(Company.Name_Unused.LinkAttributes)
							__w.Write(">")
							__w.Write(Company.Name_Unused.ListViewValue)
							__w.Write("</a>" & vbCrLf)
						Else
							__w.Write(Company.Name_Unused.ListViewValue)
							__w.Write(vbCrLf)
						End If
						__w.Write(vbCrLf & "</div>" & vbCrLf & "<a name=""")
						__w.Write(Company_list.PageObjName & "_row_" & Company_list.RowCnt)
						__w.Write(""" id=""")
						__w.Write(Company_list.PageObjName & "_row_" & Company_list.RowCnt)
						__w.Write("""></a></td>" & vbCrLf & vbTab)
					End If
					If Company.CompanyCode.Visible Then
						__w.Write(vbCrLf & vbTab & vbTab & "<td")
						__w.Write(Company.CompanyCode.CellAttributes)
						__w.Write(">" & vbCrLf & "<div")
						__w.Write(Company.CompanyCode.ViewAttributes)
						__w.Write(">" & vbCrLf)
						If ew_NotEmpty(Company.CompanyCode.LinkAttributes) Then
							__w.Write(vbCrLf & "<a")
							__w.Write(Company.CompanyCode.LinkAttributes)
							__w.Write(">")
							__w.Write(Company.CompanyCode.ListViewValue)
							__w.Write("</a>" & vbCrLf)
						Else
							__w.Write(Company.CompanyCode.ListViewValue)
							__w.Write(vbCrLf)
						End If
						__w.Write(vbCrLf & "</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
					End If
					' The country, city, hot line and phone cells write ListViewValue directly,
					' with no link handling.
					If Company.CountryID.Visible Then
						__w.Write(vbCrLf & vbTab & vbTab & "<td")
						__w.Write(Company.CountryID.CellAttributes)
						__w.Write(">" & vbCrLf & "<div")
						__w.Write(Company.CountryID.ViewAttributes)
						__w.Write(">")
						__w.Write(Company.CountryID.ListViewValue)
						__w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
					End If
					If Company.CityID.Visible Then
						__w.Write(vbCrLf & vbTab & vbTab & "<td")
						__w.Write(Company.CityID.CellAttributes)
						__w.Write(">" & vbCrLf & "<div")
						__w.Write(Company.CityID.ViewAttributes)
						__w.Write(">")
						__w.Write(Company.CityID.ListViewValue)
						__w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
					End If
					If Company.HotLine.Visible Then
						__w.Write(vbCrLf & vbTab & vbTab & "<td")
						__w.Write(Company.HotLine.CellAttributes)
						__w.Write(">" & vbCrLf & "<div")
						__w.Write(Company.HotLine.ViewAttributes)
						__w.Write(">")
						__w.Write(Company.HotLine.ListViewValue)
						__w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
					End If
					If Company.Phone.Visible Then
						__w.Write(vbCrLf & vbTab & vbTab & "<td")
						__w.Write(Company.Phone.CellAttributes)
						__w.Write(">" & vbCrLf & "<div")
						__w.Write(Company.Phone.ViewAttributes)
						__w.Write(">")
						__w.Write(Company.Phone.ListViewValue)
						__w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
					End If
					Company_list.ListOptions.Render("body", "right")
					__w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
				End If
			End While
			__w.Write(vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf)
		End If
		__w.Write(vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf)
		' The recordset is released once the grid is written. The lower pager below needs only the
		' Pager counts.
		If Company_list.Recordset IsNot Nothing Then
			Company_list.Recordset.Close()
			Company_list.Recordset.Dispose()
		End If
		' The lower panel mirrors the upper one, but only when there are records and no export.
		' Its Pager check reuses the instance built for the upper panel.
		If Company_list.TotalRecs > 0 Then
			If ew_Empty(Company.Export) Then
				__w.Write(vbCrLf & "<div class=""ewGridLowerPanel"">" & vbCrLf)
				If Company.CurrentAction <> "gridadd" AndAlso Company.CurrentAction <> "gridedit" Then
					__w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
					If Company_list.Pager Is Nothing Then Company_list.Pager = New cPrevNextPager(Company_list.StartRec, Company_list.DisplayRecs, Company_list.TotalRecs)
					If Company_list.Pager.RecordCount > 0 Then
						__w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
						__w.Write(Language.Phrase("Page"))
						__w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
						If Company_list.Pager.FirstButton.Enabled Then
							__w.Write(vbCrLf & vbTab & "<td><a href=""")
							__w.Write(Company_list.PageUrl)
							__w.Write("start=")
							__w.Write(Company_list.Pager.FirstButton.Start)
							__w.Write("""><img src=""aspximages/first.gif"" alt=""")
							__w.Write(Language.Phrase("PagerFirst"))
							__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
						Else
							__w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
							__w.Write(Language.Phrase("PagerFirst"))
							__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
						End If
						__w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
						If Company_list.Pager.PrevButton.Enabled Then
							__w.Write(vbCrLf & vbTab & "<td><a href=""")
							__w.Write(Company_list.PageUrl)
							__w.Write("start=")
							__w.Write(Company_list.Pager.PrevButton.Start)
							__w.Write("""><img src=""aspximages/prev.gif"" alt=""")
							__w.Write(Language.Phrase("PagerPrevious"))
							__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
						Else
							__w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
							__w.Write(Language.Phrase("PagerPrevious"))
							__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
						End If
						__w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
						__w.Write("pageno")
						__w.Write(""" id=""")
						__w.Write("pageno")
						__w.Write(""" value=""")
						__w.Write(Company_list.Pager.CurrentPage)
						__w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
						If Company_list.Pager.NextButton.Enabled Then
							__w.Write(vbCrLf & vbTab & "<td><a href=""")
							__w.Write(Company_list.PageUrl)
							__w.Write("start=")
							__w.Write(Company_list.Pager.NextButton.Start)
							__w.Write("""><img src=""aspximages/next.gif"" alt=""")
							__w.Write(Language.Phrase("PagerNext"))
							__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
						Else
							__w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
							__w.Write(Language.Phrase("PagerNext"))
							__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
						End If
						__w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
						If Company_list.Pager.LastButton.Enabled Then
							__w.Write(vbCrLf & vbTab & "<td><a href=""")
							__w.Write(Company_list.PageUrl)
							__w.Write("start=")
							__w.Write(Company_list.Pager.LastButton.Start)
							__w.Write("""><img src=""aspximages/last.gif"" alt=""")
							__w.Write(Language.Phrase("PagerLast"))
							__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
						Else
							__w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
							__w.Write(Language.Phrase("PagerLast"))
							__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
						End If
						__w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
						__w.Write(Language.Phrase("Of"))
						__w.Write("&nbsp;")
						__w.Write(Company_list.Pager.PageCount)
						__w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
						__w.Write(Language.Phrase("Record"))
						__w.Write("&nbsp;")
						__w.Write(Company_list.Pager.FromIndex)
						__w.Write("&nbsp;")
						__w.Write(Language.Phrase("To"))
						__w.Write("&nbsp;")
						__w.Write(Company_list.Pager.ToIndex)
						__w.Write("&nbsp;")
						__w.Write(Language.Phrase("Of"))
						__w.Write("&nbsp;")
						__w.Write(Company_list.Pager.RecordCount)
						__w.Write("</span>" & vbCrLf)
					Else
						If Security.CanList Then
							If Company_list.SearchWhere = "0=101" Then
								__w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
								__w.Write(Language.Phrase("EnterSearchCriteria"))
								__w.Write("</span>" & vbCrLf & vbTab)
							Else
								__w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
								__w.Write(Language.Phrase("NoRecord"))
								__w.Write("</span>" & vbCrLf & vbTab)
							End If
						Else
							__w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
							__w.Write(Language.Phrase("NoPermission"))
							__w.Write("</span>" & vbCrLf & vbTab)
						End If
					End If
					__w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
					If Company_list.TotalRecs > 0 Then
						__w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
						__w.Write(Language.Phrase("RecordsPerPage"))
						__w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""Company"" />" & vbCrLf & "<select name=""")
						__w.Write("RecPerPage")
						__w.Write(""" id=""")
						__w.Write("RecPerPage")
						__w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
						If Company_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
						__w.Write(">20</option>" & vbCrLf & "<option value=""50""")
						If Company_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
						__w.Write(">50</option>" & vbCrLf & "<option value=""100""")
						If Company_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
						__w.Write(">100</option>" & vbCrLf & "<option value=""1000""")
						If Company_list.DisplayRecs = 1000 Then __w.Write(" selected=""selected""")
						__w.Write(">1000</option>" & vbCrLf & "<option value=""ALL""")
						If Company.RecordsPerPage = -1 Then __w.Write(" selected=""selected""")
						__w.Write(">")
						__w.Write(Language.Phrase("AllRecords"))
						__w.Write("</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
					End If
					__w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
				End If
				__w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
				If Security.CanAdd Then
					__w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
					__w.Write(Company_list.AddUrl)
					__w.Write(""">")
					__w.Write(Language.Phrase("AddLink"))
					__w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
					If CompanyDictionary.DetailAdd AndAlso Security.AllowAdd("CompanyDictionary") Then
						__w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
						__w.Write(Company.AddUrl & "?showdetail=CompanyDictionary")
						__w.Write(""">")
						__w.Write(Language.Phrase("AddLink"))
						__w.Write("&nbsp;")
						__w.Write(Company.TableCaption)
						__w.Write("/")
						__w.Write(CompanyDictionary.TableCaption)
						__w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
					End If
				End If
				__w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
			End If
		End If
		__w.Write(vbCrLf & "</td></tr></table>" & vbCrLf)
		' Emitted only with no export and no current action. It asks the client to fill x_CityID
		' from x_CountryID and x_CountryID from itself, the selects written in the search panel.
		If Company.Export = "" AndAlso Company.CurrentAction = "" Then __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "ew_UpdateOpts([['x_CityID','x_CountryID',false],['x_CountryID','x_CountryID',false]]);" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
		Company_list.ShowPageFooter()
		' Last contiguous resource block, 17874 plus 459, ending at 18333. It is written only when
		' not exporting, like the first script blocks.
		If ew_Empty(Company.Export) Then Me.WriteUTF8ResourceString(__w, 17874, 459, True)
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Private Sub __BuildControlTree(ByVal __ctrl As Companylist)
		' Code page 65001 is UTF-8, which matches the UTF-8 resource writes used during rendering.
		__ctrl.CodePage = 65001
		' The content template added below fills the "Content" placeholder of this master page.
		__ctrl.MasterPageFile = "masterpage.master"
		' Culture is initialized before the content template is added, so localized phrases
		' resolve in the request's culture.
		Me.InitializeCulture()
		' The template builder calls __BuildControlContent, which attaches the render delegate.
		' All page content therefore comes from __RenderContent.
		Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent)))
		Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
		' A single line break is the only parsed child added to the page itself.
		__parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub FrameworkInitialize()
		' Order matters here. The base initialization runs first. Next, the resource pointer is
		' set, which the render code reads from. The control tree is built after that, and the
		' file dependencies are registered last.
		MyBase.FrameworkInitialize()
		Me.SetStringResourcePointer(__stringResource, 0)
		Me.__BuildControlTree(Me)
		Me.AddWrappedFileDependencies(__fileDependencies)
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Overrides Function GetTypeHashCode() As Integer
		Return -1031269164
	End Function

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
		' Request handling is left entirely to the base page.
		MyBase.ProcessRequest(context)
	End Sub

End Class
End Namespace
