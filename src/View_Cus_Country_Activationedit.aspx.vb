' Serves an edit form for one row of the country activation table, keyed by CountryID. The outer
' page's Page_Load builds the inner page object. That object runs the login and permission checks
' in Page_Init, and Page_Main either shows the stored row or applies a posted update, then renders
' the row in edit mode. The table, Users and Language-related objects are shared with the parent
' page through properties. Status text passes between requests in three session-backed message
' properties that ShowMessage prints and then clears. Cleanup runs through Page_Terminate, either
' on an early exit with a URL or from Page_Unload via Dispose with none.
Imports System.Collections.Specialized
Imports System.Data.Common
Imports System.Data.SqlClient

Partial Public Class View_Cus_Country_Activationedit
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Order matters: Page_Init creates Security and ObjForm, and Page_Main relies on both.
    ''' CurrentPage is set before Page_Init, so the page object is already registered while
    ''' initialization runs.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        'Page init processing
        View_Cus_Country_Activation_edit = New cView_Cus_Country_Activation_edit(Me)
        CurrentPage = View_Cus_Country_Activation_edit
        View_Cus_Country_Activation_edit.Page_Init()

        'Page main processing
        Response.Buffer = True
        ' Response buffering, switched on just above, keeps output on the server, so
        ' Page_Terminate can still clear the response and redirect after Page_Main has started
        ' writing.
        ew_Header(False)
        View_Cus_Country_Activation_edit.Page_Main()

    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispose calls Page_Terminate with an empty URL, so at unload the connection and table
        ' objects are released without a redirect. The Nothing check covers requests where the
        ' object was never created.
        If Not View_Cus_Country_Activation_edit Is Nothing Then
            View_Cus_Country_Activation_edit.Dispose()
        End If
    End Sub

    ' Page object
    Public View_Cus_Country_Activation_edit As cView_Cus_Country_Activation_edit

''' <summary>
''' Page logic object. The table and Users objects it works on live on the parent page and are
''' reached through the properties below, so they are shared with the parent.
''' </summary>
Public Class cView_Cus_Country_Activation_edit
    Inherits AspNetMakerPage
    Implements IDisposable

    Private RsWrk As ArrayList
    Private drWrk As DbDataReader
    ''' <summary>
    ''' Scratch values for the user-name lookup in RenderRow. The filter, where clause, SQL text and
    ''' reader are rebuilt each time the view branch renders UserID_Active.
    ''' </summary>
    Private sSqlWrk As String
    Private sWhereWrk As String
    Private sFilterWrk As String
    Private arwrk As String()
    ''' <summary>
    ''' alwrk and odwrk hold the radio options built for IsActiveWebsite in the edit branch of
    ''' RenderRow.
    ''' </summary>
    Private alwrk As ArrayList
    Private odwrk As OrderedDictionary
    Private armultiwrk As String()

    Public PageHeader As String = "" ' Page header
    Public PageFooter As String = "" ' Page footer
    Public DbMasterFilter As String ' Master filter
    Public DbDetailFilter As String ' Detail filter

    ' Message
    Public Property Message() As String
        Get
            ' Returns the text collected in session so far, which may hold several messages.
            Return ew_Session("Travel_System_Centralized_Message")
        End Get
        Set(ByVal v As String)
            Dim msg As String = System.Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
            ' The stored text and v are passed to ew_AddMessage and the result is written back, so
            ' each assignment combines with earlier ones and does not replace them.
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
            ' Same combine-and-store pattern as Message, under its own session key.
            Dim msg As String = System.Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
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
            ' Same combine-and-store pattern, kept under the success key.
            Dim msg As String = System.Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
            ew_AddMessage(msg, v)
            ew_Session("Travel_System_Centralized_Success_Message") = msg
        End Set
    End Property

    ' Show message
    Public Sub ShowMessage()
        Dim sMessage, sSuccessMessage, sErrorMessage As String

        ' Get message
        sMessage = Message
        ' Message_Showing can rewrite the text by reference before it is tested. The type argument
        ' is empty for plain messages, and "success" or "failure" for the other two.
        Message_Showing(sMessage, "")
        If ew_NotEmpty(sMessage) Then ' Message in Session, display
            ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
            ' Clearing only after writing makes each message appear once. A message set during a
            ' request that ends in a redirect stays in session for the next page to show.
            ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
        End If

        ' Get success message
        sSuccessMessage = SuccessMessage
        Message_Showing(sSuccessMessage, "success")
        If ew_NotEmpty(sSuccessMessage) Then ' Message in Session, display
            ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
            ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
        End If

        ' Get error message
        sErrorMessage = FailureMessage
        Message_Showing(sErrorMessage, "failure")
        If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
            ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
            ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
        End If

    End Sub

    ' Page URL
    Public ReadOnly Property PageUrl() As String
        Get
            Dim sUrl As String = ew_CurrentPage() & "?"
            ' With token URLs on, the table variable is added as t=, which IsPageRequest compares
            ' later. The trailing ? or & lets callers append more parameters directly.
            If View_Cus_Country_Activation.UseTokenInUrl Then sUrl = sUrl & "t=" & View_Cus_Country_Activation.TableVar & "&"
            Return sUrl
        End Get
    End Property

    ' Show Page Header
    Public Sub ShowPageHeader()
        Dim sHeader As String = PageHeader
        Page_DataRendering(sHeader)
        If ew_NotEmpty(sHeader) Then ' Header exists, display
            ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End If
    End Sub

    ' Show Page Footer
    Public Sub ShowPageFooter()
        Dim sFooter As String = PageFooter
        Page_DataRendered(sFooter)
        If ew_NotEmpty(sFooter) Then ' Footer exists, display
            ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End If
    End Sub

    ' Validate page request
    Public Function IsPageRequest() As Boolean
        ' With tokens off, every request counts as meant for this page. Otherwise the form's t is
        ' checked first, and a non-empty query-string t overrides it, so a request with neither
        ' gives False.
        If View_Cus_Country_Activation.UseTokenInUrl Then
            Dim bPageRequest As Boolean = False
            If Not ObjForm Is Nothing Then
                bPageRequest = (View_Cus_Country_Activation.TableVar = ObjForm.GetValue("t"))
            End If
            If ew_Get("t") <> "" Then
                bPageRequest = (View_Cus_Country_Activation.TableVar = ew_Get("t"))
            End If
            Return bPageRequest
        Else
            Return True
        End If
    End Function

    ' Get page object
    Public ReadOnly Property AspNetPage() As View_Cus_Country_Activationedit
        Get
            ' m_ParentPage is stored as the base page type, and the cast expects the constructor
            ' to have received this page class.
            Return CType(m_ParentPage, View_Cus_Country_Activationedit)
        End Get
    End Property

    ' View_Cus_Country_Activation
    Public Property View_Cus_Country_Activation() As cView_Cus_Country_Activation
        Get
            ' Delegates to the parent page, so assigning it here, as the constructor does, also
            ' sets it on the parent.
            Return ParentPage.View_Cus_Country_Activation
        End Get
        Set(ByVal v As cView_Cus_Country_Activation)
            ParentPage.View_Cus_Country_Activation = v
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

    '
    ' Page class constructor
    '
    Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
        ' The parent must be assigned first, because the property accessors read ParentPage and
        ' the constructor uses them to test for existing objects.
        m_ParentPage = APage
        m_Page = Me

        ' Page ID
        m_PageID = "edit"

        ' Page object name
        m_PageObjName = "View_Cus_Country_Activation_edit"

        ' Page object type name
        m_PageObjTypeName = "cView_Cus_Country_Activation_edit"

        ' Language object
        If Language Is Nothing Then
            Language = New cLanguage(Me)
        End If

        ' Table object
        If View_Cus_Country_Activation Is Nothing Then
            ' New objects are created only when the parent does not already hold them, so existing
            ' table or Users instances are reused.
            View_Cus_Country_Activation = New cView_Cus_Country_Activation(Me)
        End If

        ' User table object
        If Users Is Nothing Then
            Users = New cUsers(Me)
        End If

        ' Table name (for backward compatibility)
        m_TableName = "View_Cus_Country_Activation"

        ' Initialize table object
        m_Table = View_Cus_Country_Activation
        ' The base-class field and CurrentTable both point at the same table object used
        ' throughout this page.
        CurrentTable = View_Cus_Country_Activation

        ' Open connection
        If Conn Is Nothing Then
            ' A connection is opened only if none exists. Page_Terminate disposes it at the end of
            ' the request.
            Conn = New cConnection
        End If
    End Sub

    '
    ' Initialize page
    '
    Public Sub Page_Init()

        ' Security
        Security = New cAdvancedSecurity(Me)
        ' An auto-login attempt comes before the check. Only a user who is still not logged in has
        ' the URL saved and is sent to login.aspx, and the redirect ends the request.
        If Not Security.IsLoggedIn Then Security.AutoLogin()
        If Not Security.IsLoggedIn Then
            Security.SaveLastUrl()
            Page_Terminate("login.aspx")
        End If

        ' Table permission loading event
        Security.TablePermission_Loading()
        ' The user level for this table is loaded between its two permission hooks. The login test
        ' is then repeated after loading.
        Security.LoadCurrentUserLevel(TableName)
        Security.TablePermission_Loaded()
        If Not Security.IsLoggedIn Then
            Security.SaveLastUrl()
            Page_Terminate("login.aspx")
        End If
        ' Users without edit rights go back to the list page, not to login.
        If Not Security.CanEdit Then
            Security.SaveLastUrl()
            Page_Terminate("View_Cus_Country_Activationlist.aspx")
        End If

        ' User ID loading event
        Security.UserID_Loading()
        ' The user ID is loaded only for a logged-in user, between its own pair of hooks.
        If Security.IsLoggedIn Then Security.LoadUserID()
        Security.UserID_Loaded()

        ' Create form object
        ObjForm = New cFormObj

        ' Global Page Loading event
        ParentPage.Page_Loading()

        ' Call Page Load event
        Page_Load()
    End Sub

    '
    ' Class terminate
    '
    Public Sub Dispose() Implements IDisposable.Dispose
        Page_Terminate("")
    End Sub

    '
    ' Page terminate
    '
    Public Sub Page_Terminate(ByVal url As String)

        ' Page Unload event
        Page_Unload()

        ' Global page unloaded event (in userfn.asp)
        ParentPage.Page_Unloaded()

        ' Go to URL if specified
        Dim sUrl As String = url
        ' Page_Redirecting receives the URL by reference and may change or blank it. The redirect
        ' below uses the result.
        Page_Redirecting(sUrl)

        ' Close connection
        Conn.Dispose()

        ' Unload all object
        View_Cus_Country_Activation.Dispose()
        ' The connection, table object and Users are disposed before any redirect.
        Users.Dispose()
        If ew_NotEmpty(sUrl) Then
            ' Buffered output is thrown away so no partial page goes out with the redirect.
            ' Response.Redirect also ends the request, so code after a Page_Terminate call with a
            ' URL does not run.
            System.Web.HttpContext.Current.Response.Clear()
            System.Web.HttpContext.Current.Response.Redirect(sUrl)
        End If
    End Sub

#Region "Page Main"
    '
    '  Page Main
    '
    Public Sub Page_Main()

        ' Load key from QueryString
        If ew_Get("CountryID") <> "" Then
            ' The key is taken from the query string whenever present, before any posted values
            ' are read.
            View_Cus_Country_Activation.CountryID.QueryStringValue = ew_Get("CountryID")
        End If

        ' Process form if post back
        ' A posted a_edit marks a postback. Its value becomes the action code, and "U" performs
        ' the update.
        If ObjForm.GetValue("a_edit") <> "" Then
            View_Cus_Country_Activation.CurrentAction = ObjForm.GetValue("a_edit") ' Get action code
            ' Posted values are loaded before validation, so a failed check can still redisplay
            ' what the user typed.
            LoadFormValues() ' Get form values

            ' Validate form
            If Not ValidateForm() Then
                ' Failed validation clears the action, so neither case of the Select below runs.
                ' RestoreFormValues reloads the row and then puts the posted values back for
                ' redisplay.
                View_Cus_Country_Activation.CurrentAction = ""
                FailureMessage = gsFormError
                View_Cus_Country_Activation.EventCancelled = True
                RestoreFormValues()
            End If
        Else
            ' Without a postback the action is "I", which only loads the stored row.
            View_Cus_Country_Activation.CurrentAction = "I" ' Display record
        End If

        ' Check if valid key
        If ew_Empty(View_Cus_Country_Activation.CountryID.CurrentValue) Then
            ' An empty key at this point leaves nothing to edit, so the request goes back to the
            ' list page.
            Page_Terminate("View_Cus_Country_Activationlist.aspx")
        End If

        ' Perform action based on action code
        Select Case View_Cus_Country_Activation.CurrentAction
            Case "I" ' Get a record to display
                If Not LoadRow() Then ' Load record based on key
                    ' The NoRecord text is kept in session, so the list page shows it after the
                    ' redirect.
                    FailureMessage = Language.Phrase("NoRecord") ' Set no record message
                    Page_Terminate("View_Cus_Country_Activationlist.aspx") ' Return to list
                End If
            Case "U" ' Update
                View_Cus_Country_Activation.SendEmail = True ' Send email on update success
                If EditRow() Then ' Update record based on key
                    SuccessMessage = Language.Phrase("UpdateSuccess") ' Update success
                    ' On success the redirect goes to the table's ReturnUrl and carries the
                    ' UpdateSuccess message in session.
                    Page_Terminate(View_Cus_Country_Activation.ReturnUrl) ' Return to caller
                Else
                    ' A failed update keeps the user on the form, redisplayed with the posted
                    ' values.
                    View_Cus_Country_Activation.EventCancelled = True ' Event cancelled
                    RestoreFormValues() ' Restore form values if update failed
                End If
        End Select

        ' Render the record
        View_Cus_Country_Activation.RowType = 3 ' Render as Edit
        ' RowType is set to 3 here on every path that reaches it, including after failed
        ' validation or update. The attributes are reset before RenderRow fills them again.
        View_Cus_Country_Activation.ResetAttrs()
        RenderRow()
    End Sub

    '
    ' Get upload files
    '
    Public Sub GetUploadFiles()
        Dim bPostBack As Boolean
        Dim index As Integer = ObjForm.Index ' Save form index
        ObjForm.Index = 0
        bPostBack = ew_NotEmpty(ObjForm.GetValue("a_confirm")) ' Postback from confirm page
        ObjForm.Index = index ' Restore form index
    End Sub

    ' Load form values
    Public Sub LoadFormValues()

        ' Load from form
        If Not View_Cus_Country_Activation.Name_Unused.FldIsDetailKey Then View_Cus_Country_Activation.Name_Unused.FormValue = ObjForm.GetValue("x_Name_Unused")
        ' A field flagged as a detail key is left alone, so its value is not taken from the posted
        ' form.
        If Not View_Cus_Country_Activation.IsActiveWebsite.FldIsDetailKey Then View_Cus_Country_Activation.IsActiveWebsite.FormValue = ObjForm.GetValue("x_IsActiveWebsite")
        If Not View_Cus_Country_Activation.UserID_Active.FldIsDetailKey Then View_Cus_Country_Activation.UserID_Active.FormValue = ObjForm.GetValue("x_UserID_Active")
        If Not View_Cus_Country_Activation.Date_Active.FldIsDetailKey Then
            ' Date_Active arrives in display format 11 and is converted back only when the field
            ' was actually posted. This matches the ew_FormatDateTime call with 11 used when the
            ' date is shown.
            View_Cus_Country_Activation.Date_Active.FormValue = ObjForm.GetValue("x_Date_Active")

            ' Convert date in EW_DATE_FORMAT back to standard format
            If ObjForm.HasValue("x_Date_Active") Then View_Cus_Country_Activation.Date_Active.CurrentValue = ew_UnformatDateTime(View_Cus_Country_Activation.Date_Active.CurrentValue, 11)
        End If
        If Not View_Cus_Country_Activation.AgentID.FldIsDetailKey Then View_Cus_Country_Activation.AgentID.FormValue = ObjForm.GetValue("x_AgentID")
        ' CountryID is also read from the posted form, in addition to the query-string key.
        If Not View_Cus_Country_Activation.CountryID.FldIsDetailKey Then View_Cus_Country_Activation.CountryID.FormValue = ObjForm.GetValue("x_CountryID")
    End Sub

    ' Restore form values
    Public Sub RestoreFormValues()
        ' LoadRow runs first, then each posted value replaces the loaded current value, so the
        ' redisplayed form shows the user's input.
        LoadRow()
        View_Cus_Country_Activation.Name_Unused.CurrentValue = View_Cus_Country_Activation.Name_Unused.FormValue
        View_Cus_Country_Activation.IsActiveWebsite.CurrentValue = View_Cus_Country_Activation.IsActiveWebsite.FormValue
        View_Cus_Country_Activation.UserID_Active.CurrentValue = View_Cus_Country_Activation.UserID_Active.FormValue
        View_Cus_Country_Activation.Date_Active.CurrentValue = View_Cus_Country_Activation.Date_Active.FormValue
        ' Here the date is unformatted from format 11 without checking whether it was posted.
        View_Cus_Country_Activation.Date_Active.CurrentValue = ew_UnformatDateTime(View_Cus_Country_Activation.Date_Active.CurrentValue, 11)
        View_Cus_Country_Activation.AgentID.CurrentValue = View_Cus_Country_Activation.AgentID.FormValue
        View_Cus_Country_Activation.CountryID.CurrentValue = View_Cus_Country_Activation.CountryID.FormValue
    End Sub
#End Region

#Region " Load Row"
    '
    ' Load row based on key values
    '
    Public Function LoadRow() As Boolean
        Dim dr As SqlDataReader = Nothing
        ' Row_Selecting can change the key filter before it becomes the current filter that the
        ' table's SQL is built from.
        Dim filter As String = View_Cus_Country_Activation.KeyFilter
        View_Cus_Country_Activation.Row_Selecting(filter)
        View_Cus_Country_Activation.CurrentFilter = filter
        Dim sSql As String = View_Cus_Country_Activation.SQL
        Try
            ' The temporary reader is closed in Finally on every path, including a failed query.
            ' An exception becomes the failure message and a False result.
            dr = Conn.GetTempDataReader(sSql)
            ' Only the first matching row is read.
            If Not dr.Read() Then  ' No record found
                LoadRow = False
            Else
                LoadRowValues(dr) ' Load row values
                LoadRow = True
            End If
        Catch ex As Exception
            FailureMessage = ex.Message
            LoadRow = False
        Finally
            Conn.CloseTempDataReader()
        End Try
    End Function

    '
    ' Load row values from recordset
    '
    Public Sub LoadRowValues(ByRef dr As SqlDataReader)
        ' A Nothing reader leaves all field values unchanged.
        If dr Is Nothing Then
            Exit Sub
        End If
        Dim row As OrderedDictionary = Conn.GetRow(dr)
        ' Row_Selected sees the raw row dictionary before its values are copied into the fields.
        View_Cus_Country_Activation.Row_Selected(row)
        View_Cus_Country_Activation.CountryID.DbValue = row.Item("CountryID")
        View_Cus_Country_Activation.Name_Unused.DbValue = row.Item("Name_Unused")
        ' IsActiveWebsite is normalized to the strings "1" and "0". These are the values the edit
        ' radio options use and the view branch compares against.
        View_Cus_Country_Activation.IsActiveWebsite.DbValue = IIf(ew_ConvertToBool(row.Item("IsActiveWebsite")), "1", "0")
        View_Cus_Country_Activation.UserID_Active.DbValue = row.Item("UserID_Active")
        View_Cus_Country_Activation.Date_Active.DbValue = row.Item("Date_Active")
        View_Cus_Country_Activation.AgentID.DbValue = row.Item("AgentID")
    End Sub
#End Region

#Region " Render Row"
    '
    ' Render row values based on field settings
    '
    Public Sub RenderRow()

        ' Call Row Rendering event
        View_Cus_Country_Activation.Row_Rendering()

        '
        '  View_Cus_Country_Activation
        '
        If View_Cus_Country_Activation.RowType = 1 Then ' View row

            ' CountryID
            View_Cus_Country_Activation.CountryID.ViewValue = View_Cus_Country_Activation.CountryID.CurrentValue
            View_Cus_Country_Activation.CountryID.ViewCustomAttributes = ""

            ' Name_Unused
            View_Cus_Country_Activation.Name_Unused.ViewValue = View_Cus_Country_Activation.Name_Unused.CurrentValue
            View_Cus_Country_Activation.Name_Unused.ViewCustomAttributes = ""

            ' IsActiveWebsite
            If System.Convert.ToString(View_Cus_Country_Activation.IsActiveWebsite.CurrentValue) = "1" Then
                ' In view mode "1" shows FldTagCaption(1) and any other value, including empty,
                ' shows FldTagCaption(2). An empty caption falls back to Y or N.
                View_Cus_Country_Activation.IsActiveWebsite.ViewValue = IIf(View_Cus_Country_Activation.IsActiveWebsite.FldTagCaption(1) <> "", View_Cus_Country_Activation.IsActiveWebsite.FldTagCaption(1), "Y")
            Else
                View_Cus_Country_Activation.IsActiveWebsite.ViewValue = IIf(View_Cus_Country_Activation.IsActiveWebsite.FldTagCaption(2) <> "", View_Cus_Country_Activation.IsActiveWebsite.FldTagCaption(2), "N")
            End If
            View_Cus_Country_Activation.IsActiveWebsite.ViewCustomAttributes = ""

            ' UserID_Active
            If ew_NotEmpty(View_Cus_Country_Activation.UserID_Active.CurrentValue) Then
                ' A non-empty user ID is shown as the FullName from the Users table. If no user
                ' row matches, the raw ID is shown; an empty ID shows as DBNull.
                sFilterWrk = "[UserID] = " & ew_AdjustSql(View_Cus_Country_Activation.UserID_Active.CurrentValue) & ""
                sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    ' Each non-empty filter part is wrapped in parentheses and joined with AND, so
                    ' here the where clause is the single UserID condition.
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then
                    sSqlWrk += " WHERE " & sWhereWrk
                End If
                drWrk = Conn.GetTempDataReader(sSqlWrk)
                If drWrk.Read() Then
                    View_Cus_Country_Activation.UserID_Active.ViewValue = drWrk("FullName")
                Else
                    View_Cus_Country_Activation.UserID_Active.ViewValue = View_Cus_Country_Activation.UserID_Active.CurrentValue
                End If
                ' The temporary reader is closed whether or not a name was found.
                Conn.CloseTempDataReader()
            Else
                View_Cus_Country_Activation.UserID_Active.ViewValue = DBNull.Value
            End If
            View_Cus_Country_Activation.UserID_Active.ViewCustomAttributes = ""

            ' Date_Active
            View_Cus_Country_Activation.Date_Active.ViewValue = View_Cus_Country_Activation.Date_Active.CurrentValue
            ' Format 11 is the same code LoadFormValues and RestoreFormValues use to convert the
            ' date back.
            View_Cus_Country_Activation.Date_Active.ViewValue = ew_FormatDateTime(View_Cus_Country_Activation.Date_Active.ViewValue, 11)
            View_Cus_Country_Activation.Date_Active.ViewCustomAttributes = ""

            ' AgentID
            View_Cus_Country_Activation.AgentID.ViewValue = View_Cus_Country_Activation.AgentID.CurrentValue
            View_Cus_Country_Activation.AgentID.ViewCustomAttributes = ""

            ' Name_Unused
            View_Cus_Country_Activation.Name_Unused.LinkCustomAttributes = ""
            ' View-mode fields carry no links or tooltips.
            View_Cus_Country_Activation.Name_Unused.HrefValue = ""
            View_Cus_Country_Activation.Name_Unused.TooltipValue = ""

            ' IsActiveWebsite
            View_Cus_Country_Activation.IsActiveWebsite.LinkCustomAttributes = ""
            View_Cus_Country_Activation.IsActiveWebsite.HrefValue = ""
            View_Cus_Country_Activation.IsActiveWebsite.TooltipValue = ""

            ' UserID_Active
            View_Cus_Country_Activation.UserID_Active.LinkCustomAttributes = ""
            View_Cus_Country_Activation.UserID_Active.HrefValue = ""
            View_Cus_Country_Activation.UserID_Active.TooltipValue = ""

            ' Date_Active
            View_Cus_Country_Activation.Date_Active.LinkCustomAttributes = ""
            View_Cus_Country_Activation.Date_Active.HrefValue = ""
            View_Cus_Country_Activation.Date_Active.TooltipValue = ""

            ' AgentID
            View_Cus_Country_Activation.AgentID.LinkCustomAttributes = ""
            View_Cus_Country_Activation.AgentID.HrefValue = ""
            View_Cus_Country_Activation.AgentID.TooltipValue = ""
        ElseIf View_Cus_Country_Activation.RowType = 3 Then ' Edit row
            ' Name_Unused
            View_Cus_Country_Activation.Name_Unused.EditCustomAttributes = ""
            ' In edit mode only Name_Unused, IsActiveWebsite and AgentID get edit values.
            ' UserID_Active and Date_Active get none, because EditRow sets those columns itself.
            View_Cus_Country_Activation.Name_Unused.EditValue = View_Cus_Country_Activation.Name_Unused.CurrentValue
            View_Cus_Country_Activation.Name_Unused.ViewCustomAttributes = ""

            ' IsActiveWebsite
            View_Cus_Country_Activation.IsActiveWebsite.EditCustomAttributes = ""
            alwrk = New ArrayList
            odwrk = New OrderedDictionary
            ' Each option is an ordered pair in which key "0" holds the stored value and key "1"
            ' its caption. The first entry is ("1", caption or "Yes") and the second is ("0",
            ' caption or "No").
            odwrk.Add("0", "1")
            odwrk.Add("1", IIf(ew_NotEmpty(View_Cus_Country_Activation.IsActiveWebsite.FldTagCaption(1)), View_Cus_Country_Activation.IsActiveWebsite.FldTagCaption(1), "Yes"))
            alwrk.Add(odwrk) ' Add to array
            odwrk = New OrderedDictionary
            odwrk.Add("0", "0")
            odwrk.Add("1", IIf(ew_NotEmpty(View_Cus_Country_Activation.IsActiveWebsite.FldTagCaption(2)), View_Cus_Country_Activation.IsActiveWebsite.FldTagCaption(2), "No"))
            alwrk.Add(odwrk) ' Add to array
            ' The whole option list, not a single value, becomes the EditValue.
            View_Cus_Country_Activation.IsActiveWebsite.EditValue = alwrk

            ' AgentID
            View_Cus_Country_Activation.AgentID.EditCustomAttributes = ""
            ' AgentID is HTML-encoded before it goes into the edit value.
            View_Cus_Country_Activation.AgentID.EditValue = ew_HtmlEncode(View_Cus_Country_Activation.AgentID.CurrentValue)

            ' Name_Unused
            View_Cus_Country_Activation.Name_Unused.HrefValue = ""

            ' IsActiveWebsite
            View_Cus_Country_Activation.IsActiveWebsite.HrefValue = ""

            ' UserID_Active
            View_Cus_Country_Activation.UserID_Active.HrefValue = ""

            ' Date_Active
            View_Cus_Country_Activation.Date_Active.HrefValue = ""

            ' AgentID
            View_Cus_Country_Activation.AgentID.HrefValue = ""
        End If

        ' Set up field titles for add, edit and search rows
        If View_Cus_Country_Activation.RowType = 2 OrElse View_Cus_Country_Activation.RowType = 3 OrElse View_Cus_Country_Activation.RowType = 4 Then
            ' Field titles are set up only for add, edit and search rows, which are types 2, 3 and
            ' 4.
            View_Cus_Country_Activation.SetupFieldTitles()
        End If

        ' Call Row Rendered event
        If View_Cus_Country_Activation.RowType <> 6 Then
            ' Row_Rendered fires for every row type except 6.
            View_Cus_Country_Activation.Row_Rendered()
        End If
    End Sub
#End Region

    '
    ' Validate form
    '
    Public Function ValidateForm() As Boolean

        ' Initialize form error message
        gsFormError = ""
        ' The error text is cleared first, so no earlier error carries over. The outcome then
        ' comes from Form_CustomValidate, whose error text is merged into gsFormError for
        ' Page_Main to show as the failure message.
        Dim bValidate As Boolean = ew_Empty(gsFormError)
        Dim sFormCustomError As String = ""
        bValidate = bValidate AndAlso Form_CustomValidate(sFormCustomError)
        ew_AddMessage(gsFormError, sFormCustomError)
        ValidateForm = bValidate

    End Function

#Region "Update"
    '
    ' Update record based on key values
    '
    Public Function EditRow() As Boolean
        ' rsnew collects only the columns to write. The old row is kept for the Row_Updating and
        ' Row_Updated hooks.
        Dim rsnew As OrderedDictionary
        Dim row As OrderedDictionary = Nothing

        ' Call Row Updating event
        Dim bUpdateRow As Boolean = True
        Dim bEditRow As Boolean = False

        rsnew = New OrderedDictionary

        ' Load old rows for notification purpose (single update)
        Dim sFilter As String = View_Cus_Country_Activation.KeyFilter
        ' The current row is read with the same key filter, but without the Row_Selecting hook
        ' that LoadRow calls.
        View_Cus_Country_Activation.CurrentFilter = sFilter
        Dim sSql As String = View_Cus_Country_Activation.SQL

        Dim rs As SqlDataReader = Nothing

        Try
            ' Unlike LoadRow, this uses a plain reader, so every exit path below closes it
            ' explicitly.
            rs = Conn.GetDataReader(sSql)
        Catch ex As Exception
            FailureMessage = ex.Message
            If rs IsNot Nothing Then rs.Close()
            Return False ' Update Failed
        End Try

        ' A missing row returns False without setting a failure message.
        If rs.Read() = False Then
            rs.Close()
            Return False
        Else
            Try
                ' Only three columns are written. The posted IsActiveWebsite flag is converted to
                ' Boolean and passed with a DBNull default and the field's ReadOnly flag.
                ' UserID_Active and Date_Active ignore posted input and take the current user ID
                ' and the current time.
                row = Conn.GetRow(rs)

                ' IsActiveWebsite
                View_Cus_Country_Activation.IsActiveWebsite.SetDbValue(rsnew, ew_ConvertToBool(View_Cus_Country_Activation.IsActiveWebsite.CurrentValue), DBNull.Value, View_Cus_Country_Activation.IsActiveWebsite.ReadOnly)

                ' UserID_Active
                View_Cus_Country_Activation.UserID_Active.DbValue = CurrentUserID()
                rsnew("UserID_Active") = View_Cus_Country_Activation.UserID_Active.DbValue

                ' Date_Active
                View_Cus_Country_Activation.Date_Active.DbValue = ew_CurrentDateTime()
                rsnew("Date_Active") = View_Cus_Country_Activation.Date_Active.DbValue
            Catch ex As Exception
                FailureMessage = ex.Message
                rs.Close()
                Return False ' Update Failed
            End Try
            ' The reader is closed before the update runs.
            rs.Close()

            ' Call Row Update Event
            bUpdateRow = View_Cus_Country_Activation.Row_Updating(row, rsnew)
            If bUpdateRow Then
                Try
                    ' Update returns the affected-row count, and any count above zero is success.
                    ' An empty rsnew counts as success without touching the database.
                    If rsnew.Count > 0 Then
                        bEditRow = View_Cus_Country_Activation.Update(rsnew) > 0
                    Else
                        bEditRow = True ' No field to update
                    End If
                Catch ex As Exception
                    FailureMessage = ex.Message
                    ' An exception during the update becomes the failure message.
                    Return False ' Update Failed
                End Try
            Else
                ' A cancel message from the hook is used once and then cleared. Otherwise the
                ' generic UpdateCancelled phrase is shown.
                If View_Cus_Country_Activation.CancelMessage <> "" Then
                    FailureMessage = View_Cus_Country_Activation.CancelMessage
                    View_Cus_Country_Activation.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("UpdateCancelled")
                End If

                bEditRow = False
            End If

            ' Call Row_Updated event
            If bEditRow Then
                ' Row_Updated fires only after a successful update.
                View_Cus_Country_Activation.Row_Updated(row, rsnew)
            End If
            EditRow = bEditRow
        End If

    End Function
#End Region

    ' Page Load
    Public Sub Page_Load()

    End Sub

    ' Page Unload
    Public Sub Page_Unload()

    End Sub

    ' Page Redirecting
    Public Sub Page_Redirecting(ByRef url As String)

    End Sub

    ' Message Showing
    Public Sub Message_Showing(ByRef msg As String, ByVal type As String)

    End Sub

    ' Page Data Rendering event
    Public Sub Page_DataRendering(ByRef header As String)

    End Sub

    ' Page Data Rendered event
    Public Sub Page_DataRendered(ByRef footer As String)

    End Sub

    ' Form Custom Validate event
    Public Function Form_CustomValidate(ByRef CustomError As String) As Boolean

        ' Return error message in CustomError
        Form_CustomValidate = True
    End Function
End Class
End Class
