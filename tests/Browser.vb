Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql

''' <summary>
''' Drives the served site as a browser does: keeps its cookies, and posts the last page's form back
''' with its hidden fields, text boxes, checked radio buttons and selected options.
''' </summary>
Public Class Browser
    ''' <summary>
    ''' It is found once, by climbing from the test binaries' folder to the one that holds
    ''' src/web.config.
    ''' </summary>
    Public Shared ReadOnly SourceFolder As String = FindSourceFolder(AppDomain.CurrentDomain.BaseDirectory)
    ''' <summary>
    ''' Redirects are not followed, so tests see each redirect in Location, and the handler's cookie
    ''' container keeps the sign-in cookie across requests; PORT overrides port 8080.
    ''' </summary>
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}) With {
        .BaseAddress = New Uri("http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("PORT"), "8080"))}
    ''' <summary>
    ''' It holds the URL of the last request, against which the form's action is resolved.
    ''' </summary>
    Private _action As String

    Public Property Html As String
    Public Property Location As String

    Private Shared Function FindSourceFolder(folder As String) As String
        ' Each pass climbs one folder; with no src/web.config above, the climb reaches the root
        ' and Path.Combine fails on a null folder.
        Do Until File.Exists(Path.Combine(folder, "src", "web.config"))
            ' TrimEnd keeps a trailing separator from returning the same folder.
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return Path.Combine(folder, "src")
    End Function

    ''' <summary>Opens step 2 signed in as the login name, through the sign-in page.</summary>
    Public Shared Function SignedIn(loginName As String) As Browser
        Dim browser As New Browser
        ' The sign-in page's redirect is not followed, so step 2 is opened here with the cookie
        ' the page set.
        browser.Open("/mobile/cydetec/Login.aspx").Click("btnSignIn", "txtLoginName", loginName)
        Return browser.Open("/step2.aspx")
    End Function

    Public Function Open(url As String) As Browser
        _action = url
        Return Take(_client.GetAsync(url).Result)
    End Function

    Private Function Take(response As HttpResponseMessage) As Browser
        Html = response.Content.ReadAsStringAsync().Result
        ' A 5xx status fails the test with the server's error page as the message, while 4xx
        ' statuses and redirects pass through.
        If response.StatusCode >= HttpStatusCode.InternalServerError Then Throw New Exception(Html)
        Location = response.Headers.Location?.OriginalString
        Return Me
    End Function

    ''' <summary>Posts the form back with the changes given as name, value pairs.</summary>
    Public Function Post(eventTarget As String, ParamArray changes() As String) As Browser
        Dim fields = FormFields()
        ' ASP.NET reads __EVENTTARGET as the control that raised the postback, and it is empty for
        ' button clicks.
        fields("__EVENTTARGET") = eventTarget
        ' changes alternate name and value, so ("txtA", "1", "txtB", "2") sets two fields.
        For i = 0 To changes.Length - 1 Step 2
            fields(changes(i)) = changes(i + 1)
        Next
        Dim action = WebUtility.HtmlDecode(Regex.Match(Html, "<form [^>]*action=""([^""]*)""").Groups(1).Value)
        ' Resolving against the last URL turns a relative action such as ./step2.aspx from
        ' /step2.aspx into /step2.aspx.
        _action = New Uri(New Uri(_client.BaseAddress, _action), action).PathAndQuery
        Return Take(_client.PostAsync(_action, New FormUrlEncodedContent(fields)).Result)
    End Function

    Public Function Click(button As String, ParamArray changes() As String) As Browser
        ' A submit button counts as clicked when its name is posted, and here its value is its
        ' name, so Click("btnSignIn") posts btnSignIn=btnSignIn.
        Return Post(String.Empty, changes.Concat({button, button}).ToArray())
    End Function

    ''' <summary>Chooses the option with this text in an AutoPostBack list.</summary>
    Public Function Choose(list As String, text As String, ParamArray changes() As String) As Browser
        ' First throws when no option has this text.
        Dim value = Options(list).First(Function(o) o.Text = text).Value
        Return Post(list, changes.Concat({list, value}).ToArray())
    End Function

    Public Function Options(list As String) As List(Of (Value As String, Text As String, Selected As Boolean))
        ' Singleline lets the match span lines, and the lazy .*? stops at this list's own
        ' </select>.
        Dim body = Regex.Match(Html, "<select name=""" & list & """.*?</select>", RegexOptions.Singleline).Value
        ' Only options rendered as <option selected="selected" value=...> or <option value=...>
        ' match, and group 1 succeeding marks the selected one.
        Return Regex.Matches(body, "<option (selected=""selected"" )?value=""([^""]*)"">([^<]*)</option>").Cast(Of Match)() _
            .Select(Function(m) (WebUtility.HtmlDecode(m.Groups(2).Value), WebUtility.HtmlDecode(m.Groups(3).Value), m.Groups(1).Success)).ToList()
    End Function

    Public Function OptionTexts(list As String) As String()
        Return Options(list).Select(Function(o) o.Text).ToArray()
    End Function

    Public Function SelectedText(list As String) As String
        ' With no option selected, FirstOrDefault gives an empty tuple and the result is Nothing.
        Return Options(list).FirstOrDefault(Function(o) o.Selected).Text
    End Function

    ''' <summary>The radio buttons of a list: their labels, and whether each is checked.</summary>
    Public Function Radios(list As String) As List(Of (Text As String, Checked As Boolean))
        ' The back-reference \1 pairs each input list_N with the label that names it.
        Return Regex.Matches(Html, "<input id=""(" & list & "_\d+)""([^>]*)/><label for=""\1"">([^<]*)</label>").Cast(Of Match)() _
            .Select(Function(m) (WebUtility.HtmlDecode(m.Groups(3).Value), m.Groups(2).Value.Contains("checked="))).ToList()
    End Function

    ''' <summary>The start tag of the element with this id.</summary>
    Public Function Tag(id As String) As String
        Return Regex.Match(Html, "<[a-z]+ [^>]*id=""" & id & """[^>]*>").Value
    End Function

    Public Function FormFields() As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        ' Hidden and text inputs and checked radio buttons are taken, as a browser would post
        ' them, and other inputs are left out.
        For Each input As Match In Regex.Matches(Html, "<input ([^>]*)>")
            Dim type = Attribute(input.Value, "type")
            If type = "hidden" OrElse type = "text" OrElse (type = "radio" AndAlso input.Value.Contains("checked=")) Then
                fields(Attribute(input.Value, "name")) = Attribute(input.Value, "value")
            End If
        Next
        For Each list As Match In Regex.Matches(Html, "<select name=""([^""]+)""")
            Dim options = Me.Options(list.Groups(1).Value)
            ' Posts the selected option or, when none is marked, the first, as a browser does, and
            ' lists with no options are skipped.
            If options.Count > 0 Then fields(list.Groups(1).Value) = If(options.FirstOrDefault(Function(o) o.Selected).Value, options(0).Value)
        Next
        Return fields
    End Function

    Private Shared Function Attribute(tag As String, name As String) As String
        ' \s keeps a name such as name from matching the tail of data-name, and an absent
        ' attribute gives an empty string.
        Return WebUtility.HtmlDecode(Regex.Match(tag, "\s" & name & "=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>Runs SQL on the site's database, with the connection string of src/web.config.</summary>
    Public Shared Function Scalar(sql As String, ParamArray args() As Object) As Object
        ' The connection string is read from the first <add> under connectionStrings on every
        ' call, so tests use the site's own database.
        Dim connectionString = XDocument.Load(Path.Combine(SourceFolder, "web.config")).Descendants("connectionStrings").Elements("add").First().Attribute("connectionString").Value
        Using connection As New NpgsqlConnection(connectionString)
            connection.Open()
            Dim command As New NpgsqlCommand(sql, connection)
            For i = 0 To args.Length - 1
                command.Parameters.AddWithValue("p" & i, args(i))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function
End Class
