' Editing the website's settings
Public Class WebsiteInfoeditTests

    ' The form as the page posts it, with the values given in place of the defaults
    Private Shared Function EditForm(ParamArray values As String()) As Dictionary(Of String, String)
        ' Fills every text field with its own name plus " value" (for example x_Hotline gets
        ' "Hotline value"), so a later page can show which fields came through unchanged.
        Dim form As New Dictionary(Of String, String)
        For Each name As String In {"WebsiteName_AR", "WebsiteName_EN", "AddressAR", "AddressEN", "Hotline", "Mobile", "Phone", "Domain", "BCC_Emails", "Sender_Email", "AboutMailEn", "AboutMailAr", "Map", "FacebookBlugen"}
            form("x_" & name) = name & " value"
        Next
        ' a_edit, a_Logo and the key are preset so that a call with no arguments posts a complete
        ' edit of row 1 that keeps the stored logo.
        form("a_edit") = "U"
        form("a_Logo") = "1"
        form("x_WebsiteInfoID") = "1"
        ' The arguments alternate name and value, and each pair overrides or adds one entry;
        ' EditForm("a_Logo", "3") turns the keep default of "1" into "3". An odd count makes
        ' values(i + 1) run past the end.
        For i As Integer = 0 To values.Length - 1 Step 2
            form(values(i)) = values(i + 1)
        Next
        Return form
    End Function

    Private Shared ReadOnly Property Uploads() As String
        Get
            ' Uploaded logos are looked for here, the folder behind the /uploads/ links the edit
            ' page renders.
            Return Path.Combine(Browser.SiteDir, "uploads")
        End Get
    End Property

    <Fact>
    Public Sub SavesTheFormStampedWithTheEditor()
        Dim b As Browser = Browser.LoggedIn("admin")
        ' Confirms the edit page renders the last field before posting, so the post matches a form
        ' the page really shows.
        Assert.Contains("name=""x_FacebookBlugen""", b.Get("WebsiteInfoedit.aspx?WebsiteInfoID=1"))
        ' Passing Nothing for the file field, name and bytes sends no file part at all.
        b.PostMultipart("WebsiteInfoedit.aspx", EditForm("x_WebsiteName_EN", "Saved name", "x_FacebookBlugen", "Saved plugin"), Nothing, Nothing, Nothing)
        Assert.Equal(302, b.Status)
        Assert.EndsWith("/Admin/WebsiteInfolist.aspx", b.Location)

        Dim page As String = b.Get("WebsiteInfoedit.aspx?WebsiteInfoID=1")
        Assert.Contains("Update succeeded", page)
        Assert.Contains("value=""Saved name""", page)
        Assert.Contains(">Saved plugin</textarea>", page)
        Assert.Contains("value=""Hotline value""", page)
        ' After the edit, the editor column holds 1 while UserID_Add and Date_Add keep their
        ' seeded values, so saving changes only the edit stamp.
        Assert.Equal(1, Browser.Scalar("SELECT [UserID_Edit] FROM [dbo].[WebsiteInfo] WHERE [WebsiteInfoID] = 1"))
        Dim stamped As DateTime = Browser.Scalar("SELECT [Date_Edit] FROM [dbo].[WebsiteInfo] WHERE [WebsiteInfoID] = 1")
        ' The window reaches five minutes back and one ahead to absorb clock differences between
        ' the test and the database.
        Assert.InRange(stamped, DateTime.Now.AddMinutes(-5), DateTime.Now.AddMinutes(1))
        Assert.Equal(2, Browser.Scalar("SELECT [UserID_Add] FROM [dbo].[WebsiteInfo] WHERE [WebsiteInfoID] = 1"))
        Assert.Equal(New DateTime(2026, 1, 5, 9, 30, 0), Browser.Scalar("SELECT [Date_Add] FROM [dbo].[WebsiteInfo] WHERE [WebsiteInfoID] = 1"))
    End Sub

    ' A logo of a type the settings don't allow, or over 2,000,000 bytes, shows the form again
    <Theory>
    <InlineData("logo.exe", 10, "File type is not allowed.")>
    <InlineData("logo.png", 2000001, "Max. file size (2000000 bytes) exceeded.")>
    Public Sub RejectedLogoShowsThePostedFormWithTheMessage(ByVal fileName As String, ByVal size As Integer, ByVal message As String)
        Dim b As Browser = Browser.LoggedIn("admin")
        ' New Byte(size - 1) holds exactly size bytes, so 2000001 is one byte over the limit;
        ' a_Logo "3" asks for the upload to be used.
        Dim page As String = b.PostMultipart("WebsiteInfoedit.aspx", EditForm("a_Logo", "3", "x_WebsiteName_EN", "Not saved"), "x_Logo", fileName, New Byte(size - 1) {})
        Assert.Equal(200, b.Status)
        Assert.Contains(message, page)
        Assert.Contains("value=""Not saved""", page)
        ' The rejected post leaves the stored row unchanged even though the redisplayed form still
        ' carries the typed name.
        Assert.NotEqual("Not saved", Browser.Scalar("SELECT [WebsiteName_EN] FROM [dbo].[WebsiteInfo] WHERE [WebsiteInfoID] = 1"))
        Assert.False(File.Exists(Path.Combine(Uploads, fileName)))
    End Sub

    <Fact>
    Public Sub ReplacesKeepsAndRemovesTheLogoFile()
        Dim b As Browser = Browser.LoggedIn("admin")
        ' Clears any logo first so the test starts from the no-logo form whatever ran before it.
        Browser.Scalar("UPDATE [dbo].[WebsiteInfo] SET [Logo] = NULL WHERE [WebsiteInfoID] = 1")
        Dim logo As String = "SELECT [Logo] FROM [dbo].[WebsiteInfo] WHERE [WebsiteInfoID] = 1"

        ' No logo yet: the form offers only the file
        Assert.Contains("type=""hidden"" name=""a_Logo"" id=""a_Logo"" value=""3""", b.Get("WebsiteInfoedit.aspx?WebsiteInfoID=1"))
        b.PostMultipart("WebsiteInfoedit.aspx", EditForm("a_Logo", "3"), "x_Logo", "first.png", New Byte() {1, 2, 3})
        Assert.Equal(302, b.Status)
        Assert.Equal("first.png", Browser.Scalar(logo))
        Assert.Equal(New Byte() {1, 2, 3}, File.ReadAllBytes(Path.Combine(Uploads, "first.png")))

        ' A stored logo: keep, remove or replace, and the link to it
        Dim page As String = b.Get("WebsiteInfoedit.aspx?WebsiteInfoID=1")
        Assert.Contains("value=""2"">Remove", page)
        Assert.Contains("href=""/uploads/first.png""", page)

        ' Replace with a name that is taken: a new name, and the old file goes
        File.WriteAllBytes(Path.Combine(Uploads, "taken.png"), New Byte() {9})
        ' taken.png already exists on disk, so the upload is stored under a numbered name rather
        ' than overwriting it, and the replaced first.png is deleted.
        b.PostMultipart("WebsiteInfoedit.aspx", EditForm("a_Logo", "3"), "x_Logo", "taken.png", New Byte() {4, 5})
        Assert.Equal("taken(1).png", Browser.Scalar(logo))
        Assert.Equal(New Byte() {4, 5}, File.ReadAllBytes(Path.Combine(Uploads, "taken(1).png")))
        Assert.Equal(New Byte() {9}, File.ReadAllBytes(Path.Combine(Uploads, "taken.png")))
        Assert.False(File.Exists(Path.Combine(Uploads, "first.png")))

        ' Keep
        b.PostMultipart("WebsiteInfoedit.aspx", EditForm("a_Logo", "1"), Nothing, Nothing, Nothing)
        Assert.Equal(302, b.Status)
        Assert.Equal("taken(1).png", Browser.Scalar(logo))

        ' Remove
        b.PostMultipart("WebsiteInfoedit.aspx", EditForm("a_Logo", "2"), Nothing, Nothing, Nothing)
        Assert.Equal(302, b.Status)
        Assert.Equal(DBNull.Value, Browser.Scalar(logo))
        ' Removing clears the column and also deletes the file from the uploads folder.
        Assert.False(File.Exists(Path.Combine(Uploads, "taken(1).png")))
    End Sub

    <Fact>
    Public Sub MissingKeyOrRowGoesBackToTheList()
        Dim b As Browser = Browser.LoggedIn("admin")
        ' Without a key, and below with a key that matches no row, the page redirects to the list
        ' instead of rendering.
        b.Get("WebsiteInfoedit.aspx")
        Assert.Equal(302, b.Status)
        Assert.EndsWith("/Admin/WebsiteInfolist.aspx", b.Location)
        b.Get("WebsiteInfoedit.aspx?WebsiteInfoID=99")
        Assert.Equal(302, b.Status)
        Assert.EndsWith("/Admin/WebsiteInfolist.aspx", b.Location)
        ' The message from the failed lookup is still shown on the next page rendered, here the
        ' edit page for an existing row.
        Assert.Contains("No records found", b.Get("WebsiteInfoedit.aspx?WebsiteInfoID=1"))
    End Sub

    <Fact>
    Public Sub DateFormat11RoundTrips()
        ' Format 11 puts the month before the day on a 24-hour clock, so the fourth of March shows
        ' as 03/04; unformatting turns it back into year/month/day.
        Dim shown As Object = AspNetMaker9_Travel_System_Centralized.ew_FormatDateTime(New DateTime(2026, 3, 4, 17, 6, 7), 11)
        Assert.Equal("03/04/2026 17:06:07", shown)
        Assert.Equal("2026/03/04 17:06:07", AspNetMaker9_Travel_System_Centralized.ew_UnformatDateTime(shown, 11))
    End Sub
End Class
