' Edits a single WebsiteInfo record, picked by the WebsiteInfoID query-string key, including an
' uploaded Logo file. The outer page's Page_Load builds the inner cWebsiteInfo_edit object, runs
' Page_Init for login and edit-permission checks, then runs Page_Main. Page_Main either loads the
' row for display (action "I") or, on a post, reads the form and upload, validates it and calls
' EditRow, which writes the changes, stamps UserID_Edit and Date_Edit, and saves or deletes logo
' files. The table and connection objects live on the parent page, and success or failure texts
' are kept in session until ShowMessage writes them. Every exit, with or without a redirect, goes
' through Page_Terminate, which runs the unload hooks and disposes the connection and both table
' objects.
Partial Public Class WebsiteInfoedit
    Inherits AspNetMaker9_Travel_System_Centralized
    ''' <summary>
    ''' Assigned fresh in each Page_Load and read again by Page_Unload for disposal; the Nothing
    ''' check in Page_Unload covers a request where Page_Load never assigned it.
    ''' </summary>
    Public WebsiteInfo_edit As cWebsiteInfo_edit

    ' Page load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The page object is created before anything else because its constructor sets up the
        ' language, table and connection objects that Page_Init and Page_Main use; CurrentPage is
        ' set before Page_Init, so the security steps already run with this object as the current
        ' page.
        WebsiteInfo_edit = New cWebsiteInfo_edit(Me)
        CurrentPage = WebsiteInfo_edit
        WebsiteInfo_edit.Page_Init()
        ' Output is buffered from here on, which lets Page_Terminate's Response.Clear discard
        ' anything already written before it redirects.
        Response.Buffer = True

        ew_Header(False)

        ' Reached only when Page_Init did not redirect, because Response.Redirect with a URL ends
        ' the response; a visitor who is not logged in or cannot edit never gets here.
        WebsiteInfo_edit.Page_Main()
    End Sub

    ' Page unload
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispose ends in Page_Terminate with an empty URL, so unloading cleans up without
        ' redirecting.
        If WebsiteInfo_edit IsNot Nothing Then
            WebsiteInfo_edit.Dispose()
        End If
    End Sub

    ' Page class
    Public Class cWebsiteInfo_edit
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Lookup work variables
        Dim RsWrk As System.Collections.ArrayList
        ''' <summary>
        ''' drWrk, sSqlWrk, sWhereWrk and sFilterWrk are scratch state shared by the two user-name
        ''' lookups in RenderRow, and each lookup resets them before use.
        ''' </summary>
        Dim drWrk As System.Data.Common.DbDataReader
        Dim sSqlWrk As String
        Dim sWhereWrk As String
        Dim sFilterWrk As String
        Dim arwrk() As String
        Dim alwrk As System.Collections.ArrayList
        Dim odwrk As System.Collections.Specialized.OrderedDictionary
        Dim armultiwrk() As String

        ' Master/detail filters
        Public DbMasterFilter As String
        Public DbDetailFilter As String

        ' Message
        Public Property Message() As String
            Get
                ' Reading does not clear the stored text; only ShowMessage empties the session
                ' entry, after writing it.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' Setting appends instead of replacing: the stored text is read (Convert.ToString
                ' gives an empty string when nothing is stored), ew_AddMessage adds v to it, and
                ' the result is stored back, so two failures in one request both stay in the text.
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
                ' Same append-and-store pattern as Message, under its own session key; this is why
                ' LoadRow's exception text and Page_Main's NoRecord phrase can end up together in
                ' one failure message.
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
                ' Same append-and-store pattern under the success key; Page_Main sets it just
                ' before redirecting to ReturnUrl, so the session carries it to the next page.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        ' Display message
        Sub ShowMessage()
            ' Each of the three messages goes through the same steps: it is read from session,
            ' passed by reference to Message_Showing with its type ("", "success" or "failure"),
            ' written inside a paragraph with its own CSS class if the result is non-empty, and
            ' then removed from session.
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ' The session entry is cleared only when the text to show, after Message_Showing,
                ' is non-empty, so a stored message appears exactly once, even across a redirect.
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
                ' The result always ends in "?" or "&" so a caller can append "key=value"; for
                ' example, if ew_CurrentPage returns "WebsiteInfoedit.aspx" and TableVar is
                ' "WebsiteInfo", token mode yields "WebsiteInfoedit.aspx?t=WebsiteInfo&".
                Dim sUrl As String = ew_CurrentPage() & "?"
                If WebsiteInfo.UseTokenInUrl Then sUrl &= "t=" & WebsiteInfo.TableVar & "&" ' add page token
                Return sUrl
            End Get
        End Property

        Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            ' Page_DataRendering gets the header by reference and may replace it; only a non-empty
            ' result is written, wrapped in a paragraph with the aspnetmaker class.
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        ' Show Page Footer
        Public PageFooter As String = ""

        Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            ' Same pattern as ShowPageHeader, with Page_DataRendered as the hook that may rewrite
            ' the footer.
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            ' Without URL tokens every request counts as valid. With tokens, the form's "t" is
            ' checked first and a non-empty query-string "t" then overrides it: a matching form
            ' token with a different query token gives False, and no token at all also gives
            ' False.
            If WebsiteInfo.UseTokenInUrl Then
                Dim bValidRequest As Boolean = False
                If objForm IsNot Nothing Then
                    bValidRequest = (WebsiteInfo.TableVar = objForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    bValidRequest = (WebsiteInfo.TableVar = ew_Get("t"))
                End If
                Return bValidRequest
            End If
            Return True
        End Function

        ' Get page object
        Public ReadOnly Property AspNetPage() As WebsiteInfoedit
            Get
                ' m_ParentPage is the page handed to the constructor; the cast holds when that
                ' page is a WebsiteInfoedit, as it is when the outer Page_Load creates this
                ' object.
                Return CType(m_ParentPage, WebsiteInfoedit)
            End Get
        End Property

        ' WebsiteInfo
        Public Property WebsiteInfo() As cWebsiteInfo
            Get
                ' The table object is stored on the parent page, not here, so the instance the
                ' constructor creates or reuses is the same one the outer page and other code on
                ' it see.
                Return ParentPage.WebsiteInfo
            End Get
            Set(ByVal v As cWebsiteInfo)
                ParentPage.WebsiteInfo = v
            End Set
        End Property

        ' Users
        Public Property Users() As cUsers
            Get
                ' Users is held on the parent page in the same way as WebsiteInfo; here it is only
                ' created and disposed, and RenderRow reads user names with direct SQL instead.
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        ' Constructor
        Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' APage becomes the parent page before the null checks below, because the WebsiteInfo
            ' and Users properties read and write through ParentPage.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "edit"
            m_PageObjName = "WebsiteInfo_edit"  ' Page object name
            m_PageObjTypeName = "cWebsiteInfo_edit"

            ' Language object
            If Language Is Nothing Then
                ' Language, WebsiteInfo, Users and Conn are each created only when not already
                ' set, so objects that already exist are reused instead of replaced.
                Language = New cLanguage(Me)
            End If

            ' Table object (WebsiteInfo)
            If WebsiteInfo Is Nothing Then
                WebsiteInfo = New cWebsiteInfo(Me)
            End If

            ' Table object (Users)
            If Users Is Nothing Then
                Users = New cUsers(Me)
            End If

            ' Table name
            m_TableName = "WebsiteInfo"

            ' Table object (WebsiteInfo)
            m_Table = WebsiteInfo
            ' m_Table and CurrentTable both point at the WebsiteInfo object, and TableName
            ' "WebsiteInfo" is what Page_Init passes to LoadCurrentUserLevel.
            CurrentTable = WebsiteInfo

            ' Open connection
            If Conn Is Nothing Then
                ' The connection opened or reused here is disposed in Page_Terminate along with
                ' both table objects.
                Conn = New cConnection
            End If
        End Sub

        ' Page_Init
        Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' An auto-login is tried before the first login check; when both fail, the current URL
            ' is saved and the visitor is sent to login.aspx.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            ' Permissions for the "WebsiteInfo" table are loaded between the two permission hooks,
            ' and CanEdit below depends on them.
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A logged-in user without edit rights is sent to the list page rather than the login
            ' page, after the current URL is saved.
            If Not Security.CanEdit Then
                Security.SaveLastUrl()
                Page_Terminate("WebsiteInfolist.aspx")
            End If

            ' User ID
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in session; after this, the form object and
            ' the hooks set up just below exist before Page_Main reads posted values.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            objForm = New cFormObj

            ' Global page loading event
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()

        End Sub

        ' Dispose
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Cleanup without a redirect: the empty URL makes Page_Terminate skip
            ' Response.Redirect.
            Page_Terminate("")
        End Sub

        ' Page Unload event
        Public Sub Page_Terminate(ByVal url As String)
            ' The order is fixed: the page's own unload hook, then the parent's Page_Unloaded,
            ' then Page_Redirecting, then disposal of the connection and both table objects, and
            ' the redirect last.
            Page_Unload()

            ' Global page unloaded event (in userfn*.vb)
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Dim sUrl As String = url
            ' Page_Redirecting gets the URL by reference, so it can change the target or blank it,
            ' and a blank URL means no redirect.
            Page_Redirecting(sUrl)

            ' Close Connection
            Conn.Dispose()

            ' Clean up database object
            WebsiteInfo.Dispose()

            ' Clean up database object
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sUrl) Then
                ' Buffered output is thrown away so the redirect response carries no partial page;
                ' Redirect then ends the response.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(sUrl)
            End If
        End Sub

        ' Page main
        Sub Page_Main()

            ' Load key from QueryString
            If (ew_Get("WebsiteInfoID") <> "") Then
                ' Page_Main reads the key from the query string, decides the action (a posted
                ' a_edit code, otherwise "I" to display), checks the key, then loads or updates
                ' the row and finally renders the edit form. The render step runs whenever no
                ' redirect happened: on display, on failed validation and on a failed update.
                WebsiteInfo.WebsiteInfoID.QueryStringValue = ew_Get("WebsiteInfoID")
            End If

            ' Process form if post back
            If objForm.GetValue("a_edit") <> "" Then
                ' The posted a_edit value becomes the action code; "U" leads to EditRow below, and
                ' any other value matches no Case and only re-renders.
                WebsiteInfo.CurrentAction = objForm.GetValue("a_edit") ' Get action code
                ' Form values and the logo upload are read before ValidateForm, which checks
                ' Logo.Upload.FileName and FileSize that GetUploadFiles fills in.
                LoadFormValues() ' Get form values

                ' Validate form
                If Not ValidateForm() Then
                    ' Clearing the action means neither Case runs; the form errors are appended to
                    ' FailureMessage and the form is rebuilt from the posted values.
                    WebsiteInfo.CurrentAction = "" ' Form error, reset action
                    FailureMessage = gsFormError
                    WebsiteInfo.EventCancelled = True
                    RestoreFormValues() ' Restore form values
                End If
            Else
                ' A plain GET, without a_edit, displays the stored record.
                WebsiteInfo.CurrentAction = "I" ' Display record
            End If

            ' Check if valid key
            If (ew_Empty(WebsiteInfo.WebsiteInfoID.CurrentValue)) Then
                ' The key is checked only after any posted form has been read; an empty key sends
                ' the visitor back to the list page.
                Page_Terminate("WebsiteInfolist.aspx") ' Invalid key, return to list
            End If

            ' Perform action based on action code
            Select Case WebsiteInfo.CurrentAction
                Case "I" ' Get a record to display
                    ' LoadRow returns False both for a missing row and for a query error; in
                    ' either case NoRecord is appended and the visitor returns to the list.
                    If Not LoadRow() Then ' Load record based on key
                        FailureMessage = Language.Phrase("NoRecord") ' No record found
                        Page_Terminate("WebsiteInfolist.aspx") ' No matching record, return to list
                    End If
                Case "U" ' Update

                    WebsiteInfo.SendEmail = True ' Send email on update success
                    ' On success the success phrase is stored in session and the page redirects to
                    ' ReturnUrl. On failure EditRow has already set FailureMessage, and
                    ' RestoreFormValues puts the user's input back over the reloaded row.
                    If EditRow() Then ' Update record based on key
                        SuccessMessage = Language.Phrase("UpdateSuccess") ' Update success
                        Page_Terminate(WebsiteInfo.ReturnUrl) ' Return to caller
                    Else
                        WebsiteInfo.EventCancelled = True
                        RestoreFormValues() ' Restore form values
                    End If
            End Select

            ' Render the record
            WebsiteInfo.RowType = 3 ' Render as Edit
            ' Setting RowType to 3 before RenderRow selects RenderRow's edit branch; ResetAttrs
            ' runs first, so attributes left from an earlier render do not carry over.
            WebsiteInfo.ResetAttrs()
            RenderRow()
        End Sub

        ' Get upload files
        Sub GetUploadFiles()
            ' a_confirm is read at form index 0 whatever row index is current; the saved index is
            ' put back afterwards so the upload below uses the caller's index.
            Dim confirmPage As Boolean
            Dim index As Integer
            index = objForm.Index
            objForm.Index = 0
            confirmPage = ew_NotEmpty(objForm.GetValue("a_confirm"))
            objForm.Index = index

            ' Get upload files
            WebsiteInfo.Logo.Upload.Index = objForm.Index
            ' The stored database value is restored from session on both paths, before deciding
            ' where the new file comes from.
            WebsiteInfo.Logo.Upload.RestoreDbFromSession()
            If confirmPage Then
                ' On a confirmation post the earlier upload is taken from session instead of the
                ' request.
                WebsiteInfo.Logo.Upload.RestoreFromSession()
            Else
                WebsiteInfo.Logo.Upload.SetForm(objForm)
                ' A failed upload writes the upload's message, runs cleanup without a redirect,
                ' and ends the response, so Page_Main does not continue.
                If Not WebsiteInfo.Logo.Upload.UploadFile() Then
                    ew_Write(WebsiteInfo.Logo.Upload.Message)
                    Page_Terminate("")
                    ew_End()
                End If
                ' The accepted upload is saved to session, where it stays until EditRow calls
                ' RemoveFromSession, and its file name becomes Logo's current value.
                WebsiteInfo.Logo.Upload.SaveToSession()
                WebsiteInfo.Logo.CurrentValue = WebsiteInfo.Logo.Upload.FileName
            End If
        End Sub

        ' Load form values
        Sub LoadFormValues()
            ' Get upload data
            GetUploadFiles()

            ' Load from form
            If Not WebsiteInfo.WebsiteName_AR.FldIsDetailKey Then
                ' Every field flagged FldIsDetailKey is skipped, so it keeps its existing value;
                ' Logo is not read here because GetUploadFiles above already handles it.
                WebsiteInfo.WebsiteName_AR.FormValue = objForm.GetValue("x_WebsiteName_AR")
            End If
            If Not WebsiteInfo.WebsiteName_EN.FldIsDetailKey Then
                WebsiteInfo.WebsiteName_EN.FormValue = objForm.GetValue("x_WebsiteName_EN")
            End If
            If Not WebsiteInfo.AddressAR.FldIsDetailKey Then
                WebsiteInfo.AddressAR.FormValue = objForm.GetValue("x_AddressAR")
            End If
            If Not WebsiteInfo.AddressEN.FldIsDetailKey Then
                WebsiteInfo.AddressEN.FormValue = objForm.GetValue("x_AddressEN")
            End If
            If Not WebsiteInfo.Hotline.FldIsDetailKey Then
                WebsiteInfo.Hotline.FormValue = objForm.GetValue("x_Hotline")
            End If
            If Not WebsiteInfo.Mobile.FldIsDetailKey Then
                WebsiteInfo.Mobile.FormValue = objForm.GetValue("x_Mobile")
            End If
            If Not WebsiteInfo.Phone.FldIsDetailKey Then
                WebsiteInfo.Phone.FormValue = objForm.GetValue("x_Phone")
            End If
            If Not WebsiteInfo.Domain.FldIsDetailKey Then
                WebsiteInfo.Domain.FormValue = objForm.GetValue("x_Domain")
            End If
            If Not WebsiteInfo.BCC_Emails.FldIsDetailKey Then
                WebsiteInfo.BCC_Emails.FormValue = objForm.GetValue("x_BCC_Emails")
            End If
            If Not WebsiteInfo.Sender_Email.FldIsDetailKey Then
                WebsiteInfo.Sender_Email.FormValue = objForm.GetValue("x_Sender_Email")
            End If
            If Not WebsiteInfo.AboutMailEn.FldIsDetailKey Then
                WebsiteInfo.AboutMailEn.FormValue = objForm.GetValue("x_AboutMailEn")
            End If
            If Not WebsiteInfo.AboutMailAr.FldIsDetailKey Then
                WebsiteInfo.AboutMailAr.FormValue = objForm.GetValue("x_AboutMailAr")
            End If
            If Not WebsiteInfo.Map.FldIsDetailKey Then
                WebsiteInfo.Map.FormValue = objForm.GetValue("x_Map")
            End If
            If Not WebsiteInfo.FacebookBlugen.FldIsDetailKey Then
                WebsiteInfo.FacebookBlugen.FormValue = objForm.GetValue("x_FacebookBlugen")
            End If
            If Not WebsiteInfo.UserID_Add.FldIsDetailKey Then
                WebsiteInfo.UserID_Add.FormValue = objForm.GetValue("x_UserID_Add")
            End If
            If Not WebsiteInfo.Date_Add.FldIsDetailKey Then
                WebsiteInfo.Date_Add.FormValue = objForm.GetValue("x_Date_Add")
                If objForm.HasValue("x_Date_Add") Then
                    ' A posted date is unformatted with code 11, the same code RenderRow's view
                    ' branch passes to ew_FormatDateTime, so a displayed date can be read back; a
                    ' date absent from the form is left as it is.
                    WebsiteInfo.Date_Add.CurrentValue = ew_UnformatDateTime(WebsiteInfo.Date_Add.CurrentValue, 11)
                End If
            End If
            If Not WebsiteInfo.UserID_Edit.FldIsDetailKey Then
                WebsiteInfo.UserID_Edit.FormValue = objForm.GetValue("x_UserID_Edit")
            End If
            If Not WebsiteInfo.Date_Edit.FldIsDetailKey Then
                WebsiteInfo.Date_Edit.FormValue = objForm.GetValue("x_Date_Edit")
                If objForm.HasValue("x_Date_Edit") Then
                    WebsiteInfo.Date_Edit.CurrentValue = ew_UnformatDateTime(WebsiteInfo.Date_Edit.CurrentValue, 11)
                End If
            End If
            If Not WebsiteInfo.WebsiteInfoID.FldIsDetailKey Then
                WebsiteInfo.WebsiteInfoID.FormValue = objForm.GetValue("x_WebsiteInfoID")
            End If
        End Sub

        ' Restore form values
        Sub RestoreFormValues()
            ' The stored row is loaded first, so values the form does not carry, such as Logo's
            ' database value, come from the database; the posted values below then override the
            ' editable fields.
            LoadRow()
            WebsiteInfo.WebsiteName_AR.CurrentValue = WebsiteInfo.WebsiteName_AR.FormValue
            WebsiteInfo.WebsiteName_EN.CurrentValue = WebsiteInfo.WebsiteName_EN.FormValue
            WebsiteInfo.AddressAR.CurrentValue = WebsiteInfo.AddressAR.FormValue
            WebsiteInfo.AddressEN.CurrentValue = WebsiteInfo.AddressEN.FormValue
            WebsiteInfo.Hotline.CurrentValue = WebsiteInfo.Hotline.FormValue
            WebsiteInfo.Mobile.CurrentValue = WebsiteInfo.Mobile.FormValue
            WebsiteInfo.Phone.CurrentValue = WebsiteInfo.Phone.FormValue
            WebsiteInfo.Domain.CurrentValue = WebsiteInfo.Domain.FormValue
            WebsiteInfo.BCC_Emails.CurrentValue = WebsiteInfo.BCC_Emails.FormValue
            WebsiteInfo.Sender_Email.CurrentValue = WebsiteInfo.Sender_Email.FormValue
            WebsiteInfo.AboutMailEn.CurrentValue = WebsiteInfo.AboutMailEn.FormValue
            WebsiteInfo.AboutMailAr.CurrentValue = WebsiteInfo.AboutMailAr.FormValue
            WebsiteInfo.Map.CurrentValue = WebsiteInfo.Map.FormValue
            WebsiteInfo.FacebookBlugen.CurrentValue = WebsiteInfo.FacebookBlugen.FormValue
            WebsiteInfo.UserID_Add.CurrentValue = WebsiteInfo.UserID_Add.FormValue
            WebsiteInfo.Date_Add.CurrentValue = WebsiteInfo.Date_Add.FormValue
            ' Unlike LoadFormValues, the date is unformatted here whether or not the form posted
            ' it.
            WebsiteInfo.Date_Add.CurrentValue = ew_UnformatDateTime(WebsiteInfo.Date_Add.CurrentValue, 11)
            WebsiteInfo.UserID_Edit.CurrentValue = WebsiteInfo.UserID_Edit.FormValue
            WebsiteInfo.Date_Edit.CurrentValue = WebsiteInfo.Date_Edit.FormValue
            WebsiteInfo.Date_Edit.CurrentValue = ew_UnformatDateTime(WebsiteInfo.Date_Edit.CurrentValue, 11)
            WebsiteInfo.WebsiteInfoID.CurrentValue = WebsiteInfo.WebsiteInfoID.FormValue
        End Sub

        ' Load row
        Function LoadRow() As Boolean
            Dim drow As System.Data.SqlClient.SqlDataReader = Nothing
            ' The key filter goes through Row_Selecting before it becomes CurrentFilter, so
            ' WebsiteInfo.SQL is built from the filter as it stands after that event.
            Dim sFilter As String = WebsiteInfo.KeyFilter

            ' Call Row Selecting event
            WebsiteInfo.Row_Selecting(sFilter)
            WebsiteInfo.CurrentFilter = sFilter
            Dim sSql As String = WebsiteInfo.SQL
            Try
                drow = Conn.GetTempDataReader(sSql)
                ' An empty result returns False without setting any message; Page_Main then adds
                ' NoRecord.
                If Not drow.Read() Then
                    Return False
                Else
                    LoadRowValues(drow) ' Load row values
                    Return True
                End If
            Catch ex As Exception
                ' A failed query reports its own error, ahead of the caller's NoRecord.
                FailureMessage = ex.Message
                Return False
            Finally
                ' The temporary reader is closed on all three exits: row found, no row, and
                ' exception.
                Conn.CloseTempDataReader()
            End Try
        End Function

        ' Load row values
        Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            Dim drow As System.Collections.Specialized.OrderedDictionary
            ' A Nothing reader leaves the field values untouched.
            If dr Is Nothing Then Exit Sub

            ' Call Row Selected event
            drow = Conn.GetRow(dr)
            ' Row_Selected sees the whole row as a dictionary before the values are copied into
            ' the field objects.
            WebsiteInfo.Row_Selected(drow)
            WebsiteInfo.WebsiteInfoID.DbValue = drow("WebsiteInfoID")
            WebsiteInfo.WebsiteName_AR.DbValue = drow("WebsiteName_AR")
            WebsiteInfo.WebsiteName_EN.DbValue = drow("WebsiteName_EN")
            WebsiteInfo.AddressAR.DbValue = drow("AddressAR")
            WebsiteInfo.AddressEN.DbValue = drow("AddressEN")
            WebsiteInfo.Hotline.DbValue = drow("Hotline")
            WebsiteInfo.Mobile.DbValue = drow("Mobile")
            WebsiteInfo.Phone.DbValue = drow("Phone")
            ' Logo's stored file name goes into the upload object's DbValue, not the field's, and
            ' RenderRow and EditRow read it from there.
            WebsiteInfo.Logo.Upload.DbValue = drow("Logo")
            WebsiteInfo.Domain.DbValue = drow("Domain")
            WebsiteInfo.BCC_Emails.DbValue = drow("BCC_Emails")
            WebsiteInfo.Sender_Email.DbValue = drow("Sender_Email")
            WebsiteInfo.AboutMailEn.DbValue = drow("AboutMailEn")
            WebsiteInfo.AboutMailAr.DbValue = drow("AboutMailAr")
            WebsiteInfo.Map.DbValue = drow("Map")
            WebsiteInfo.FacebookBlugen.DbValue = drow("FacebookBlugen")
            WebsiteInfo.UserID_Add.DbValue = drow("UserID_Add")
            WebsiteInfo.Date_Add.DbValue = drow("Date_Add")
            WebsiteInfo.UserID_Edit.DbValue = drow("UserID_Edit")
            WebsiteInfo.Date_Edit.DbValue = drow("Date_Edit")
        End Sub

        ' Render row values based on field settings
        Sub RenderRow()
            ' The field branch depends on RowType: 1 fills view values and links, 3 fills edit
            ' values and the logo link. Field titles are set for types 2, 3 and 4, and
            ' Row_Rendered runs for every type except 6.
            WebsiteInfo.Row_Rendering()

            ' Common render codes for all row types
            ' WebsiteName_AR
            ' WebsiteName_EN
            ' AddressAR
            ' AddressEN
            ' Hotline
            ' Mobile
            ' Phone
            ' Logo
            ' Domain
            ' BCC_Emails
            ' Sender_Email
            ' AboutMailEn
            ' AboutMailAr
            ' Map
            ' FacebookBlugen
            ' UserID_Add
            ' Date_Add
            ' UserID_Edit
            ' Date_Edit

            If WebsiteInfo.RowType = 1 Then ' View row

                ' WebsiteName_AR
                WebsiteInfo.WebsiteName_AR.ViewValue = WebsiteInfo.WebsiteName_AR.CurrentValue
                WebsiteInfo.WebsiteName_AR.ViewCustomAttributes = ""

                ' WebsiteName_EN
                WebsiteInfo.WebsiteName_EN.ViewValue = WebsiteInfo.WebsiteName_EN.CurrentValue
                WebsiteInfo.WebsiteName_EN.ViewCustomAttributes = ""

                ' AddressAR
                WebsiteInfo.AddressAR.ViewValue = WebsiteInfo.AddressAR.CurrentValue
                WebsiteInfo.AddressAR.ViewCustomAttributes = ""

                ' AddressEN
                WebsiteInfo.AddressEN.ViewValue = WebsiteInfo.AddressEN.CurrentValue
                WebsiteInfo.AddressEN.ViewCustomAttributes = ""

                ' Hotline
                WebsiteInfo.Hotline.ViewValue = WebsiteInfo.Hotline.CurrentValue
                WebsiteInfo.Hotline.ViewCustomAttributes = ""

                ' Mobile
                WebsiteInfo.Mobile.ViewValue = WebsiteInfo.Mobile.CurrentValue
                WebsiteInfo.Mobile.ViewCustomAttributes = ""

                ' Phone
                WebsiteInfo.Phone.ViewValue = WebsiteInfo.Phone.CurrentValue
                WebsiteInfo.Phone.ViewCustomAttributes = ""

                ' Logo
                If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then
                    ' A DBNull logo shows as an empty string; otherwise the stored file name is
                    ' the view value.
                    WebsiteInfo.Logo.ViewValue = WebsiteInfo.Logo.Upload.DbValue
                Else
                    WebsiteInfo.Logo.ViewValue = ""
                End If
                WebsiteInfo.Logo.ViewCustomAttributes = ""

                ' Domain
                WebsiteInfo.Domain.ViewValue = WebsiteInfo.Domain.CurrentValue
                WebsiteInfo.Domain.ViewCustomAttributes = ""

                ' BCC_Emails
                WebsiteInfo.BCC_Emails.ViewValue = WebsiteInfo.BCC_Emails.CurrentValue
                WebsiteInfo.BCC_Emails.ViewCustomAttributes = ""

                ' Sender_Email
                WebsiteInfo.Sender_Email.ViewValue = WebsiteInfo.Sender_Email.CurrentValue
                WebsiteInfo.Sender_Email.ViewCustomAttributes = ""

                ' AboutMailEn
                WebsiteInfo.AboutMailEn.ViewValue = WebsiteInfo.AboutMailEn.CurrentValue
                WebsiteInfo.AboutMailEn.ViewCustomAttributes = ""

                ' AboutMailAr
                WebsiteInfo.AboutMailAr.ViewValue = WebsiteInfo.AboutMailAr.CurrentValue
                WebsiteInfo.AboutMailAr.ViewCustomAttributes = ""

                ' Map
                WebsiteInfo.Map.ViewValue = WebsiteInfo.Map.CurrentValue
                WebsiteInfo.Map.ViewCustomAttributes = ""

                ' FacebookBlugen
                WebsiteInfo.FacebookBlugen.ViewValue = WebsiteInfo.FacebookBlugen.CurrentValue
                WebsiteInfo.FacebookBlugen.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(WebsiteInfo.UserID_Add.CurrentValue) Then
                    ' The user ID becomes a filter on Users; for an ID of 7 that ew_AdjustSql
                    ' passes through unchanged, the query is SELECT [FullName] FROM [dbo].[Users]
                    ' WHERE ([UserID] = 7).
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(WebsiteInfo.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        WebsiteInfo.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        ' When no user matches, the raw ID is shown instead of a name.
                        WebsiteInfo.UserID_Add.ViewValue = WebsiteInfo.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ' An empty UserID_Add shows as DBNull, and no query is run.
                    WebsiteInfo.UserID_Add.ViewValue = System.DBNull.Value
                End If
                WebsiteInfo.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                WebsiteInfo.Date_Add.ViewValue = WebsiteInfo.Date_Add.CurrentValue
                ' The date is formatted with code 11, which LoadFormValues and RestoreFormValues
                ' reverse with ew_UnformatDateTime.
                WebsiteInfo.Date_Add.ViewValue = ew_FormatDateTime(WebsiteInfo.Date_Add.ViewValue, 11)
                WebsiteInfo.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(WebsiteInfo.UserID_Edit.CurrentValue) Then
                    ' Same lookup as UserID_Add, with the same fallback to the raw ID and DBNull
                    ' for an empty value.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(WebsiteInfo.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        WebsiteInfo.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        WebsiteInfo.UserID_Edit.ViewValue = WebsiteInfo.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    WebsiteInfo.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                WebsiteInfo.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                WebsiteInfo.Date_Edit.ViewValue = WebsiteInfo.Date_Edit.CurrentValue
                WebsiteInfo.Date_Edit.ViewValue = ew_FormatDateTime(WebsiteInfo.Date_Edit.ViewValue, 11)
                WebsiteInfo.Date_Edit.ViewCustomAttributes = ""

                ' WebsiteName_AR
                WebsiteInfo.WebsiteName_AR.LinkCustomAttributes = ""
                WebsiteInfo.WebsiteName_AR.HrefValue = ""
                WebsiteInfo.WebsiteName_AR.TooltipValue = ""

                ' WebsiteName_EN
                WebsiteInfo.WebsiteName_EN.LinkCustomAttributes = ""
                WebsiteInfo.WebsiteName_EN.HrefValue = ""
                WebsiteInfo.WebsiteName_EN.TooltipValue = ""

                ' AddressAR
                WebsiteInfo.AddressAR.LinkCustomAttributes = ""
                WebsiteInfo.AddressAR.HrefValue = ""
                WebsiteInfo.AddressAR.TooltipValue = ""

                ' AddressEN
                WebsiteInfo.AddressEN.LinkCustomAttributes = ""
                WebsiteInfo.AddressEN.HrefValue = ""
                WebsiteInfo.AddressEN.TooltipValue = ""

                ' Hotline
                WebsiteInfo.Hotline.LinkCustomAttributes = ""
                WebsiteInfo.Hotline.HrefValue = ""
                WebsiteInfo.Hotline.TooltipValue = ""

                ' Mobile
                WebsiteInfo.Mobile.LinkCustomAttributes = ""
                WebsiteInfo.Mobile.HrefValue = ""
                WebsiteInfo.Mobile.TooltipValue = ""

                ' Phone
                WebsiteInfo.Phone.LinkCustomAttributes = ""
                WebsiteInfo.Phone.HrefValue = ""
                WebsiteInfo.Phone.TooltipValue = ""

                ' Logo
                WebsiteInfo.Logo.LinkCustomAttributes = ""
                If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then
                    ' The link is the upload folder path followed by the view value, or by the
                    ' current value when the view value is empty; for example, a folder path
                    ' "uploads/" and view value "logo.png" give "uploads/logo.png", opened in a
                    ' new window.
                    WebsiteInfo.Logo.HrefValue = ew_UploadPathEx(False, WebsiteInfo.Logo.UploadPath) & IIf(ew_NotEmpty(WebsiteInfo.Logo.ViewValue), Convert.ToString(WebsiteInfo.Logo.ViewValue), Convert.ToString(WebsiteInfo.Logo.CurrentValue)) ' Add prefix/suffix
                    WebsiteInfo.Logo.LinkAttrs("target") = "_blank" ' Add target
                    ' When exporting, the relative link is turned into a full URL with
                    ' ew_ConvertFullUrl.
                    If WebsiteInfo.Export <> "" Then WebsiteInfo.Logo.HrefValue = ew_ConvertFullUrl(Convert.ToString(WebsiteInfo.Logo.HrefValue))
                Else
                    WebsiteInfo.Logo.HrefValue = ""
                End If
                WebsiteInfo.Logo.TooltipValue = ""

                ' Domain
                WebsiteInfo.Domain.LinkCustomAttributes = ""
                WebsiteInfo.Domain.HrefValue = ""
                WebsiteInfo.Domain.TooltipValue = ""

                ' BCC_Emails
                WebsiteInfo.BCC_Emails.LinkCustomAttributes = ""
                WebsiteInfo.BCC_Emails.HrefValue = ""
                WebsiteInfo.BCC_Emails.TooltipValue = ""

                ' Sender_Email
                WebsiteInfo.Sender_Email.LinkCustomAttributes = ""
                WebsiteInfo.Sender_Email.HrefValue = ""
                WebsiteInfo.Sender_Email.TooltipValue = ""

                ' AboutMailEn
                WebsiteInfo.AboutMailEn.LinkCustomAttributes = ""
                WebsiteInfo.AboutMailEn.HrefValue = ""
                WebsiteInfo.AboutMailEn.TooltipValue = ""

                ' AboutMailAr
                WebsiteInfo.AboutMailAr.LinkCustomAttributes = ""
                WebsiteInfo.AboutMailAr.HrefValue = ""
                WebsiteInfo.AboutMailAr.TooltipValue = ""

                ' Map
                WebsiteInfo.Map.LinkCustomAttributes = ""
                WebsiteInfo.Map.HrefValue = ""
                WebsiteInfo.Map.TooltipValue = ""

                ' FacebookBlugen
                WebsiteInfo.FacebookBlugen.LinkCustomAttributes = ""
                WebsiteInfo.FacebookBlugen.HrefValue = ""
                WebsiteInfo.FacebookBlugen.TooltipValue = ""

                ' UserID_Add
                WebsiteInfo.UserID_Add.LinkCustomAttributes = ""
                WebsiteInfo.UserID_Add.HrefValue = ""
                WebsiteInfo.UserID_Add.TooltipValue = ""

                ' Date_Add
                WebsiteInfo.Date_Add.LinkCustomAttributes = ""
                WebsiteInfo.Date_Add.HrefValue = ""
                WebsiteInfo.Date_Add.TooltipValue = ""

                ' UserID_Edit
                WebsiteInfo.UserID_Edit.LinkCustomAttributes = ""
                WebsiteInfo.UserID_Edit.HrefValue = ""
                WebsiteInfo.UserID_Edit.TooltipValue = ""

                ' Date_Edit
                WebsiteInfo.Date_Edit.LinkCustomAttributes = ""
                WebsiteInfo.Date_Edit.HrefValue = ""
                WebsiteInfo.Date_Edit.TooltipValue = ""

            ElseIf WebsiteInfo.RowType = 3 Then ' Edit row

                ' WebsiteName_AR
                WebsiteInfo.WebsiteName_AR.EditCustomAttributes = ""
                ' Text fields are HTML-encoded for the input boxes, so "A & B" becomes "A &amp; B"
                ' and markup in stored values shows as text. UserID_Add, Date_Add, UserID_Edit and
                ' Date_Edit get no edit value in this branch.
                WebsiteInfo.WebsiteName_AR.EditValue = ew_HtmlEncode(WebsiteInfo.WebsiteName_AR.CurrentValue)

                ' WebsiteName_EN
                WebsiteInfo.WebsiteName_EN.EditCustomAttributes = ""
                WebsiteInfo.WebsiteName_EN.EditValue = ew_HtmlEncode(WebsiteInfo.WebsiteName_EN.CurrentValue)

                ' AddressAR
                WebsiteInfo.AddressAR.EditCustomAttributes = ""
                WebsiteInfo.AddressAR.EditValue = ew_HtmlEncode(WebsiteInfo.AddressAR.CurrentValue)

                ' AddressEN
                WebsiteInfo.AddressEN.EditCustomAttributes = ""
                WebsiteInfo.AddressEN.EditValue = ew_HtmlEncode(WebsiteInfo.AddressEN.CurrentValue)

                ' Hotline
                WebsiteInfo.Hotline.EditCustomAttributes = ""
                WebsiteInfo.Hotline.EditValue = ew_HtmlEncode(WebsiteInfo.Hotline.CurrentValue)

                ' Mobile
                WebsiteInfo.Mobile.EditCustomAttributes = ""
                WebsiteInfo.Mobile.EditValue = ew_HtmlEncode(WebsiteInfo.Mobile.CurrentValue)

                ' Phone
                WebsiteInfo.Phone.EditCustomAttributes = ""
                WebsiteInfo.Phone.EditValue = ew_HtmlEncode(WebsiteInfo.Phone.CurrentValue)

                ' Logo
                WebsiteInfo.Logo.EditCustomAttributes = ""
                If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then
                    ' The logo edit value is the stored file name, not encoded, or an empty string
                    ' when the column is DBNull.
                    WebsiteInfo.Logo.EditValue = WebsiteInfo.Logo.Upload.DbValue
                Else
                    WebsiteInfo.Logo.EditValue = ""
                End If

                ' Domain
                WebsiteInfo.Domain.EditCustomAttributes = ""
                WebsiteInfo.Domain.EditValue = ew_HtmlEncode(WebsiteInfo.Domain.CurrentValue)

                ' BCC_Emails
                WebsiteInfo.BCC_Emails.EditCustomAttributes = ""
                WebsiteInfo.BCC_Emails.EditValue = ew_HtmlEncode(WebsiteInfo.BCC_Emails.CurrentValue)

                ' Sender_Email
                WebsiteInfo.Sender_Email.EditCustomAttributes = ""
                WebsiteInfo.Sender_Email.EditValue = ew_HtmlEncode(WebsiteInfo.Sender_Email.CurrentValue)

                ' AboutMailEn
                WebsiteInfo.AboutMailEn.EditCustomAttributes = ""
                WebsiteInfo.AboutMailEn.EditValue = ew_HtmlEncode(WebsiteInfo.AboutMailEn.CurrentValue)

                ' AboutMailAr
                WebsiteInfo.AboutMailAr.EditCustomAttributes = ""
                WebsiteInfo.AboutMailAr.EditValue = ew_HtmlEncode(WebsiteInfo.AboutMailAr.CurrentValue)

                ' Map
                WebsiteInfo.Map.EditCustomAttributes = ""
                WebsiteInfo.Map.EditValue = ew_HtmlEncode(WebsiteInfo.Map.CurrentValue)

                ' FacebookBlugen
                WebsiteInfo.FacebookBlugen.EditCustomAttributes = ""
                WebsiteInfo.FacebookBlugen.EditValue = ew_HtmlEncode(WebsiteInfo.FacebookBlugen.CurrentValue)

                ' Edit refer script
                ' WebsiteName_AR

                WebsiteInfo.WebsiteName_AR.HrefValue = ""

                ' WebsiteName_EN
                WebsiteInfo.WebsiteName_EN.HrefValue = ""

                ' AddressAR
                WebsiteInfo.AddressAR.HrefValue = ""

                ' AddressEN
                WebsiteInfo.AddressEN.HrefValue = ""

                ' Hotline
                WebsiteInfo.Hotline.HrefValue = ""

                ' Mobile
                WebsiteInfo.Mobile.HrefValue = ""

                ' Phone
                WebsiteInfo.Phone.HrefValue = ""

                ' Logo
                If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then
                    ' Built the same way as the view-branch logo link, but falling back from
                    ' EditValue to CurrentValue.
                    WebsiteInfo.Logo.HrefValue = ew_UploadPathEx(False, WebsiteInfo.Logo.UploadPath) & IIf(ew_NotEmpty(WebsiteInfo.Logo.EditValue), Convert.ToString(WebsiteInfo.Logo.EditValue), Convert.ToString(WebsiteInfo.Logo.CurrentValue)) ' Add prefix/suffix
                    WebsiteInfo.Logo.LinkAttrs("target") = "_blank" ' Add target
                    If WebsiteInfo.Export <> "" Then WebsiteInfo.Logo.HrefValue = ew_ConvertFullUrl(Convert.ToString(WebsiteInfo.Logo.HrefValue))
                Else
                    WebsiteInfo.Logo.HrefValue = ""
                End If

                ' Domain
                WebsiteInfo.Domain.HrefValue = ""

                ' BCC_Emails
                WebsiteInfo.BCC_Emails.HrefValue = ""

                ' Sender_Email
                WebsiteInfo.Sender_Email.HrefValue = ""

                ' AboutMailEn
                WebsiteInfo.AboutMailEn.HrefValue = ""

                ' AboutMailAr
                WebsiteInfo.AboutMailAr.HrefValue = ""

                ' Map
                WebsiteInfo.Map.HrefValue = ""

                ' FacebookBlugen
                WebsiteInfo.FacebookBlugen.HrefValue = ""

                ' UserID_Add
                WebsiteInfo.UserID_Add.HrefValue = ""

                ' Date_Add
                WebsiteInfo.Date_Add.HrefValue = ""

                ' UserID_Edit
                WebsiteInfo.UserID_Edit.HrefValue = ""

                ' Date_Edit
                WebsiteInfo.Date_Edit.HrefValue = ""
            End If
            ' Field titles are set up only for add, edit and search rows.
            If WebsiteInfo.RowType = 2 OrElse WebsiteInfo.RowType = 3 OrElse WebsiteInfo.RowType = 4 Then ' Add/Edit/Search row
                WebsiteInfo.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If WebsiteInfo.RowType <> 6 Then
                ' Row_Rendered runs for every RowType except 6.
                WebsiteInfo.Row_Rendered()
            End If
        End Sub

        ' Validate form
        Function ValidateForm() As Boolean

            ' Initialize form error message
            gsFormError = ""

            ' Validate file type
            If Not ew_CheckFileType(WebsiteInfo.Logo.Upload.FileName) Then
                ' gsFormError is shared state that Page_Main copies into FailureMessage; each
                ' failed check appends a phrase to it.
                ew_AddMessage(gsFormError, Language.Phrase("WrongFileType"))
            End If

            ' Validate file size
            If WebsiteInfo.Logo.Upload.FileSize > 0 AndAlso WebsiteInfo.Logo.Upload.FileSize > 2000000 Then
                ' The limit is 2,000,000 bytes, and exceeding it is an error: a 2,500,000-byte
                ' file adds MaxFileSize with "%s" replaced by 2000000, while a file of exactly
                ' 2,000,000 bytes, or no file (size 0), passes.
                If WebsiteInfo.Logo.Upload.FileSize > 2000000 Then
                    ew_AddMessage(gsFormError, Language.Phrase("MaxFileSize").Replace("%s", Convert.ToString(2000000)))
                End If
            End If

            ' Return validate result
            Dim bValidateForm As Boolean = (ew_Empty(gsFormError))

            ' Call Form Custom Validate event
            Dim sFormCustomError As String = ""
            ' AndAlso skips Form_CustomValidate when a built-in check has already failed; its
            ' message, empty in that case, is still appended below.
            bValidateForm = bValidateForm AndAlso Form_CustomValidate(sFormCustomError)

            ' Combine custom validate error message
            ew_AddMessage(gsFormError, sFormCustomError)
            ' True only when no file-type or size error was found and the custom check returned
            ' True.
            Return bValidateForm
        End Function

        ' Update record based on key values
        Function EditRow() As Boolean
            ' EditRow re-reads the row by key, then builds drowedit from each editable field
            ' through SetDbValue. SetDbValue is given DBNull as the second value and the field's
            ' ReadOnly flag, then the logo and the edit stamps are added. After Row_Updating
            ' approves, it saves or deletes logo files, runs the update, and calls Row_Updated on
            ' success. It returns False on a query error, a missing row, a cancel, or zero rows
            ' affected.
            Dim bEditRow As Boolean = False
            Dim drowold As System.Data.SqlClient.SqlDataReader = Nothing
            Dim dOldRow As System.Collections.Specialized.OrderedDictionary = Nothing
            Dim drowedit As New System.Collections.Specialized.OrderedDictionary

            ' Load old row
            Dim sFilter As String = WebsiteInfo.KeyFilter
            WebsiteInfo.CurrentFilter = sFilter
            Dim sSql As String = WebsiteInfo.SQL
            Try
                ' A regular reader, not the temporary one LoadRow uses, so it is closed by hand on
                ' every path below.
                drowold = Conn.GetDataReader(sSql)
            Catch ex As Exception
                FailureMessage = ex.Message
                If drowold IsNot Nothing Then drowold.Close()
                Return False
            End Try
            ' The row vanished since it was displayed: the method returns False without adding a
            ' message of its own.
            If Not drowold.Read() Then
                drowold.Close()
                Return False ' Update Failed
            Else
                Try

                    '  Get old row values
                    dOldRow = Conn.GetRow(drowold)

                    ' Field WebsiteName_AR
                    WebsiteInfo.WebsiteName_AR.SetDbValue(drowedit, WebsiteInfo.WebsiteName_AR.CurrentValue, System.DBNull.Value, WebsiteInfo.WebsiteName_AR.ReadOnly)

                    ' Field WebsiteName_EN
                    WebsiteInfo.WebsiteName_EN.SetDbValue(drowedit, WebsiteInfo.WebsiteName_EN.CurrentValue, System.DBNull.Value, WebsiteInfo.WebsiteName_EN.ReadOnly)

                    ' Field AddressAR
                    WebsiteInfo.AddressAR.SetDbValue(drowedit, WebsiteInfo.AddressAR.CurrentValue, System.DBNull.Value, WebsiteInfo.AddressAR.ReadOnly)

                    ' Field AddressEN
                    WebsiteInfo.AddressEN.SetDbValue(drowedit, WebsiteInfo.AddressEN.CurrentValue, System.DBNull.Value, WebsiteInfo.AddressEN.ReadOnly)

                    ' Field Hotline
                    WebsiteInfo.Hotline.SetDbValue(drowedit, WebsiteInfo.Hotline.CurrentValue, System.DBNull.Value, WebsiteInfo.Hotline.ReadOnly)

                    ' Field Mobile
                    WebsiteInfo.Mobile.SetDbValue(drowedit, WebsiteInfo.Mobile.CurrentValue, System.DBNull.Value, WebsiteInfo.Mobile.ReadOnly)

                    ' Field Phone
                    WebsiteInfo.Phone.SetDbValue(drowedit, WebsiteInfo.Phone.CurrentValue, System.DBNull.Value, WebsiteInfo.Phone.ReadOnly)

                    ' Field Logo
                    If WebsiteInfo.Logo.Upload.Action = "1" Then ' Skip
                    ElseIf WebsiteInfo.Logo.Upload.Action = "2" OrElse WebsiteInfo.Logo.Upload.Action = "3" Then ' Update
                        ' Action "1" leaves Logo out of drowedit; for "2" or "3", the old name
                        ' comes from the row just read. A DBNull upload clears the column. A new
                        ' name matching the old one by ew_SameText is kept, so "logo.png" over
                        ' "logo.png" stays "logo.png". Any other name is replaced by the name
                        ' ew_UploadFileNameEx produces for the upload folder.
                        WebsiteInfo.Logo.Upload.DbValue = dOldRow("Logo")
                        If IsDBNull(WebsiteInfo.Logo.Upload.Value) Then
                            drowedit("Logo") = System.DBNull.Value
                        Else
                            If ew_SameText(WebsiteInfo.Logo.Upload.FileName, WebsiteInfo.Logo.Upload.DbValue) Then
                                drowedit("Logo") = WebsiteInfo.Logo.Upload.FileName
                            Else
                                drowedit("Logo") = ew_UploadFileNameEx(ew_UploadPathEx(True, WebsiteInfo.Logo.UploadPath), WebsiteInfo.Logo.Upload.FileName)
                            End If
                        End If
                    End If

                    ' Field Domain
                    WebsiteInfo.Domain.SetDbValue(drowedit, WebsiteInfo.Domain.CurrentValue, System.DBNull.Value, WebsiteInfo.Domain.ReadOnly)

                    ' Field BCC_Emails
                    WebsiteInfo.BCC_Emails.SetDbValue(drowedit, WebsiteInfo.BCC_Emails.CurrentValue, System.DBNull.Value, WebsiteInfo.BCC_Emails.ReadOnly)

                    ' Field Sender_Email
                    WebsiteInfo.Sender_Email.SetDbValue(drowedit, WebsiteInfo.Sender_Email.CurrentValue, System.DBNull.Value, WebsiteInfo.Sender_Email.ReadOnly)

                    ' Field AboutMailEn
                    WebsiteInfo.AboutMailEn.SetDbValue(drowedit, WebsiteInfo.AboutMailEn.CurrentValue, System.DBNull.Value, WebsiteInfo.AboutMailEn.ReadOnly)

                    ' Field AboutMailAr
                    WebsiteInfo.AboutMailAr.SetDbValue(drowedit, WebsiteInfo.AboutMailAr.CurrentValue, System.DBNull.Value, WebsiteInfo.AboutMailAr.ReadOnly)

                    ' Field Map
                    WebsiteInfo.Map.SetDbValue(drowedit, WebsiteInfo.Map.CurrentValue, System.DBNull.Value, WebsiteInfo.Map.ReadOnly)

                    ' Field FacebookBlugen
                    WebsiteInfo.FacebookBlugen.SetDbValue(drowedit, WebsiteInfo.FacebookBlugen.CurrentValue, System.DBNull.Value, WebsiteInfo.FacebookBlugen.ReadOnly)

                    ' Field UserID_Edit
                    WebsiteInfo.UserID_Edit.DbValue = CurrentUserID()
                    ' The editing user and the current time are written on every update, whatever
                    ' the form posted for these two fields.
                    drowedit("UserID_Edit") = WebsiteInfo.UserID_Edit.DbValue

                    ' Field Date_Edit
                    WebsiteInfo.Date_Edit.DbValue = ew_CurrentDateTime()
                    drowedit("Date_Edit") = WebsiteInfo.Date_Edit.DbValue
                Catch ex As Exception
                    FailureMessage = ex.Message
                    drowold.Close()
                    Return False
                End Try
                ' The old-row reader is closed before Row_Updating and any file work, so it is not
                ' held open during them.
                drowold.Close()
                ' Row_Updating gets the old row and the pending changes, and returning False
                ' cancels the update before any file is saved or deleted.
                If WebsiteInfo.Row_Updating(dOldRow, drowedit) Then
                    If Not IsDBNull(WebsiteInfo.Logo.Upload.Value) Then
                        If ew_SameText(WebsiteInfo.Logo.Upload.FileName, WebsiteInfo.Logo.Upload.DbValue) Then
                            ' A re-upload under the same name overwrites the existing file;
                            ' DbValue is cleared so the deletion step below leaves that file
                            ' alone.
                            WebsiteInfo.Logo.Upload.SaveToFile(WebsiteInfo.Logo.UploadPath, drowedit("Logo"), True)
                            WebsiteInfo.Logo.Upload.DbValue = "" ' No need to delete any more
                        Else
                            ' A new name is saved without overwriting, and the old file is deleted
                            ' in the step below.
                            WebsiteInfo.Logo.Upload.SaveToFile(WebsiteInfo.Logo.UploadPath, drowedit("Logo"), False)
                        End If
                    End If
                    If WebsiteInfo.Logo.Upload.Action = "2" OrElse WebsiteInfo.Logo.Upload.Action = "3" Then
                        If ew_NotEmpty(WebsiteInfo.Logo.Upload.DbValue) Then
                            ' For example, when the old name was "logo.png" and the new file went
                            ' in under another name, "logo.png" is removed from the upload folder;
                            ' a cleared logo (DBNull upload) also deletes the old file here.
                            ew_DeleteFile(ew_UploadPathEx(True, WebsiteInfo.Logo.UploadPath) & WebsiteInfo.Logo.Upload.DbValue) ' Delete old file
                        End If
                    End If
                    Try
                        If drowedit.Count > 0 Then
                            ' Update returns the number of affected rows, and zero rows yields
                            ' False with no failure message from this method.
                            bEditRow = (WebsiteInfo.Update(drowedit) > 0)
                        Else
                            bEditRow = True ' No field to update
                        End If
                    Catch ex As Exception
                        FailureMessage = ex.Message
                        Return False
                    End Try
                Else
                    ' The table's cancel text is used once and then cleared, so a later cancel on
                    ' the same object starts empty; without one, the generic UpdateCancelled
                    ' phrase is used.
                    If WebsiteInfo.CancelMessage <> "" Then
                        FailureMessage = WebsiteInfo.CancelMessage
                        WebsiteInfo.CancelMessage = ""
                    Else
                        FailureMessage = Language.Phrase("UpdateCancelled")
                    End If
                    bEditRow = False
                End If

                ' Call Row Updated event
                If bEditRow Then
                    ' Row_Updated runs only after a successful update, with the same old and new
                    ' dictionaries that Row_Updating saw.
                    WebsiteInfo.Row_Updated(dOldRow, drowedit)
                End If
                ' Upload data is removed from session after success, cancel and zero-row outcomes;
                ' the early returns above leave it in place.
                WebsiteInfo.Logo.Upload.RemoveFromSession()
                Return bEditRow
            End If
        End Function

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

        ' Form Custom Validate event
        Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            ' Return error message in CustomError
            Return True
        End Function

    End Class

End Class
