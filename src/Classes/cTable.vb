' Base of the table classes: the fields, the row's state and attributes, the SQL and the update
Public MustInherit Class cTable
    Implements IDisposable

    Public TableVar As String
    Public UpdateTable As String
    Public ListPage As String
    ''' <summary>
    ''' AddField fills this list in the order that each subclass constructor registers its fields.
    ''' </summary>
    Public Fields As New List(Of cField)
    ''' <summary>
    ''' Each subclass sets the key field in its constructor. KeyFilter and Update both read it.
    ''' </summary>
    Public KeyField As cField
    Public UseTokenInUrl As Boolean = False
    Public CurrentAction As String = ""
    Public EventCancelled As Boolean = False
    Public RowType As Integer
    Public SendEmail As Boolean = False
    Public CancelMessage As String = ""
    Public Export As String = ""
    Public CssClass As String = ""
    Public RowAttrs As New Dictionary(Of String, String)
    ''' <summary>
    ''' SQL appends this filter after WHERE. An empty filter means no WHERE clause.
    ''' </summary>
    Public CurrentFilter As String = ""

    ' SELECT of the table, without WHERE
    Protected SqlSelect As String

    Protected Sub New(ByVal tableVar As String, ByVal updateTable As String, ByVal sqlSelect As String)
        Me.TableVar = tableVar
        Me.UpdateTable = updateTable
        Me.SqlSelect = sqlSelect
        ' For example, the table var Company gives Companylist.aspx. ReturnUrl falls back to this
        ' page.
        ListPage = tableVar & "list.aspx"
    End Sub

    Protected Function AddField(ByVal fldName As String, Optional ByVal fldExpression As String = Nothing) As cField
        ' Without an expression, the field uses its bracketed name, such as [Phone]. Tables whose
        ' SELECT joins other tables pass a qualified expression instead.
        Dim fld As New cField(TableVar, fldName, If(fldExpression, "[" & fldName & "]"))
        Fields.Add(fld)
        Return fld
    End Function

    Public ReadOnly Property TableCaption() As String
        Get
            ' For the table var Company, this looks up Company.Caption.
            Return AspNetMaker9_Travel_System_Centralized.Language.Phrase(TableVar & ".Caption")
        End Get
    End Property

    ' Filter of the current key; a key that is not a whole number matches no row
    Public ReadOnly Property KeyFilter() As String
        Get
            Dim key As Long
            ' The key is parsed as a Long, and that number goes into the SQL rather than the raw
            ' text. So 42 gives [CompanyID] = 42, while text or Nothing gives 0=1.
            If Not Long.TryParse(Convert.ToString(KeyField.CurrentValue), key) Then Return "0=1"
            Return KeyField.FldExpression & " = " & key
        End Get
    End Property

    Public ReadOnly Property SQL() As String
        Get
            If CurrentFilter = "" Then Return SqlSelect
            ' For example, the CurrentFilter [CompanyID] = 42 gives SELECT * FROM [dbo].[Company]
            ' WHERE [CompanyID] = 42.
            Return SqlSelect & " WHERE " & CurrentFilter
        End Get
    End Property

    ' Writes the new values of the current key's row; returns the number of rows changed
    Public Function Update(ByVal rs As OrderedDictionary) As Integer
        Dim params As New OrderedDictionary
        Dim sets As New List(Of String)
        ' Each entry of rs becomes a column and a parameter of the same name, so its keys must be
        ' column names of UpdateTable. The SET list is built only from rs, so rs needs at least
        ' one entry.
        For Each entry As DictionaryEntry In rs
            sets.Add("[" & entry.Key & "] = @" & entry.Key)
            params(entry.Key) = entry.Value
        Next
        ' The Key_ prefix keeps the key's parameter apart from a SET parameter for the same column
        ' when rs also holds the key.
        params("Key_" & KeyField.FldName) = KeyField.CurrentValue
        ' For example, rs with Phone and key 7 runs UPDATE [dbo].[Company] SET [Phone] = @Phone
        ' WHERE [CompanyID] = @Key_CompanyID. The WHERE uses the bracketed FldName, not
        ' FldExpression, and a key with no row changes 0 rows.
        Return AspNetMaker9_Travel_System_Centralized.Conn.Execute("UPDATE " & UpdateTable & " SET " & String.Join(", ", sets) & " WHERE [" & KeyField.FldName & "] = @Key_" & KeyField.FldName, params)
    End Function

    ' Page to go back to after an edit
    Public Property ReturnUrl() As String
        Get
            Dim url As String = Convert.ToString(AspNetMaker9_Travel_System_Centralized.ew_Session("Travel_System_Centralized_" & TableVar & "_ReturnUrl"))
            ' If nothing is saved for the table, this falls back to its list page.
            If url = "" Then Return ListPage
            Return url
        End Get
        Set(ByVal v As String)
            AspNetMaker9_Travel_System_Centralized.ew_Session("Travel_System_Centralized_" & TableVar & "_ReturnUrl") = v
        End Set
    End Property

    Public ReadOnly Property RowAttributes() As String
        Get
            ' The work is done on a copy, so the class entry, which always replaces any class in
            ' RowAttrs, does not stay in RowAttrs.
            Dim attrs As New Dictionary(Of String, String)(RowAttrs)
            attrs("class") = CssClass
            Return AspNetMaker9_Travel_System_Centralized.ew_AttributesString(attrs, "")
        End Get
    End Property

    Public Sub ResetAttrs()
        RowAttrs.Clear()
        For Each fld As cField In Fields
            fld.ResetAttrs()
        Next
    End Sub

    ' Titles of the fields in add, edit and search rows
    Public Sub SetupFieldTitles()
        For Each fld As cField In Fields
            ' Only fields whose Table.Field.Title phrase is non-empty get a title attribute. Other
            ' fields keep whatever EditAttrs already held.
            If fld.FldTitle <> "" Then fld.EditAttrs("title") = fld.FldTitle
        Next
    End Sub

    ' Row events
    Public Sub Row_Selecting(ByRef filter As String)
    End Sub

    Public Sub Row_Selected(ByVal row As OrderedDictionary)
    End Sub

    Public Sub Row_Rendering()
    End Sub

    Public Sub Row_Rendered()
    End Sub

    Public Function Row_Updating(ByVal oldRow As OrderedDictionary, ByVal newRow As OrderedDictionary) As Boolean
        Return True
    End Function

    Public Sub Row_Updated(ByVal oldRow As OrderedDictionary, ByVal newRow As OrderedDictionary)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

' Settings record of the public website
Public Class cWebsiteInfo
    Inherits cTable

    Public WebsiteInfoID, WebsiteName_AR, WebsiteName_EN, AddressAR, AddressEN, Hotline, Mobile, Phone, Logo, Domain, BCC_Emails, Sender_Email, AboutMailEn, AboutMailAr, Map, FacebookBlugen, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

    Public Sub New(ByVal APage As AspNetMakerPage)
        MyBase.New("WebsiteInfo", "[dbo].[WebsiteInfo]", "SELECT * FROM [dbo].[WebsiteInfo]")
        WebsiteInfoID = AddField("WebsiteInfoID")
        WebsiteName_AR = AddField("WebsiteName_AR")
        WebsiteName_EN = AddField("WebsiteName_EN")
        AddressAR = AddField("AddressAR")
        AddressEN = AddField("AddressEN")
        Hotline = AddField("Hotline")
        Mobile = AddField("Mobile")
        Phone = AddField("Phone")
        Logo = AddField("Logo")
        ' The upload gets the same table and field names, so its session key is
        ' Travel_System_Centralized_WebsiteInfo_Logo_Upload.
        Logo.Upload = New cUpload(TableVar, "Logo")
        Logo.UploadPath = AspNetMaker9_Travel_System_Centralized.ew_Setting("UploadDestPath")
        Domain = AddField("Domain")
        BCC_Emails = AddField("BCC_Emails")
        Sender_Email = AddField("Sender_Email")
        AboutMailEn = AddField("AboutMailEn")
        AboutMailAr = AddField("AboutMailAr")
        Map = AddField("Map")
        FacebookBlugen = AddField("FacebookBlugen")
        UserID_Add = AddField("UserID_Add")
        Date_Add = AddField("Date_Add")
        UserID_Edit = AddField("UserID_Edit")
        Date_Edit = AddField("Date_Edit")
        ' This is set after the fields are added, and rows are identified by WebsiteInfoID.
        KeyField = WebsiteInfoID
    End Sub
End Class

' Users of the back office
Public Class cUsers
    Inherits cTable

    Public Sub New(ByVal APage As AspNetMakerPage)
        MyBase.New("Users", "[dbo].[Users]", "SELECT * FROM [dbo].[Users]")
        ' Only the key field is registered, so Fields holds just UserID.
        KeyField = AddField("UserID")
    End Sub
End Class

' Custom view of the countries: switch a country's website on or off
Public Class cView_Cus_Country_Activation
    Inherits cTable

    Public CountryID, Name_Unused, IsActiveWebsite, UserID_Active, Date_Active, AgentID As cField

    Public Sub New(ByVal APage As AspNetMakerPage)
        ' Every column is qualified because the SELECT joins Country and Agents. The inner join
        ' lists a country once for each of its agents and leaves out countries that have none.
        ' Updates go to [dbo].[Country] alone.
        MyBase.New("View_Cus_Country_Activation", "[dbo].[Country]", "SELECT dbo.Country.CountryID, dbo.Country.Name_Unused, dbo.Country.IsActiveWebsite, dbo.Country.UserID_Active, dbo.Country.Date_Active, dbo.Agents.AgentID FROM dbo.Country INNER JOIN dbo.Agents ON dbo.Agents.CountryID = dbo.Country.CountryID")
        CountryID = AddField("CountryID", "dbo.Country.CountryID")
        Name_Unused = AddField("Name_Unused", "dbo.Country.Name_Unused")
        IsActiveWebsite = AddField("IsActiveWebsite", "dbo.Country.IsActiveWebsite")
        UserID_Active = AddField("UserID_Active", "dbo.Country.UserID_Active")
        Date_Active = AddField("Date_Active", "dbo.Country.Date_Active")
        ' AgentID comes from Agents and is not a column of the update table.
        AgentID = AddField("AgentID", "dbo.Agents.AgentID")
        ' With CountryID as the key, KeyFilter yields dbo.Country.CountryID = n, while Update
        ' matches [CountryID] in Country.
        KeyField = CountryID
    End Sub
End Class

' Companies
Public Class cCompany
    Inherits cTable

    Public CompanyID, Name_Unused, CompanyCode, CountryID, CityID, HotLine, Phone As cField
    Public AddUrl As String = "Companyadd.aspx"
    Public ExportAll As Boolean = True
    Public HighlightName As String = "Company_Highlight"
    Public TableCustomInnerHtml As String = ""
    Public AllowAddDeleteRow As Boolean = True
    Public GridAddRowCount As Integer = 5

    Public Sub New(ByVal APage As AspNetMakerPage)
        MyBase.New("Company", "[dbo].[Company]", "SELECT * FROM [dbo].[Company]")
        CompanyID = AddField("CompanyID")
        Name_Unused = AddField("Name_Unused")
        CompanyCode = AddField("CompanyCode")
        CountryID = AddField("CountryID")
        CityID = AddField("CityID")
        HotLine = AddField("HotLine")
        Phone = AddField("Phone")
        KeyField = CompanyID
    End Sub

    ' Records per page of the list, -1 for all, kept in the session
    Public Property RecordsPerPage() As Integer
        Get
            Dim value As Object = AspNetMaker9_Travel_System_Centralized.ew_Session("Travel_System_Centralized_Company_RecPerPage")
            ' If nothing is saved, the list shows 20 records per page.
            If value Is Nothing Then Return 20
            Return CInt(value)
        End Get
        Set(ByVal v As Integer)
            AspNetMaker9_Travel_System_Centralized.ew_Session("Travel_System_Centralized_Company_RecPerPage") = v
        End Set
    End Property

    ' Link that sorts the list by the field: ascending first, then the other way
    Public Function SortUrl(ByVal fld As cField) As String
        ' There is no sort link while an action runs or while the page is exported.
        If CurrentAction <> "" OrElse Export <> "" Then Return ""
        ' The link toggles from the stored order: ASC gives a DESC link, and anything else,
        ' including no order, gives ASC. For example, Phone sorted ASC links to
        ' ?order=Phone&ordertype=DESC.
        Return AspNetMaker9_Travel_System_Centralized.ew_CurrentPage() & "?order=" & HttpUtility.UrlEncode(fld.FldVar) & "&ordertype=" & If(fld.Sort = "ASC", "DESC", "ASC")
    End Function
End Class

' Dictionary entries of a company, its detail table
Public Class cCompanyDictionary
    Inherits cTable

    Public DetailAdd As Boolean = True

    Public Sub New(ByVal APage As AspNetMakerPage)
        MyBase.New("CompanyDictionary", "[dbo].[CompanyDictionary]", "SELECT * FROM [dbo].[CompanyDictionary]")
        ' Only the key field is registered, so Fields holds just CompanyDictionaryID.
        KeyField = AddField("CompanyDictionaryID")
    End Sub
End Class
