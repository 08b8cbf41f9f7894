Partial Public Class Companylist
    Inherits AspNetMaker9_Travel_System_Centralized
    ''' <summary>
    ''' Created in Page_Load and disposed in Page_Unload; it stays Nothing if Page_Load fails before
    ''' the constructor runs, which is why Page_Unload checks it.
    ''' </summary>
    Public Company_list As cCompany_list

    ' Page load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' CurrentPage points at the new page object before Page_Init runs its security checks and
        ' events.
        Company_list = New cCompany_list(Me)
        CurrentPage = Company_list
        Company_list.Page_Init()
        ' Output is buffered, so Page_Terminate can clear what was already written before it
        ' redirects.
        Response.Buffer = True

        ew_Header(False)

        ' Page_Main only reads the query string for page size, reset, search and sort; it opens no
        ' records, which is left to LoadRecordset.
        Company_list.Page_Main()
    End Sub

    ' Page unload
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If Company_list IsNot Nothing Then
            Company_list.Dispose()
        End If
    End Sub

    ' Page class
    Public Class cCompany_list
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Records of the page; the recordset has a connection of its own, as the lookups of each
        ' row run while it is open
        Public Recordset As System.Data.SqlClient.SqlDataReader
        ''' <summary>
        ''' Number of records matching SearchWhere, set by the count in LoadRecordset.
        ''' </summary>
        Public TotalRecs As Integer = 0
        ''' <summary>
        ''' One-based number of the first record shown; SetUpStartRec snaps it to the first record
        ''' of its page.
        ''' </summary>
        Public StartRec As Integer = 1
        Public StopRec As Integer = 0
        ''' <summary>
        ''' Replaced in Page_Main by Company.RecordsPerPage; -1 stands for ALL, and SetUpStartRec
        ''' does nothing while this is 0 or less.
        ''' </summary>
        Public DisplayRecs As Integer = 20
        Public RecCnt As Integer = 0
        Public RowCnt As Integer = 0
        Public RowIndex As Integer = 0
        Public KeyCount As Integer = 0
        Public Pager As cPrevNextPager
        Public ListOptions As New cListOptions
        Public ExportOptions As New cListOptions With {.Tag = "span"}
        Public SearchWhere As String = ""
        ''' <summary>
        ''' Parameters of the search filter, keyed by each field's FldVar with integer values. The
        ''' same set goes to both the count and the select in LoadRecordset, so its names must match
        ''' the @ markers in SearchWhere.
        ''' </summary>
        Private SearchParams As New System.Collections.Specialized.OrderedDictionary

        ' Message
        Public Property Message() As String
            Get
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' The setter passes the kept text and v to ew_AddMessage and writes msg back, so a
                ' set adds to the message built so far rather than replacing it; reading leaves
                ' the session as it is, and only ShowMessage empties it.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        ' Failure Message
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        ' Success Message
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        ' Display message
        Sub ShowMessage()
            ' The three kinds are written in a fixed order: plain, success, failure. Each goes
            ' through Message_Showing first, which may rewrite or blank the text.
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ' The session is cleared only when something was written, so a message blanked by
                ' Message_Showing stays kept for a later page.
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If

            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If

            Dim sFailureMessage As String = FailureMessage
            Message_Showing(sFailureMessage, "failure")
            If ew_NotEmpty(sFailureMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sFailureMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Show Page Header
        Public PageHeader As String = ""

        Public ReadOnly Property PageUrl() As String
            Get
                ' The URL ends in ? or &, so callers append key=value directly. With no token, for
                ' example, the print link becomes the current page with ?export=print.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If Company.UseTokenInUrl Then sUrl &= "t=" & Company.TableVar & "&" ' add page token
                Return sUrl
            End Get
        End Property

        Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        ' Show Page Footer
        Public PageFooter As String = ""

        Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        ' Get page object
        Public ReadOnly Property AspNetPage() As Companylist
            Get
                ' m_ParentPage is the page given to the constructor; the cast throws if that page
                ' is not a Companylist.
                Return CType(m_ParentPage, Companylist)
            End Get
        End Property

        ' Company
        Public Property Company() As cCompany
            Get
                ' The table object is held by ParentPage, not here; the constructor creates one
                ' only when ParentPage has none, and Page_Terminate disposes it.
                Return ParentPage.Company
            End Get
            Set(ByVal v As cCompany)
                ParentPage.Company = v
            End Set
        End Property

        ' CompanyDictionary
        Public Property CompanyDictionary() As cCompanyDictionary
            Get
                Return ParentPage.CompanyDictionary
            End Get
            Set(ByVal v As cCompanyDictionary)
                ParentPage.CompanyDictionary = v
            End Set
        End Property

        ' Users
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        ' Add URL
        Public ReadOnly Property AddUrl() As String
            Get
                Return Company.AddUrl
            End Get
        End Property

        ' Constructor
        Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "list"
            m_PageObjName = "Company_list"  ' Page object name
            m_PageObjTypeName = "cCompany_list"

            ' Language object
            If Language Is Nothing Then
                Language = New cLanguage(Me)
            End If

            ' Table object (Company)
            If Company Is Nothing Then
                ' A table object made earlier in the request is reused, because a new one is
                ' created only when none exists.
                Company = New cCompany(Me)
            End If

            ' Table object (CompanyDictionary)
            If CompanyDictionary Is Nothing Then
                CompanyDictionary = New cCompanyDictionary(Me)
            End If

            ' Table object (Users)
            If Users Is Nothing Then
                Users = New cUsers(Me)
            End If

            ' Table name
            m_TableName = "Company"

            ' Table object (Company)
            m_Table = Company
            CurrentTable = Company

            ' Open connection
            If Conn Is Nothing Then
                ' A connection is made only when none exists; Page_Terminate disposes it.
                Conn = New cConnection
            End If
        End Sub

        ' Page_Init
        Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' A user who is not logged in gets one try at AutoLogin before being sent away.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                ' The URL is saved because login.aspx redirects to Security.LastUrl after a valid
                ' login, which brings the user back here.
                Security.SaveLastUrl()
                ' A one-argument Response.Redirect ends the response, so the rest of Page_Init
                ' does not run, unless Page_Redirecting empties the URL.
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            ' Loads the rights of the current user level for the Company table; CanList, CanSearch
            ' and CanEdit are read from Security later.
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()

            ' User ID
            Security.UserID_Loading()
            ' The ID is loaded only for a logged-in user, but the Loading and Loaded events run
            ' either way.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Export: only the print view
            If ew_Get("export") = "print" Then Company.Export = "print"

            ' Create form object
            objForm = New cFormObj

            ' List and export options
            ListOptions.Add("edit").OnLeft = True
            Dim printItem As cListOption = ExportOptions.Add("print")
            ' The print link shows only outside the print view, so the printed page carries no
            ' link to itself.
            printItem.Visible = Company.Export = ""
            printItem.Body = "<a href=""" & PageUrl & "export=print"">" & Language.Phrase("PrinterFriendly") & "</a>"

            ' Global page loading event
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()

        End Sub

        ' Dispose
        Public Sub Dispose() Implements IDisposable.Dispose
            ' With an empty URL, Page_Terminate cleans up without redirecting.
            Page_Terminate("")
        End Sub

        ' Page Unload event
        Public Sub Page_Terminate(ByVal url As String)
            Page_Unload()

            ' Global page unloaded event (in userfn*.vb)
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Dim sUrl As String = url
            ' Page_Redirecting may change the target through ByRef; an empty result means no
            ' redirect.
            Page_Redirecting(sUrl)

            ' Close Connection
            Conn.Dispose()

            ' Clean up database objects
            Company.Dispose()
            CompanyDictionary.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sUrl) Then
                ' Anything already buffered is discarded, so the redirect carries no page output.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(sUrl)
            End If
        End Sub

        ' Page main
        Sub Page_Main()

            ' Records per page, kept in the session; a new page size starts from the first record
            Dim recPerPage As String = ew_Get("RecPerPage")
            If recPerPage <> "" Then
                ' ALL, in any letter case, is stored as -1; other values go through
                ' ew_ConvertToInt. For example, RecPerPage=50 stores 50 and sends the list back to
                ' record 1.
                Company.RecordsPerPage = IIf(recPerPage.ToUpperInvariant() = "ALL", -1, ew_ConvertToInt(recPerPage))
                StartRecordNumber = 1
            End If
            DisplayRecs = Company.RecordsPerPage

            ' Reset search and sort
            If ew_Get("cmd") = "reset" Then
                ' A reset clears the search value and sort of every field. It runs before the
                ' posted search below, so search values in the same request still apply.
                For Each fld As cField In Company.Fields
                    fld.AdvancedSearch.SearchValue = ""
                    fld.AdvancedSearch.Save()
                    fld.Sort = ""
                Next
                StartRecordNumber = 1
            End If

            ' Search posted by the search panel, kept in the session
            Dim searchFields As cField() = {Company.CountryID, Company.CityID}
            ' Without search rights, posted values are ignored, but values already saved are still
            ' loaded and applied below.
            If Security.CanSearch Then
                For Each fld As cField In searchFields
                    ' Presence decides, not content: a parameter that is present but empty saves
                    ' an empty value and drops that field's filter, while an absent one leaves the
                    ' saved value.
                    If HttpContext.Current.Request.QueryString("x_" & fld.FldVar) IsNot Nothing Then
                        fld.AdvancedSearch.SearchValue = ew_Get("x_" & fld.FldVar)
                        fld.AdvancedSearch.Save()
                        StartRecordNumber = 1
                    End If
                Next
            End If
            ' Reads back the saved values of both fields, whether they were posted now or on an
            ' earlier request.
            LoadAdvancedSearch()
            Dim filters As New List(Of String)
            For Each fld As cField In searchFields
                If ew_NotEmpty(fld.AdvancedSearch.SearchValue) Then
                    ' Each field with a value adds "FldExpression = @FldVar", with the value
                    ' converted to an integer. With both set, SearchWhere joins the two with AND;
                    ' with neither it is empty, and LoadRecordset adds no WHERE.
                    filters.Add(fld.FldExpression & " = @" & fld.FldVar)
                    SearchParams(fld.FldVar) = ew_ConvertToInt(fld.AdvancedSearch.SearchValue)
                End If
            Next
            SearchWhere = String.Join(" AND ", filters.ToArray())

            ' Sort by a column: the order given, else the other way round from the last one
            Dim order As String = ew_Get("order")
            If order <> "" Then
                For Each fld As cField In Company.Fields
                    If fld.FldVar = order Then
                        Dim orderType As String = ew_Get("ordertype").ToUpperInvariant()
                        ' When ordertype is missing or invalid, the last direction is flipped: ASC
                        ' becomes DESC, and DESC or no sort becomes ASC. Clicking the same header
                        ' twice therefore gives ASC, then DESC.
                        If orderType <> "ASC" AndAlso orderType <> "DESC" Then orderType = IIf(fld.Sort = "ASC", "DESC", "ASC")
                        fld.Sort = orderType
                    Else
                        ' Every other field loses its sort, so only one column is ordered at a
                        ' time; an order naming no field clears them all.
                        fld.Sort = ""
                    End If
                Next
            End If
        End Sub

        ' Start record, kept in the session
        Public Property StartRecordNumber() As Integer
            Get
                ' Kept per table in the session, so the page position survives between requests
                ' until a reset, a new search or a new page size sets it back to 1.
                Return ew_ConvertToInt(ew_Session("Travel_System_Centralized_Company_start"))
            End Get
            Set(ByVal v As Integer)
                ew_Session("Travel_System_Centralized_Company_start") = v
            End Set
        End Property

        ' Set up the start record from start= or pageno=, else the one kept
        Sub SetUpStartRec()
            If DisplayRecs <= 0 Then Exit Sub
            If ew_Get("start") <> "" Then
                StartRec = ew_ConvertToInt(ew_Get("start"))
            ElseIf ew_Get("pageno") <> "" Then
                ' For example, pageno=3 with 20 records a page gives (3-1)*20+1 = 41.
                StartRec = (ew_ConvertToInt(ew_Get("pageno")) - 1) * DisplayRecs + 1
            Else
                StartRec = StartRecordNumber
            End If
            ' StartRec is clamped to 1..TotalRecs, so TotalRecs must already be counted by
            ' LoadRecordset. With no records, TotalRecs is 0, so StartRec drops to 0 and is then
            ' raised to 1.
            If StartRec > TotalRecs Then StartRec = TotalRecs
            If StartRec < 1 Then StartRec = 1
            ' For example, start=45 with 20 a page gives (44 \ 20) * 20 + 1 = 41, the first record
            ' of page 3.
            StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' First record of its page
            ' Saved, so a later request without start or pageno stays on this page.
            StartRecordNumber = StartRec
        End Sub

        ' Load the search values kept in the session
        Sub LoadAdvancedSearch()
            Company.CountryID.AdvancedSearch.Load()
            Company.CityID.AdvancedSearch.Load()
        End Sub

        ' Count the matching records and open them, sorted; nothing without list rights
        Function LoadRecordset() As System.Data.SqlClient.SqlDataReader
            ' Without list rights, TotalRecs is left unchanged, and LoadRowValues does nothing
            ' with the Nothing returned here.
            If Not Security.CanList Then Return Nothing
            Dim sWhere As String = ""
            If SearchWhere <> "" Then sWhere = " WHERE " & SearchWhere
            ' Uses the same WHERE and the same SearchParams as the select below, so the count
            ' matches the records opened.
            TotalRecs = Conn.ExecuteScalar("SELECT COUNT(*) FROM [dbo].[Company]" & sWhere, SearchParams)
            Dim sOrderBy As String = ""
            For Each fld As cField In Company.Fields
                ' Each sorted field overwrites sOrderBy, so if several carry a sort, the last one
                ' in Company.Fields wins; with none, no ORDER BY is added.
                If fld.Sort <> "" Then sOrderBy = " ORDER BY " & fld.FldExpression & " " & fld.Sort
            Next
            Return cConnection.OpenDataReader(Company.SQL & sWhere & sOrderBy, SearchParams)
        End Function

        ' Load row values
        Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            If dr Is Nothing Then Exit Sub
            Dim drow As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)
            ' Row_Selected sees the row before any field is filled, so any changes it makes to
            ' drow are what the fields receive.
            Company.Row_Selected(drow)
            Company.CompanyID.DbValue = drow("CompanyID")
            Company.Name_Unused.DbValue = drow("Name_Unused")
            Company.CompanyCode.DbValue = drow("CompanyCode")
            Company.CountryID.DbValue = drow("CountryID")
            Company.CityID.DbValue = drow("CityID")
            Company.HotLine.DbValue = drow("HotLine")
            Company.Phone.DbValue = drow("Phone")
        End Sub

        ' Name of a country or city by its ID; the ID itself when none has it
        Private Function LookupName(ByVal sSql As String, ByVal id As Object) As Object
            ' An empty ID gives DBNull without running a query.
            If ew_Empty(id) Then Return System.DBNull.Value
            Dim params As New System.Collections.Specialized.OrderedDictionary
            params("ID") = id
            ' The temp reader is closed before returning, since each view row runs two of these
            ' lookups in turn.
            Dim drWrk As System.Data.SqlClient.SqlDataReader = Conn.GetTempDataReader(sSql, params)
            LookupName = IIf(drWrk.Read(), drWrk("Name_Unused"), id)
            Conn.CloseTempDataReader()
        End Function

        ' Options of a search list: the empty choice, then ID and name of each row
        Private Function LookupOptions(ByVal sSql As String, ByVal params As System.Collections.Specialized.OrderedDictionary) As ArrayList
            Dim options As New ArrayList
            Dim odwrk As New System.Collections.Specialized.OrderedDictionary
            ' The first entry is the empty choice, with an empty value and the PleaseSelect phrase
            ' as its text. Each option is an OrderedDictionary holding the value under "0" and the
            ' text under "1".
            odwrk.Add("0", "")
            odwrk.Add("1", Language.Phrase("PleaseSelect"))
            options.Add(odwrk)
            Dim drWrk As System.Data.SqlClient.SqlDataReader = Conn.GetTempDataReader(sSql, params)
            While drWrk.Read()
                odwrk = New System.Collections.Specialized.OrderedDictionary
                ' Columns are taken by position, so each query must select the ID first and the
                ' name second; two countries, for example, give three entries counting the empty
                ' one.
                odwrk.Add("0", drWrk(0))
                odwrk.Add("1", drWrk(1))
                options.Add(odwrk)
            End While
            Conn.CloseTempDataReader()
            Return options
        End Function

        ' Render row values based on field settings
        Sub RenderRow()
            Company.Row_Rendering()

            ' In a view row, plain fields show as stored, while country and city IDs become names
            ' through one query each per row.
            If Company.RowType = 1 Then ' View row
                Company.Name_Unused.ViewValue = Company.Name_Unused.CurrentValue
                Company.CompanyCode.ViewValue = Company.CompanyCode.CurrentValue
                Company.CountryID.ViewValue = LookupName("SELECT [Name_Unused] FROM [dbo].[Country] WHERE [CountryID] = @ID", Company.CountryID.CurrentValue)
                Company.CityID.ViewValue = LookupName("SELECT [Name_Unused] FROM [dbo].[City] WHERE [CityID] = @ID", Company.CityID.CurrentValue)
                Company.HotLine.ViewValue = Company.HotLine.CurrentValue
                Company.Phone.ViewValue = Company.Phone.CurrentValue
            ElseIf Company.RowType = 4 Then ' Search row
                ' Countries that have agents, the active ones first; the cities of the chosen country
                Company.CountryID.EditValue = LookupOptions("SELECT dbo.Country.CountryID, dbo.Country.Name_Unused FROM dbo.Country INNER JOIN dbo.Agents ON dbo.Agents.CountryID = dbo.Country.CountryID ORDER BY dbo.Country.IsActiveWebsite DESC, dbo.Country.Name_Unused", Nothing)
                Dim params As New System.Collections.Specialized.OrderedDictionary
                ' The city list follows the country search value that Page_Main saved and
                ' reloaded.
                params("CountryID") = ew_ConvertToInt(Company.CountryID.AdvancedSearch.SearchValue)
                Company.CityID.EditValue = LookupOptions("SELECT [CityID], [Name_Unused] FROM [dbo].[City] WHERE [CountryID] = @CountryID ORDER BY [Name_Unused] Asc", params)
            End If
            ' The aggregate row (type 6) has nothing to sum

            If Company.RowType = 2 OrElse Company.RowType = 3 OrElse Company.RowType = 4 Then ' Add/Edit/Search row
                ' Field titles are set only for add, edit and search rows.
                Company.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If Company.RowType <> 6 Then
                ' Row_Rendered runs for every row type except the aggregate one.
                Company.Row_Rendered()
            End If
        End Sub

        ' Render the list options of the row: the edit link when the user may edit
        Sub RenderListOptions()
            Dim item As cListOption = ListOptions.GetItem("edit")
            ' Hidden without edit rights and in the print view.
            item.Visible = Security.CanEdit AndAlso Company.Export = ""
            item.Header = "&nbsp;"
            ' The ID is URL-encoded into the edit page's query string; Convert.ToString turns a
            ' null ID into an empty string.
            item.Body = "<a class=""ewRowLink"" href=""Companyedit.aspx?CompanyID=" & HttpUtility.UrlEncode(Convert.ToString(Company.CompanyID.CurrentValue)) & """>" & Language.Phrase("EditLink") & "</a>"
        End Sub

        ' Page Load event
        Sub Page_Load()
        End Sub

        ' Page Unload event
        Sub Page_Unload()
        End Sub

        ' Page Redirecting event
        Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        ' type = ""|"success"|"failure"
        Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event
        Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Sub Page_DataRendered(ByRef footer As String)
        End Sub

    End Class

End Class
