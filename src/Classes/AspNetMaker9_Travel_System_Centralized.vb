' Base class of every page of the back office: the table objects, the work fields of the page
' classes, the per-request objects and the shared ew_* functions. Every page keeps its state in the
' session.
Public Class AspNetMaker9_Travel_System_Centralized
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ' Table objects
    Public WebsiteInfo As cWebsiteInfo
    Public Users As cUsers
    Public View_Cus_Country_Activation As cView_Cus_Country_Activation
    Public Company As cCompany
    Public CompanyDictionary As cCompanyDictionary

    ' Work fields of the page classes
    Public selwrk As String
    Public emptywrk As Boolean
    Public alwrk As ArrayList
    Public odwrk As OrderedDictionary
    Public sSqlWrk As String
    Public sWhereWrk As String

    ' Per-request objects: several requests run at once, so they live in the request's items
    Private Shared Property Item(ByVal name As String) As Object
        Get
            ' Values live in HttpContext.Current.Items, so each one lasts a single request and is
            ' Nothing until that request sets it. Outside a request, HttpContext.Current is
            ' Nothing and this access fails.
            Return HttpContext.Current.Items(name)
        End Get
        Set(ByVal v As Object)
            HttpContext.Current.Items(name) = v
        End Set
    End Property

    Public Shared Property Language() As cLanguage
        Get
            ' The stored Object is converted to cLanguage on return, so a value of another type
            ' stored under the same key fails at that conversion.
            Return Item("Language")
        End Get
        Set(ByVal v As cLanguage)
            Item("Language") = v
        End Set
    End Property

    Public Shared Property Security() As cAdvancedSecurity
        Get
            Return Item("Security")
        End Get
        Set(ByVal v As cAdvancedSecurity)
            Item("Security") = v
        End Set
    End Property

    Public Shared Property Conn() As cConnection
        Get
            Return Item("Conn")
        End Get
        Set(ByVal v As cConnection)
            Item("Conn") = v
        End Set
    End Property

    Public Shared Property CurrentPage() As AspNetMakerPage
        Get
            Return Item("CurrentPage")
        End Get
        Set(ByVal v As AspNetMakerPage)
            Item("CurrentPage") = v
        End Set
    End Property

    Public Shared Property CurrentTable() As cTable
        Get
            Return Item("CurrentTable")
        End Get
        Set(ByVal v As cTable)
            Item("CurrentTable") = v
        End Set
    End Property

    Public Shared Property ObjForm() As cFormObj
        Get
            Return Item("ObjForm")
        End Get
        Set(ByVal v As cFormObj)
            Item("ObjForm") = v
        End Set
    End Property

    Public Shared Property gsFormError() As String
        Get
            ' Convert.ToString turns an unset entry into an empty string, so callers never get
            ' Nothing.
            Return Convert.ToString(Item("gsFormError"))
        End Get
        Set(ByVal v As String)
            Item("gsFormError") = v
        End Set
    End Property

    Public Shared Property gsSearchError() As String
        Get
            Return Convert.ToString(Item("gsSearchError"))
        End Get
        Set(ByVal v As String)
            Item("gsSearchError") = v
        End Set
    End Property

    ' Global page events
    Public Sub Page_Loading()
    End Sub

    Public Sub Page_Unloaded()
    End Sub

    ' ID of the logged-in user
    Public Shared Function CurrentUserID() As Object
        ' This reads Security from the request items, so the request must have set Security before
        ' this call.
        Return Security.CurrentUserID()
    End Function

    ' Site setting from web.config
    Public Shared Function ew_Setting(ByVal name As String) As String
        ' A missing key gives Nothing from AppSettings, and Convert.ToString returns that as an
        ' empty string.
        Return Convert.ToString(System.Configuration.ConfigurationManager.AppSettings(name))
    End Function

    Public Shared Property ew_Session(ByVal name As String) As Object
        Get
            ' Session values belong to the user and outlast the request, unlike the Item values
            ' above.
            Return HttpContext.Current.Session(name)
        End Get
        Set(ByVal v As Object)
            HttpContext.Current.Session(name) = v
        End Set
    End Property

    Public Shared Sub ew_Write(ByVal value As Object)
        HttpContext.Current.Response.Write(value)
    End Sub

    Public Shared Sub ew_End()
        ' Response.End stops the request, so code after this call on the same path does not run.
        HttpContext.Current.Response.End()
    End Sub

    Public Shared Function ew_Get(ByVal name As String) As String
        ' A missing query-string key gives an empty string rather than Nothing.
        Return If(HttpContext.Current.Request.QueryString(name), "")
    End Function

    ' No caching of the pages
    Public Shared Sub ew_Header(ByVal cache As Boolean)
        ' With cache set to True nothing is changed, and the default caching stays in effect.
        If Not cache Then
            HttpContext.Current.Response.Cache.SetCacheability(HttpCacheability.NoCache)
            HttpContext.Current.Response.Cache.SetNoStore()
        End If
    End Sub

    ' File name of the current page
    Public Shared Function ew_CurrentPage() As String
        ' Only the file name is kept: /Admin/login.aspx gives login.aspx.
        Return Path.GetFileName(HttpContext.Current.Request.FilePath)
    End Function

    Public Shared Function ew_ConvertFullUrl(ByVal url As String) As String
        If url.StartsWith("http://") OrElse url.StartsWith("https://") Then Return url
        Return New Uri(HttpContext.Current.Request.Url, url).ToString()
    End Function

    Public Shared Sub ew_AddMessage(ByRef msg As String, ByVal msgtoadd As String)
        If ew_NotEmpty(msgtoadd) Then
            ' Messages are joined with <br />, so A plus B gives A<br />B. An empty msgtoadd
            ' leaves msg as it was.
            If ew_NotEmpty(msg) Then msg &= "<br />"
            msg &= msgtoadd
        End If
    End Sub

    Public Shared Function ew_Empty(ByVal value As Object) As Boolean
        ' Whitespace-only strings count as empty, as do Nothing and DBNull. A number such as 0 is
        ' not empty.
        Return value Is Nothing OrElse IsDBNull(value) OrElse Convert.ToString(value).Trim() = ""
    End Function

    Public Shared Function ew_NotEmpty(ByVal value As Object) As Boolean
        Return Not ew_Empty(value)
    End Function

    Public Shared Function ew_HtmlEncode(ByVal value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(value))
    End Function

    Public Shared Function ew_AdjustSql(ByVal value As Object) As String
        ' The value is trimmed, then each single quote is doubled: " it's " becomes it''s.
        Return Convert.ToString(value).Trim().Replace("'", "''")
    End Function

    Public Shared Function ew_SameStr(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        ' Both sides are trimmed and compared case-sensitively, and Nothing equals an empty
        ' string. ew_SameText below does the same but ignores case, so "Abc " and abc match.
        Return Convert.ToString(v1).Trim() = Convert.ToString(v2).Trim()
    End Function

    Public Shared Function ew_SameText(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        Return String.Equals(Convert.ToString(v1).Trim(), Convert.ToString(v2).Trim(), StringComparison.OrdinalIgnoreCase)
    End Function

    Public Shared Function ew_BtnCaption(ByVal caption As String) As String
        Return caption
    End Function

    Public Shared Function ew_IsArrayList(ByVal value As Object) As Boolean
        Return TypeOf value Is ArrayList
    End Function

    Public Shared Function ew_ConvertToInt(ByVal value As Object) As Integer
        Dim result As Integer
        ' A failed parse leaves result at 0, so "12a", an empty value or a number beyond Integer's
        ' range all give 0.
        Integer.TryParse(Convert.ToString(value), result)
        Return result
    End Function

    Public Shared Function ew_ConvertToBool(ByVal value As Object) As Boolean
        ' Values that are not Boolean are trimmed and lowercased first. Then 1, true, y and yes
        ' give True, and anything else, Nothing included, gives False.
        If TypeOf value Is Boolean Then Return CBool(value)
        Dim s As String = Convert.ToString(value).Trim().ToLowerInvariant()
        Return s = "1" OrElse s = "true" OrElse s = "y" OrElse s = "yes"
    End Function

    Public Shared Sub ew_SetAttr(ByVal attrs As Dictionary(Of String, String), ByVal pairs As String(,))
        ' pairs is a two-column array of names and values. A name given twice keeps the later
        ' value, and an entry already in attrs is overwritten.
        For i As Integer = 0 To pairs.GetUpperBound(0)
            attrs(pairs(i, 0)) = pairs(i, 1)
        Next
    End Sub

    ' Attributes as HTML: name="value" for each one with a value
    Public Shared Function ew_AttributesString(ByVal attrs As Dictionary(Of String, String), ByVal custom As String) As String
        Dim s As String = ""
        For Each attr As KeyValuePair(Of String, String) In attrs
            ' Attributes with empty values are skipped. Each kept attribute starts with a space so
            ' the result can follow a tag name directly: class=x plus an empty style gives '
            ' class="x"'.
            If ew_NotEmpty(attr.Value) Then s &= " " & attr.Key & "=""" & ew_HtmlEncode(attr.Value) & """"
        Next
        ' custom is appended as it stands, without encoding.
        If ew_NotEmpty(custom) Then s &= " " & custom
        Return s
    End Function

    Public Shared Function ew_CurrentDateTime() As DateTime
        Return DateTime.Now
    End Function

    ' Date formats: 11 is the form's month/day/year with the time, as its date pattern says
    Private Const DateFormat11 As String = "MM/dd/yyyy HH:mm:ss"
    Private Const StandardDateFormat As String = "yyyy/MM/dd HH:mm:ss"

    Public Shared Function ew_FormatDateTime(ByVal value As Object, ByVal namedFormat As Integer) As Object
        If ew_Empty(value) Then Return value
        Dim dt As DateTime
        If TypeOf value Is DateTime Then
            dt = CDate(value)
        ElseIf Not DateTime.TryParse(Convert.ToString(value), CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then
            Return value
        End If
        ' Any value that can be read as a date comes out in DateFormat11. Empty values and strings
        ' that cannot be parsed are returned unchanged.
        Return dt.ToString(DateFormat11, CultureInfo.InvariantCulture)
    End Function

    Public Shared Function ew_UnformatDateTime(ByVal value As Object, ByVal namedFormat As Integer) As Object
        Dim dt As DateTime
        ' Only the two exact month/day/year forms are accepted. A match is rewritten in
        ' StandardDateFormat, so a date without a time gets 00:00:00, and anything else is
        ' returned unchanged.
        If DateTime.TryParseExact(Convert.ToString(value).Trim(), New String() {DateFormat11, "MM/dd/yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then
            Return dt.ToString(StandardDateFormat, CultureInfo.InvariantCulture)
        End If
        Return value
    End Function

    ' Upload folder: the physical folder, or the URL the browser reaches it at
    Public Shared Function ew_UploadPathEx(ByVal physical As Boolean, ByVal folder As String) As String
        If physical Then
            ' The physical path always ends with exactly one "/", because a trailing one is
            ' trimmed before it is added again.
            Return HttpContext.Current.Server.MapPath("~/" & folder).TrimEnd("/"c) & "/"
        End If
        ' The URL form is rooted at the application: folder uploads/ in an application at the site
        ' root gives /uploads/.
        Return VirtualPathUtility.ToAbsolute("~/" & folder)
    End Function

    ' A file name not yet taken in the folder: name, name(1), name(2), ...
    Public Shared Function ew_UploadFileNameEx(ByVal folder As String, ByVal fileName As String) As String
        Dim baseName As String = Path.GetFileNameWithoutExtension(fileName)
        Dim ext As String = Path.GetExtension(fileName)
        Dim name As String = fileName
        Dim i As Integer = 0
        ' The number counts up from 1 until a free name is found. With logo.png and logo(1).png
        ' present, the result is logo(2).png, and a name that is already free is returned as
        ' given.
        While File.Exists(Path.Combine(folder, name))
            i += 1
            name = baseName & "(" & i & ")" & ext
        End While
        Return name
    End Function

    Public Shared Sub ew_DeleteFile(ByVal filePath As String)
        ' A file that does not exist is skipped, so deleting the same path twice raises nothing.
        If File.Exists(filePath) Then File.Delete(filePath)
    End Sub

    ' A file type that the upload settings allow; no file passes
    Public Shared Function ew_CheckFileType(ByVal fileName As String) As Boolean
        ' An empty name passes. Otherwise the extension, without its dot and lowercased, must
        ' exactly match an entry of the comma-separated UploadAllowedFileExt list: Logo.PNG
        ' against gif,jpg,png passes, but a space after a comma stops that entry from matching.
        If ew_Empty(fileName) Then Return True
        Dim ext As String = Path.GetExtension(fileName).TrimStart("."c).ToLowerInvariant()
        Return Array.IndexOf(ew_Setting("UploadAllowedFileExt").ToLowerInvariant().Split(","c), ext) >= 0
    End Function

End Class

' Base class of the page objects nested in the code-behinds
Public Class AspNetMakerPage
    ''' <summary>
    ''' Only ParentPage, PageObjName and TableName are exposed below, each read-only. The other
    ''' fields are reachable only from derived classes.
    ''' </summary>
    Protected m_ParentPage As AspNetMaker9_Travel_System_Centralized
    Protected m_Page As AspNetMakerPage
    Protected m_PageID As String
    Protected m_PageObjName As String
    Protected m_PageObjTypeName As String
    Protected m_TableName As String
    Protected m_Table As cTable

    Public ReadOnly Property ParentPage() As AspNetMaker9_Travel_System_Centralized
        Get
            Return m_ParentPage
        End Get
    End Property

    Public ReadOnly Property PageObjName() As String
        Get
            Return m_PageObjName
        End Get
    End Property

    Public ReadOnly Property TableName() As String
        Get
            Return m_TableName
        End Get
    End Property
End Class
