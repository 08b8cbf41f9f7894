' Switching a country's website on or off
Public Class View_Cus_Country_ActivationeditTests

    <Fact>
    Public Sub SwitchesACountryOffAndOnStampedWithTheUser()
        Dim b As Browser = Browser.LoggedIn("admin")
        ' Country 3, Charlie, starts switched on with the Yes option checked.
        Dim page As String = b.Get("View_Cus_Country_Activationedit.aspx?CountryID=3")
        Assert.Contains("value=""Charlie""", page)
        Assert.Contains("value=""1"" checked=""checked""", page)

        ' No x_IsActiveWebsite field is posted here, and the site stores False. It also stamps
        ' UserID_Active with 1 for this admin login and sets Date_Active to a time within a few
        ' minutes of the test's clock.
        b.Post("View_Cus_Country_Activationedit.aspx", "a_edit", "U", "x_CountryID", "3", "x_Name_Unused", "Charlie")
        Assert.Equal(302, b.Status)
        Assert.EndsWith("/Admin/View_Cus_Country_Activationlist.aspx", b.Location)
        Assert.Equal(False, Browser.Scalar("SELECT [IsActiveWebsite] FROM [dbo].[Country] WHERE [CountryID] = 3"))
        Assert.Equal(1, Browser.Scalar("SELECT [UserID_Active] FROM [dbo].[Country] WHERE [CountryID] = 3"))
        Dim stamped As DateTime = Browser.Scalar("SELECT [Date_Active] FROM [dbo].[Country] WHERE [CountryID] = 3")
        Assert.InRange(stamped, DateTime.Now.AddMinutes(-5), DateTime.Now.AddMinutes(1))
        ' Back on the edit page, the message confirms the update and no option is checked.
        page = b.Get("View_Cus_Country_Activationedit.aspx?CountryID=3")
        Assert.Contains("Update succeeded", page)
        Assert.DoesNotContain("checked=""checked""", page)

        ' The No option posts "0"
        b.Post("View_Cus_Country_Activationedit.aspx", "a_edit", "U", "x_CountryID", "3", "x_IsActiveWebsite", "0")
        Assert.Equal(302, b.Status)
        Assert.Equal(False, Browser.Scalar("SELECT [IsActiveWebsite] FROM [dbo].[Country] WHERE [CountryID] = 3"))

        ' Posting "1" switches the country back on, leaving it active for later tests.
        b.Post("View_Cus_Country_Activationedit.aspx", "a_edit", "U", "x_CountryID", "3", "x_IsActiveWebsite", "1")
        Assert.Equal(302, b.Status)
        Assert.Contains("value=""1"" checked=""checked""", b.Get("View_Cus_Country_Activationedit.aspx?CountryID=3"))
    End Sub

    ' No key, and a country outside the view (it has no agent), go back to the list
    <Theory>
    <InlineData("")>
    <InlineData("?CountryID=4")>
    Public Sub KeyWithoutARowGoesBackToTheList(ByVal query As String)
        ' The empty query has no key, and country 4 has no agent, so neither has a row in the
        ' view. Both requests redirect to the list.
        Dim b As Browser = Browser.LoggedIn("admin")
        b.Get("View_Cus_Country_Activationedit.aspx" & query)
        Assert.Equal(302, b.Status)
        Assert.EndsWith("/Admin/View_Cus_Country_Activationlist.aspx", b.Location)
    End Sub

    <Fact>
    Public Sub UserWithoutEditRightsChangesNothing()
        Dim b As Browser = Browser.LoggedIn("clerk")
        ' clerk's post is redirected without an update, and country 2 keeps its True value.
        b.Post("View_Cus_Country_Activationedit.aspx", "a_edit", "U", "x_CountryID", "2")
        Assert.Equal(302, b.Status)
        Assert.EndsWith("/Admin/View_Cus_Country_Activationlist.aspx", b.Location)
        Assert.Equal(True, Browser.Scalar("SELECT [IsActiveWebsite] FROM [dbo].[Country] WHERE [CountryID] = 2"))
    End Sub
End Class
