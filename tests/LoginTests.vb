' The login in front of every page
Public Class LoginTests

    <Fact>
    Public Sub PageAskedForBeforeLoginIsReachedAfterIt()
        Dim b As New Browser
        ' The unauthenticated request is sent to login, and the asked-for URL is remembered.
        ' Fetching the form in between does not lose it, so the login redirects back to start=21.
        b.Get("Companylist.aspx?start=21")
        Assert.Equal(302, b.Status)
        Assert.EndsWith("/Admin/login.aspx", b.Location)
        Assert.Contains("name=""password""", b.Get("login.aspx"))
        b.Post("login.aspx", "username", "admin", "password", "admin")
        Assert.Equal(302, b.Status)
        Assert.EndsWith("/Admin/Companylist.aspx?start=21", b.Location)
        Assert.Contains(Browser.Records(21, 25, 25), b.Get("Companylist.aspx?start=21"))
    End Sub

    <Fact>
    Public Sub WrongPasswordShowsTheFormAgainWithTheMessage()
        Dim b As New Browser
        ' A wrong password answers 200 with the form refilled with the user name. The browser
        ' stays logged out, so the list still redirects to login.
        Dim page As String = b.Post("login.aspx", "username", "admin", "password", "wrong")
        Assert.Equal(200, b.Status)
        Assert.Contains("Incorrect user ID or password", page)
        Assert.Contains("value=""admin""", page)
        b.Get("Companylist.aspx")
        Assert.EndsWith("/Admin/login.aspx", b.Location)
    End Sub

    <Fact>
    Public Sub RememberMeLogsInFromTheCookieWithoutThePassword()
        Dim b As New Browser
        ' rememberme=1 leaves a Travel_System_Centralized cookie, which must not hold the password
        ' in plain text.
        b.Post("login.aspx", "username", "clerk", "password", "clerk", "rememberme", "1")
        Dim cookie As Cookie = b.Cookies.GetCookies(New Uri(Browser.SiteUrl))("Travel_System_Centralized")
        Assert.NotNull(cookie)
        Assert.DoesNotContain("Password=clerk", cookie.Value)
        ' A fresh Browser given only that cookie, at path "/", reaches the list without logging
        ' in.
        Dim later As New Browser
        later.Cookies.Add(New Cookie(cookie.Name, cookie.Value, "/", cookie.Domain))
        Assert.Contains(Browser.Records(1, 20, 25), later.Get("Companylist.aspx?cmd=reset"))
        Assert.Equal(200, later.Status)
    End Sub

    <Fact>
    Public Sub UserWithoutEditRightsIsSentToTheListPage()
        Dim b As Browser = Browser.LoggedIn("clerk")
        ' clerk has no edit rights on WebsiteInfo and is sent to its list page instead.
        b.Get("WebsiteInfoedit.aspx?WebsiteInfoID=1")
        Assert.Equal(302, b.Status)
        Assert.EndsWith("/Admin/WebsiteInfolist.aspx", b.Location)
    End Sub
End Class
