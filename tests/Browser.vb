Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Web

''' <summary>
''' Uses the started site as a browser without script does: it keeps the cookies, follows
''' redirects and posts a page's form back with the fields it holds.
''' </summary>
Public Class Browser

    Public Shared ReadOnly SiteUrl As String = Environment.GetEnvironmentVariable("STEP2_URL")

    Private ReadOnly client As New HttpClient(New HttpClientHandler() With {.CookieContainer = New CookieContainer()})

    Public Property Html As String
    Public Property Location As Uri

    Public Sub Open(ByVal path As String)
        Read(client.GetAsync(SiteUrl & path).Result)
    End Sub

    Public Sub SignIn(ByVal user As String)
        Open("/CydeTec/Login.aspx")
        Post(Nothing, "Login1$UserName", user, "Login1$Password", user, "Login1$LoginButton", "Log In")
    End Sub

    ''' <summary>
    ''' Posts the form back as a change of eventTarget, with the fields changed as the name/value
    ''' pairs say.
    ''' </summary>
    Public Sub Post(ByVal eventTarget As String, ByVal ParamArray nameValuePairs() As String)
        Dim fields As Dictionary(Of String, String) = FormFields()
        fields("__EVENTTARGET") = eventTarget
        For i As Integer = 0 To nameValuePairs.Length - 1 Step 2
            fields(nameValuePairs(i)) = nameValuePairs(i + 1)
        Next
        Read(client.PostAsync(Location, New FormUrlEncodedContent(fields)).Result)
    End Sub

    ''' <summary>
    ''' The texts of a drop-down list's options.
    ''' </summary>
    Public Function Options(ByVal name As String) As String()
        Return Regex.Matches(SelectHtml(name), "<option[^>]*>([^<]*)</option>").Cast(Of Match)().
            Select(Function(m) HttpUtility.HtmlDecode(m.Groups(1).Value)).ToArray()
    End Function

    Public Function Field(ByVal name As String) As String
        Dim value As String = Nothing
        FormFields().TryGetValue(name, value)
        Return value
    End Function

    Private Sub Read(ByVal response As HttpResponseMessage)
        Location = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
    End Sub

    Private Function SelectHtml(ByVal name As String) As String
        Return Regex.Match(Html, "<select name=""" & Regex.Escape(name) & """.*?</select>", RegexOptions.Singleline).Value
    End Function

    ''' <summary>
    ''' What the browser would post: inputs with their values (radio buttons when checked), and
    ''' each drop-down list's selected option, else its first.
    ''' </summary>
    Private Function FormFields() As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim attributes As Dictionary(Of String, String) = Regex.Matches(input.Value, "([\w$]+)=""([^""]*)""").Cast(Of Match)().
                ToDictionary(Function(m) m.Groups(1).Value, Function(m) HttpUtility.HtmlDecode(m.Groups(2).Value))
            Dim type As String = attributes("type")
            If attributes.ContainsKey("name") AndAlso (type = "hidden" OrElse type = "text" OrElse (type = "radio" AndAlso attributes.ContainsKey("checked"))) Then
                fields(attributes("name")) = If(attributes.ContainsKey("value"), attributes("value"), "")
            End If
        Next

        For Each list As Match In Regex.Matches(Html, "<select name=""([^""]+)"".*?</select>", RegexOptions.Singleline)
            Dim chosen As Match = Regex.Match(list.Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not chosen.Success Then chosen = Regex.Match(list.Value, "<option[^>]* value=""([^""]*)""")
            If chosen.Success Then fields(list.Groups(1).Value) = HttpUtility.HtmlDecode(chosen.Groups(1).Value)
        Next

        Return fields
    End Function

End Class
