' Login and the rights of the logged-in user's level, from [dbo].[Users] and
' [dbo].[UserLevelPermissions]
Public Class cAdvancedSecurity

    ' Permission mask of a level for a table
    Public Const AllowAddMask As Integer = 1
    ''' <summary>
    ''' Each mask is one bit, so a level's stored permission is a sum of them: 12 is 8 + 4, which
    ''' gives CanList and CanEdit but not CanAdd or CanSearch.
    ''' </summary>
    Public Const AllowEditMask As Integer = 4
    Public Const AllowListMask As Integer = 8
    Public Const AllowSearchMask As Integer = 16

    ' The administrator's level has all rights
    Public Const AdminUserLevel As Integer = -1

    Private Const SessionPrefix As String = "Travel_System_Centralized_"
    Private Const CookieName As String = "Travel_System_Centralized"
    ''' <summary>
    ''' Holds the mask of the table given to the last LoadCurrentUserLevel call. It is 0 until that
    ''' call, so every Can property reads False before it.
    ''' </summary>
    Private CurrentPermission As Integer
    Private m_CurrentUserID As Object

    Public Sub New(ByVal APage As AspNetMakerPage)
    End Sub

    ''' <summary>
    ''' Works on the current request's session, so it needs an HttpContext with session state. Each
    ''' name is prefixed: Status is stored as Travel_System_Centralized_Status.
    ''' </summary>
    Private Shared Property SessionValue(ByVal name As String) As Object
        Get
            Return HttpContext.Current.Session(SessionPrefix & name)
        End Get
        Set(ByVal v As Object)
            HttpContext.Current.Session(SessionPrefix & name) = v
        End Set
    End Property

    Public Function IsLoggedIn() As Boolean
        ' The user counts as logged in only while Status holds the text login, which LoginUser
        ' sets. A missing entry converts to an empty string and reads as logged out.
        Return Convert.ToString(SessionValue("Status")) = "login"
    End Function

    ' Checks the user name and password, and logs the user in
    Public Function ValidateUser(ByVal userName As String, ByVal password As String) As Boolean
        Dim user As OrderedDictionary = LoadUser(userName)
        ' An unknown user name and a wrong password both return False and leave the session
        ' untouched.
        If user Is Nothing OrElse Convert.ToString(user("Password")) <> password Then Return False
        LoginUser(user)
        Return True
    End Function

    ''' <summary>
    ''' IsLoggedIn, Permission and LoadUserID later read the entries written here.
    ''' </summary>
    Private Sub LoginUser(ByVal user As OrderedDictionary)
        SessionValue("Status") = "login"
        SessionValue("UserName") = user("UserName")
        SessionValue("UserID") = user("UserID")
        SessionValue("UserLevel") = user("UserLevel")
    End Sub

    Private Function LoadUser(ByVal userName As String) As OrderedDictionary
        Dim params As New OrderedDictionary
        params("UserName") = userName
        ' The user name goes in as a parameter. The connection's temporary reader is used, so any
        ' temporary reader already open on it is closed first.
        Dim dr As SqlDataReader = AspNetMaker9_Travel_System_Centralized.Conn.GetTempDataReader("SELECT [UserID], [UserName], [Password], [UserLevel] FROM [dbo].[Users] WHERE [UserName] = @UserName", params)
        Try
            ' GetRow copies the row out before the Finally closes the reader, because its values
            ' are gone after that. No matching row returns Nothing.
            If dr.Read() Then Return AspNetMaker9_Travel_System_Centralized.Conn.GetRow(dr)
            Return Nothing
        Finally
            AspNetMaker9_Travel_System_Centralized.Conn.CloseTempDataReader()
        End Try
    End Function

    ' Hash of the password kept in the auto login cookie in its place
    Public Shared Function PasswordHash(ByVal password As String) As String
        Using sha As New System.Security.Cryptography.SHA256Managed()
            ' The UTF-8 bytes are hashed with SHA-256, and BitConverter writes the hash as
            ' uppercase hex. Removing its dashes leaves 64 digits.
            Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(password))).Replace("-", "")
        End Using
    End Function

    ' Remember me: the user name and the hash of the password, for 30 days
    Public Sub WriteAutoLoginCookie(ByVal userName As String, ByVal password As String)
        Dim cookie As New HttpCookie(CookieName)
        cookie("UserName") = userName
        cookie("Password") = PasswordHash(password)
        cookie.Expires = DateTime.Now.AddDays(30)
        cookie.HttpOnly = True
        HttpContext.Current.Response.Cookies.Add(cookie)
    End Sub

    Public Sub AutoLogin()
        Dim cookie As HttpCookie = HttpContext.Current.Request.Cookies(CookieName)
        ' Without the cookie, or without a user name in it, the user stays logged out and the
        ' database is not queried.
        If cookie Is Nothing OrElse String.IsNullOrEmpty(cookie("UserName")) Then Exit Sub
        Dim user As OrderedDictionary = LoadUser(cookie("UserName"))
        ' The stored password is hashed the same way as in WriteAutoLoginCookie and compared with
        ' the cookie's hash. A password changed since the cookie was written stops the auto login.
        If user IsNot Nothing AndAlso PasswordHash(Convert.ToString(user("Password"))) = cookie("Password") Then LoginUser(user)
    End Sub

    Public Sub SaveLastUrl()
        SessionValue("LastUrl") = HttpContext.Current.Request.RawUrl
    End Sub

    Public ReadOnly Property LastUrl() As String
        Get
            Return Convert.ToString(SessionValue("LastUrl"))
        End Get
    End Property

    ' Permission mask of the user's level for a table
    Private Function Permission(ByVal tableName As String) As Integer
        ' A logged-out user gets 0, no rights. The administrator level gets -1, whose bits are all
        ' set, so every mask test passes without a query.
        If Not IsLoggedIn() Then Return 0
        If CInt(SessionValue("UserLevel")) = AdminUserLevel Then Return -1
        Dim params As New OrderedDictionary
        params("UserLevelID") = SessionValue("UserLevel")
        params("TableName") = tableName
        Return AspNetMaker9_Travel_System_Centralized.ew_ConvertToInt(AspNetMaker9_Travel_System_Centralized.Conn.ExecuteScalar("SELECT [Permission] FROM [dbo].[UserLevelPermissions] WHERE [UserLevelID] = @UserLevelID AND [TableName] = @TableName", params))
    End Function

    Public Sub LoadCurrentUserLevel(ByVal tableName As String)
        CurrentPermission = Permission(tableName)
    End Sub

    Public ReadOnly Property CanAdd() As Boolean
        Get
            Return (CurrentPermission And AllowAddMask) <> 0
        End Get
    End Property

    Public ReadOnly Property CanEdit() As Boolean
        Get
            Return (CurrentPermission And AllowEditMask) <> 0
        End Get
    End Property

    Public ReadOnly Property CanList() As Boolean
        Get
            Return (CurrentPermission And AllowListMask) <> 0
        End Get
    End Property

    Public ReadOnly Property CanSearch() As Boolean
        Get
            Return (CurrentPermission And AllowSearchMask) <> 0
        End Get
    End Property

    Public Function AllowAdd(ByVal tableName As String) As Boolean
        ' Unlike CanAdd, this runs a fresh query for the table given and leaves CurrentPermission
        ' as it was.
        Return (Permission(tableName) And AllowAddMask) <> 0
    End Function

    Public Sub LoadUserID()
        ' This must run before CurrentUserID, which returns Nothing until then. The session is
        ' read only at this call.
        m_CurrentUserID = SessionValue("UserID")
    End Sub

    Public Function CurrentUserID() As Object
        Return m_CurrentUserID
    End Function

    ' Events
    Public Sub TablePermission_Loading()
    End Sub

    Public Sub TablePermission_Loaded()
    End Sub

    Public Sub UserID_Loading()
    End Sub

    Public Sub UserID_Loaded()
    End Sub
End Class

' Phrases of the site's language file
Public Class cLanguage
    Private Shared Phrases As Dictionary(Of String, String)
    Private Shared ReadOnly LoadLock As New Object

    Public Sub New(ByVal APage As AspNetMakerPage)
        SyncLock LoadLock
            ' Phrases is shared by all instances and filled once under the lock, so later
            ' constructions skip the file. Phrase needs one construction first, because Phrases
            ' stays Nothing until then.
            If Phrases Is Nothing Then
                Dim doc As New System.Xml.XmlDocument
                doc.Load(HttpContext.Current.Server.MapPath("~/" & AspNetMaker9_Travel_System_Centralized.ew_Setting("LanguageFile")))
                Dim list As New Dictionary(Of String, String)
                For Each node As System.Xml.XmlElement In doc.SelectNodes("//phrase")
                    list(node.GetAttribute("id")) = node.GetAttribute("value")
                Next
                ' Phrases is assigned only after the whole file has been read, so it never holds a
                ' half-filled dictionary. A phrase id that appears twice keeps its later value.
                Phrases = list
            End If
        End SyncLock
    End Sub

    Public Function Phrase(ByVal id As String) As String
        Dim value As String = Nothing
        ' An unknown id gives an empty string, which SetupFieldTitles takes to mean no phrase.
        If Phrases.TryGetValue(id, value) Then Return value
        Return ""
    End Function
End Class

' Posted form values
Public Class cFormObj
    Public Index As Integer

    ' Name of a field in row Index of a grid: x_Name becomes x1_Name
    Private Function FieldName(ByVal name As String) As String
        ' Rows of a grid post their fields with the row number after the x: with Index 3, x_Phone
        ' becomes x3_Phone. Index 0, and names without the x_ prefix such as a_Logo, stay as
        ' given.
        If Index > 0 AndAlso name.StartsWith("x_") Then Return "x" & Index & name.Substring(1)
        Return name
    End Function

    Public Function GetValue(ByVal name As String) As String
        ' A field absent from the post gives an empty string. HasValue tells that case apart from
        ' a posted empty value.
        Return If(HttpContext.Current.Request.Form(FieldName(name)), "")
    End Function

    Public Function HasValue(ByVal name As String) As Boolean
        Return HttpContext.Current.Request.Form(FieldName(name)) IsNot Nothing
    End Function

    Public Function GetUploadedFile(ByVal name As String) As HttpPostedFile
        Return HttpContext.Current.Request.Files(FieldName(name))
    End Function
End Class
