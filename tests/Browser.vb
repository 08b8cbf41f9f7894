' A browser for the tests: keeps its cookies, follows no redirect by itself; and the database
' the site runs on
Public Class Browser
    ''' <summary>
    ''' Relative paths given to Get and Post resolve against this. "login.aspx" becomes SITE_URL +
    ''' "/Admin/login.aspx", and the trailing slash keeps "Admin" in the resolved path.
    ''' </summary>
    Public Shared ReadOnly SiteUrl As String = Environment.GetEnvironmentVariable("SITE_URL") & "/Admin/"
    Public Shared ReadOnly SiteDir As String = Environment.GetEnvironmentVariable("SITE_DIR")
    ''' <summary>
    ''' One container per Browser carries the session and login cookies from LoggedIn into every
    ''' later call on the same instance. A new Browser starts with none.
    ''' </summary>
    Public Cookies As New CookieContainer
    Public Status As Integer
    Public Location As String
    Public Body As String

    ''' <summary>
    ''' Logs in with the password equal to the user name and takes the 302 redirect as success. A
    ''' rejected login answers 200 with the form instead.
    ''' </summary>
    Public Shared Function LoggedIn(ByVal user As String) As Browser
        Dim b As New Browser
        b.Post("login.aspx", "username", user, "password", user)
        Assert.Equal(302, b.Status)
        Return b
    End Function

    Public Function [Get](ByVal path As String) As String
        Return Send("GET", path, Nothing, Nothing)
    End Function

    ' Posts name, value, name, value, ... as a plain form
    Public Function Post(ByVal path As String, ParamArray fields As String()) As String
        Dim pairs As New List(Of String)
        ' Fields must come in name/value pairs, so their count must be even. Post(p, "username",
        ' "a b") sends "username=a%20b".
        For i As Integer = 0 To fields.Length - 1 Step 2
            pairs.Add(Uri.EscapeDataString(fields(i)) & "=" & Uri.EscapeDataString(fields(i + 1)))
        Next
        Return Send("POST", path, "application/x-www-form-urlencoded", Encoding.UTF8.GetBytes(String.Join("&", pairs)))
    End Function

    ' Posts the fields as multipart/form-data, with a file when fileField is given
    Public Function PostMultipart(ByVal path As String, ByVal fields As Dictionary(Of String, String), ByVal fileField As String, ByVal fileName As String, ByVal data As Byte()) As String
        ' The boundary is built from the clock's ticks, so each body gets a new one.
        Dim boundary As String = "----TestBoundary" & DateTime.Now.Ticks
        Dim body As New MemoryStream
        Dim write = Sub(s As String)
                        Dim b As Byte() = Encoding.UTF8.GetBytes(s)
                        body.Write(b, 0, b.Length)
                    End Sub
        For Each field In fields
            write("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & field.Key & """" & vbCrLf & vbCrLf & field.Value & vbCrLf)
        Next
        ' The file part is written after all plain fields. Its bytes go in raw, and the CRLF
        ' closes the part before the final boundary.
        If fileField IsNot Nothing Then
            write("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & fileField & """; filename=""" & fileName & """" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
            body.Write(data, 0, data.Length)
            write(vbCrLf)
        End If
        write("--" & boundary & "--" & vbCrLf)
        Return Send("POST", path, "multipart/form-data; boundary=" & boundary, body.ToArray())
    End Function

    Private Function Send(ByVal method As String, ByVal path As String, ByVal contentType As String, ByVal data As Byte()) As String
        Dim request As HttpWebRequest = WebRequest.Create(New Uri(New Uri(SiteUrl), path))
        request.Method = method
        ' Redirects are not followed, so tests read the 302 and its Location themselves.
        request.AllowAutoRedirect = False
        request.CookieContainer = Cookies
        If data IsNot Nothing Then
            request.ContentType = contentType
            Using stream As Stream = request.GetRequestStream()
                stream.Write(data, 0, data.Length)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = request.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            response = ex.Response
        End Try
        Using response
            ' Status, Location and Body are overwritten on every call. Location is Nothing when
            ' the reply has no such header.
            Status = response.StatusCode
            Location = response.Headers("Location")
            Using reader As New StreamReader(response.GetResponseStream(), Encoding.UTF8)
                Body = reader.ReadToEnd()
            End Using
        End Using
        Return Body
    End Function

    ' The pager's line "Records N to M of T"
    Public Shared Function Records(ByVal first As Integer, ByVal last As Integer, ByVal total As Integer) As String
        ' Records(1, 20, 25) gives "Records&nbsp;1&nbsp;to&nbsp;20&nbsp;of&nbsp;25", matching the
        ' non-breaking spaces the pager writes.
        Return "Records&nbsp;" & first & "&nbsp;to&nbsp;" & last & "&nbsp;of&nbsp;" & total
    End Function

    ' Number of times a text stands in the page
    Public Shared Function Count(ByVal page As String, ByVal text As String) As Integer
        ' Counts non-overlapping matches from the length removed. For a 100-character page where a
        ' 10-character text occurs 3 times, the result is (100 - 70) \ 10 = 3.
        Return (page.Length - page.Replace(text, "").Length) \ text.Length
    End Function

    ''' <summary>
    ''' Reads the connection string of the first add under connectionStrings in the site's
    ''' web.config, so tests query the database the site runs on. Returns the first column of the
    ''' first row.
    ''' </summary>
    Public Shared Function Scalar(ByVal sql As String) As Object
        Dim config As New Xml.XmlDocument
        config.Load(Path.Combine(SiteDir, "web.config"))
        Using conn As New SqlConnection(config.SelectSingleNode("//connectionStrings/add/@connectionString").Value)
            conn.Open()
            Return New SqlCommand(sql, conn).ExecuteScalar()
        End Using
    End Function
End Class
