' The company list
Public Class CompanylistTests

    Private Shared Function Rows(ByVal page As String) As Integer
        ' Each listed company carries one such anchor, so the count equals the rows shown.
        Return Browser.Count(page, "<a name=""Company_list_row_")
    End Function

    <Fact>
    Public Sub ListsTheFirstPageOf20WithThePager()
        Dim b As Browser = Browser.LoggedIn("clerk")
        ' cmd=reset clears the search, sort and page size kept in the session, giving the default
        ' of 20 rows out of the 25 companies.
        Dim page As String = b.Get("Companylist.aspx?cmd=reset")
        Assert.Equal(20, Rows(page))
        Assert.Contains("Company 01", page)
        Assert.Contains("Bravo City", page)
        Assert.DoesNotContain("Company 21", page)
        Assert.Contains(Browser.Records(1, 20, 25), page)
        ' The link to the next page starts at record 21.
        Assert.Contains("start=21", page)
        Assert.Contains("<option value=""20"" selected=""selected"">", page)
    End Sub

    <Fact>
    Public Sub SearchesByCountryAndCityKeptInTheSession()
        Dim b As Browser = Browser.LoggedIn("clerk")
        Dim page As String = b.Get("Companylist.aspx?cmd=reset")
        ' The countries that have agents, active first, then by name
        Dim alpha As Integer = page.IndexOf(">" & vbCrLf & "Alpha")
        Assert.InRange(alpha, 0, page.IndexOf(">" & vbCrLf & "Charlie"))
        Assert.InRange(page.IndexOf(">" & vbCrLf & "Charlie"), 0, page.IndexOf(">" & vbCrLf & "Bravo" & vbCrLf))
        Assert.DoesNotContain("Delta", page)

        ' An empty city searches by country alone, giving 15 rows. The city dropdown then offers
        ' only that country's cities.
        page = b.Get("Companylist.aspx?x_CountryID=1&x_CityID=")
        Assert.Contains(Browser.Records(1, 15, 15), page)
        Assert.Contains("<option value=""2"">" & vbCrLf & "Bravo Town", page)
        Assert.DoesNotContain("Alpha City", page)
        page = b.Get("Companylist.aspx?x_CountryID=1&x_CityID=2")
        Assert.Contains(Browser.Records(1, 5, 5), page)
        Assert.Contains("Company 11", page)
        ' A bare request reuses the search kept in the session, and only reset brings back all 25
        ' rows.
        Assert.Contains(Browser.Records(1, 5, 5), b.Get("Companylist.aspx"))
        Assert.Contains(Browser.Records(1, 20, 25), b.Get("Companylist.aspx?cmd=reset"))
    End Sub

    <Fact>
    Public Sub SortsByAColumnOneWayThenTheOther()
        Dim b As Browser = Browser.LoggedIn("clerk")
        Assert.Contains("Companylist.aspx?order=CompanyCode&ordertype=ASC", b.Get("Companylist.aspx?cmd=reset"))
        ' The first click on the column lists Company 25 before 24 with sortup.gif. A second click
        ' reverses the order, and a bare request keeps the last direction.
        Dim page As String = b.Get("Companylist.aspx?order=CompanyCode")
        Assert.InRange(page.IndexOf("Company 25"), 0, page.IndexOf("Company 24"))
        Assert.Contains("sortup.gif", page)
        page = b.Get("Companylist.aspx?order=CompanyCode")
        Assert.InRange(page.IndexOf("Company 01"), 0, page.IndexOf("Company 02"))
        Assert.Contains("sortdown.gif", page)
        Assert.Contains("sortdown.gif", b.Get("Companylist.aspx"))
    End Sub

    <Fact>
    Public Sub LastPageShowsTheLastRecords()
        Dim b As Browser = Browser.LoggedIn("clerk")
        b.Get("Companylist.aspx?cmd=reset")
        ' start is the 1-based number of the first record, so start=21 shows records 21 to 25. The
        ' quote after "start=1" keeps the first-page link from matching start=11 or similar.
        Dim page As String = b.Get("Companylist.aspx?start=21")
        Assert.Equal(5, Rows(page))
        Assert.Contains(Browser.Records(21, 25, 25), page)
        Assert.Contains("nextdisab.gif", page)
        Assert.Contains("start=1""", page)
    End Sub

    <Fact>
    Public Sub AllRecordsPerPageIsKeptInTheSession()
        Dim b As Browser = Browser.LoggedIn("clerk")
        b.Get("Companylist.aspx?cmd=reset")
        ' ALL is kept in the session, so the bare request that follows still shows all 25 rows.
        ' Setting 20 again brings back paging.
        Assert.Equal(25, Rows(b.Get("Companylist.aspx?RecPerPage=ALL")))
        Dim page As String = b.Get("Companylist.aspx")
        Assert.Equal(25, Rows(page))
        Assert.Contains("<option value=""ALL"" selected=""selected"">", page)
        Assert.Equal(20, Rows(b.Get("Companylist.aspx?RecPerPage=20")))
    End Sub

    <Fact>
    Public Sub PrintViewShowsEveryRowWithoutSearchOrPager()
        Dim b As Browser = Browser.LoggedIn("clerk")
        Assert.Contains("export=print", b.Get("Companylist.aspx?cmd=reset"))
        ' The print view drops the pager form, the country search field and the print link itself.
        Dim page As String = b.Get("Companylist.aspx?export=print")
        Assert.Equal(25, Rows(page))
        Assert.DoesNotContain("ewpagerform", page)
        Assert.DoesNotContain("x_CountryID", page)
        Assert.DoesNotContain("export=print", page)
    End Sub

    <Fact>
    Public Sub NoMatchShowsNoRecordAndNoListRightsShowsNoPermission()
        Dim b As Browser = Browser.LoggedIn("clerk")
        b.Get("Companylist.aspx?cmd=reset")
        ' Country 3 with city 5 matches no company.
        Dim page As String = b.Get("Companylist.aspx?x_CountryID=3&x_CityID=5")
        Assert.Contains("No records found", page)
        Assert.Equal(0, Rows(page))
        ' A guest login lacks list rights and gets the permission message with no rows.
        page = Browser.LoggedIn("guest").Get("Companylist.aspx")
        Assert.Contains("You do not have permission to access this page", page)
        Assert.Equal(0, Rows(page))
    End Sub

    <Fact>
    Public Sub AddAndEditLinksFollowTheRights()
        ' admin sees add links, including the one with the CompanyDictionary detail, and an edit
        ' link per row. clerk gets neither.
        Dim page As String = Browser.LoggedIn("admin").Get("Companylist.aspx?cmd=reset")
        Assert.Contains("href=""Companyadd.aspx""", page)
        Assert.Contains("href=""Companyadd.aspx?showdetail=CompanyDictionary""", page)
        Assert.Contains("href=""Companyedit.aspx?CompanyID=1""", page)
        page = Browser.LoggedIn("clerk").Get("Companylist.aspx?cmd=reset")
        Assert.DoesNotContain("Companyadd.aspx", page)
        Assert.DoesNotContain("Companyedit.aspx", page)
    End Sub

    ' The lookup SQL goes to the browser TEA-encrypted: the cipher's known answer for a zero key
    ' and block
    <Fact>
    Public Sub TeaEncryptsTheKnownBlock()
        Assert.Equal("Qeo6CpS6qUA", cTEA.Encrypt(New String(ChrW(0), 8), ""))
    End Sub
End Class
