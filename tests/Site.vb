Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports MySqlConnector

''' <summary>
''' Drives the site that start.sh serves as a browser does, and reads the database that it uses.
''' </summary>
Public Module Site
    ''' <summary>
    ''' SITE_URL overrides the local address. The trailing slash lets relative paths resolve under
    ''' it.
    ''' </summary>
    Public ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080/")

    Public Function NewClient() As HttpClient
        ' The cookie container carries the session cookie from call to call. With redirects off,
        ' each 302 is returned as it is.
        Return New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False}) With {.BaseAddress = New Uri(BaseUrl)}
    End Function

    ''' <summary>A client signed in through the sign-in stand-in.</summary>
    Public Function SignIn() As HttpClient
        Dim client As HttpClient = NewClient()
        ' The sign-in handler reads the codes from the request, so a GET with a query string is
        ' enough. Its redirect is not followed, but the session is set.
        client.GetAsync("signin.ashx?UserCode=TESTER&HoCode=H1").Wait()
        Return client
    End Function

    Public Function GetPage(client As HttpClient, url As String) As String
        ' GetStringAsync throws on any status outside 2xx, so a redirected page such as one
        ' without a session fails here.
        Return client.GetStringAsync(url).Result
    End Function

    ''' <summary>
    ''' Posts the page's form with what a browser sends: every enabled field as the page shows it,
    ''' then the changes ("name=value"; "name" alone leaves the field out, as an unticked box).
    ''' </summary>
    Public Function Post(client As HttpClient, page As String, ParamArray changes() As String) As String
        Dim form As Dictionary(Of String, String) = Fields(page)
        For Each change As String In changes
            Dim parts() As String = change.Split("="c, 2)
            ' Split with a limit of 2 keeps any later "=" in the value. A later change to the same
            ' name replaces an earlier one.
            If parts.Length = 2 Then form(parts(0)) = parts(1) Else form.Remove(parts(0))
        Next
        ' The first form's action is HTML-decoded so that "&amp;" in its query string, as with
        ' ldcslno, becomes "&". A relative action resolves against BaseAddress.
        Dim action As String = WebUtility.HtmlDecode(Regex.Match(page, "<form [^>]*action=""([^""]*)""").Groups(1).Value)
        ' Redirects are not followed, so the body of whatever status comes back is returned.
        Dim response As HttpResponseMessage = client.PostAsync(action, New FormUrlEncodedContent(form)).Result
        Return response.Content.ReadAsStringAsync().Result
    End Function

    Private Function Fields(page As String) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(page, "<input [^>]*>")
            Dim type As String = Attribute(input.Value, "type")
            ' Disabled inputs, buttons and unticked boxes are left out, as a browser leaves them
            ' out. The disabled test is a plain substring check on the whole tag.
            If input.Value.Contains("disabled") OrElse type = "submit" OrElse type = "button" OrElse
               (type = "checkbox" AndAlso Not input.Value.Contains("checked")) Then Continue For
            ' Hidden fields such as the view state are kept. A ticked box without a value sends
            ' "on", and any other input without a value sends "".
            form(Attribute(input.Value, "name")) = If(Attribute(input.Value, "value"), If(type = "checkbox", "on", ""))
        Next
        For Each list As Match In Regex.Matches(page, "<select ([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            If list.Groups(1).Value.Contains("disabled") Then Continue For
            Dim options As MatchCollection = Regex.Matches(list.Groups(2).Value, "<option [^>]*>")
            ' As in a browser, the selected option is used, or else the first one. A list with no
            ' options sends "".
            Dim chosen As Match = If(options.FirstOrDefault(Function(o) o.Value.Contains("selected")), options.FirstOrDefault())
            form(Attribute(list.Groups(1).Value, "name")) = If(chosen Is Nothing, "", Attribute(chosen.Value, "value"))
        Next
        For Each area As Match In Regex.Matches(page, "<textarea ([^>]*)>(.*?)</textarea>", RegexOptions.Singleline)
            ' HTML drops a newline right after the opening tag, so leading CR and LF characters
            ' are trimmed to match.
            If Not area.Groups(1).Value.Contains("disabled") Then form(Attribute(area.Groups(1).Value, "name")) = WebUtility.HtmlDecode(area.Groups(2).Value).TrimStart(ChrW(13), ChrW(10))
        Next
        Return form
    End Function

    Private Function Attribute(tag As String, name As String) As String
        ' "(^|\s)" makes the name start at a word boundary, so "name" does not match inside a
        ' longer attribute. Only double-quoted values are found; a missing attribute gives
        ' Nothing.
        Dim found As Match = Regex.Match(tag, "(^|\s)" & name & "=""([^""]*)""")
        Return If(found.Success, WebUtility.HtmlDecode(found.Groups(2).Value), Nothing)
    End Function

    ''' <summary>The value that the page shows in the input, or the option selected in the list.</summary>
    Public Function Value(page As String, id As String) As String
        Dim list As Match = Regex.Match(page, "<select [^>]*id=""" & id & """[^>]*>(.*?)</select>", RegexOptions.Singleline)
        ' Needs an option whose first attribute is selected="selected". Unlike Fields, this does
        ' not fall back to the first option, so a list with none selected gives Nothing.
        If list.Success Then Return Attribute(Regex.Match(list.Groups(1).Value, "<option selected=""selected""[^>]*>").Value, "value")
        Dim area As Match = Regex.Match(page, "<textarea [^>]*id=""" & id & """[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
        If area.Success Then Return WebUtility.HtmlDecode(area.Groups(1).Value).Trim()
        ' An input that is missing or has no value reads as "".
        Return If(Attribute(Regex.Match(page, "<input [^>]*id=""" & id & """[^>]*>").Value, "value"), "")
    End Function

    Public Function IsDisabled(page As String, id As String) As Boolean
        ' Checks only input and select tags, so a disabled textarea reads as enabled.
        Return Regex.Match(page, "<(input|select) [^>]*id=""" & id & """[^>]*>").Value.Contains("disabled")
    End Function

    ''' <summary>The messages that the page's scripts show through ShowError, as "type: message".</summary>
    Public Function Messages(page As String) As List(Of String)
        ' Collects each ShowError('type','message') call in the page's scripts, in page order.
        Return Regex.Matches(page, "ShowError\('(\w+)','([^']*)'\)").Select(Function(m) m.Groups(1).Value & ": " & m.Groups(2).Value).ToList()
    End Function

    ''' <summary>Runs SQL on the site's database, with the connection string of its Web.config.</summary>
    Public Function Query(sql As String, ParamArray parameters() As Object) As DataTable
        ' The path climbs four levels from the test output folder to the site's Web.config. The
        ' first connection string there is the one used.
        Dim config As XDocument = XDocument.Load(Path.Combine(AppContext.BaseDirectory, "../../../../src/Web.config"))
        Using connection As New MySqlConnection(config.Descendants("connectionStrings").Elements("add").First().Attribute("connectionString").Value)
            connection.Open()
            Dim command As New MySqlCommand(sql, connection)
            For i As Integer = 0 To parameters.Length - 1
                ' Parameters are positional, named @p0, @p1 and so on, unlike SqlHelper's name and
                ' value pairs.
                command.Parameters.AddWithValue("@p" & i, parameters(i))
            Next
            Dim table As New DataTable
            table.Load(command.ExecuteReader())
            Return table
        End Using
    End Function
End Module
