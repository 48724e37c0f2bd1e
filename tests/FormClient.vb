Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql

''' <summary>
''' A browser's side of the form over HTTP: signs in through the stand-in, keeps the cookies, and
''' posts the page back with every field as rendered, as a browser does.
''' </summary>
Public Class FormClient
    Public Shared ReadOnly Site As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080")
    Public Const Db As String = "Host=127.0.0.1;Database=bloodbank;Username=bloodbank;Password=bloodbank"
    Public ReadOnly Http As HttpClient
    Public Html As String = ""
    Public Url As String = ""

    Public Sub New(Optional ByVal HoCode As String = "H1")
        Http = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.Timeout = TimeSpan.FromMinutes(5)}
        If HoCode IsNot Nothing Then
            [Get]("/stubs/SignIn.aspx")
            SignIn(HoCode)
        End If
    End Sub

    ''' <summary>Signs in on the sign-in page that is open, as nurse NURSE1 of the given hospital.</summary>
    Public Function SignIn(ByVal HoCode As String) As String
        Return Post(New Dictionary(Of String, String) From {{"txtUserCode", "NURSE1"}, {"txtHoCode", HoCode}, {"btnSignIn", "Sign in"}})
    End Function

    Public Function [Get](ByVal Path As String) As String
        Dim response = Http.GetAsync(Site & Path).Result
        Url = response.RequestMessage.RequestUri.ToString()
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    ''' <summary>The form's fields as a browser would post them, with the given values on top.</summary>
    Public Function Post(ByVal Values As Dictionary(Of String, String)) As String
        Dim form = Fields()
        For Each pair In Values
            form(pair.Key) = pair.Value
        Next
        Dim action = WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Dim response = Http.PostAsync(New Uri(New Uri(Url), action), New FormUrlEncodedContent(form)).Result
        Url = response.RequestMessage.RequestUri.ToString()
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    ''' <summary>Posts with an ImageButton clicked, as name.x and name.y.</summary>
    Public Function Click(ByVal Button As String, Optional ByVal Values As Dictionary(Of String, String) = Nothing) As String
        Values = If(Values, New Dictionary(Of String, String))
        Values(Button & ".x") = "5"
        Values(Button & ".y") = "5"
        Return Post(Values)
    End Function

    ''' <summary>Posts with an HTML input button clicked, through __doPostBack.</summary>
    Public Function PostBack(ByVal Target As String, Optional ByVal Values As Dictionary(Of String, String) = Nothing) As String
        Values = If(Values, New Dictionary(Of String, String))
        Values("__EVENTTARGET") = Target
        Return Post(Values)
    End Function

    ''' <summary>The fields a browser posts; disabled ones too when asked, to read the page.</summary>
    Public Function Fields(Optional ByVal Disabled As Boolean = False) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each tag As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim name = Attr(tag.Value, "name"), type = If(Attr(tag.Value, "type"), "text")
            If name Is Nothing OrElse {"image", "submit", "button"}.Contains(type) Then Continue For
            If Not Disabled AndAlso tag.Value.Contains("disabled=""disabled""") AndAlso type <> "hidden" Then Continue For
            If type = "checkbox" AndAlso Not tag.Value.Contains("checked=""checked""") Then Continue For
            form(name) = If(Attr(tag.Value, "value"), If(type = "checkbox", "on", ""))
        Next
        For Each area As Match In Regex.Matches(Html, "<textarea[^>]*name=""([^""]*)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            form(WebUtility.HtmlDecode(area.Groups(1).Value)) = WebUtility.HtmlDecode(area.Groups(2).Value.TrimStart(ChrW(13), ChrW(10)))
        Next
        For Each list As Match In Regex.Matches(Html, "<select[^>]*name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim chosen = Regex.Match(list.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not chosen.Success Then chosen = Regex.Match(list.Groups(2).Value, "<option value=""([^""]*)""")
            form(WebUtility.HtmlDecode(list.Groups(1).Value)) = chosen.Groups(1).Value
        Next
        Return form
    End Function

    ''' <summary>The rendered names that end with the given text, in page order.</summary>
    Public Function FieldNames(ByVal Ending As String) As List(Of String)
        Return Regex.Matches(Html, "name=""([^""]*)""").Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value)).Where(Function(n) n.EndsWith(Ending)).ToList()
    End Function

    Public Function FieldName(ByVal Ending As String) As String
        Return FieldNames(Ending).Last()
    End Function

    Public Function Value(ByVal Name As String) As String
        Dim form = Fields(True)
        Return If(form.ContainsKey(Name), form(Name), "")
    End Function

    Public Function Checked(ByVal Name As String) As Boolean
        Return Fields(True).ContainsKey(Name)
    End Function

    ''' <summary>The listed component rows, as "SL no:name|type|pints" in screen order.</summary>
    Public Function Rows() As List(Of String)
        Dim form = Fields()
        Return form.Keys.Where(Function(k) k.EndsWith("$hidSLno")).Select(Function(k) k.Substring(0, k.Length - 7)).
            Select(Function(p) form(p & "hidSLno") & ":" & form(p & "hidComponentName") & "|" & form(p & "hidTypeName") & "|" & form(p & "hidPints")).ToList()
    End Function

    ''' <summary>Fills the footer entry of the component list, codes as the look-up puts them.</summary>
    Public Function Footer(ByVal Component As String, ByVal ComponentCode As String, ByVal Type As String, ByVal TypeCode As String, ByVal Pints As String) As Dictionary(Of String, String)
        Dim row = FieldName("$txtComponentName").Replace("txtComponentName", "")
        Return New Dictionary(Of String, String) From {{row & "txtComponentName", Component}, {row & "txtComponentNamehideList", ComponentCode},
            {row & "txtTypeName", Type}, {row & "txtTypeNamehideList", TypeCode}, {row & "txtPints", Pints}}
    End Function

    ''' <summary>Adds a component row through the footer's Add icon.</summary>
    Public Function AddRow(ByVal Component As String, ByVal ComponentCode As String, ByVal Type As String, ByVal TypeCode As String, ByVal Pints As String) As String
        Return Click(FieldName("$imgAdd"), Footer(Component, ComponentCode, Type, TypeCode, Pints))
    End Function

    ''' <summary>The warnings that the response shows through ShowError.</summary>
    Public Function Warnings() As List(Of String)
        Return Regex.Matches(Html, "ShowError\('Warning','([^']*)'\)").Select(Function(m) m.Groups(1).Value.Trim()).ToList()
    End Function

    Private Shared Function Attr(ByVal Tag As String, ByVal Name As String) As String
        Dim m = Regex.Match(Tag, "\s" & Name & "=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    Public Shared Function Scalar(ByVal Sql As String, ByVal ParamArray NameValues() As Object) As String
        Using conn As New NpgsqlConnection(Db)
            conn.Open()
            Using cmd As New NpgsqlCommand(Sql, conn)
                For i = 0 To NameValues.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(CStr(NameValues(i)), NameValues(i + 1))
                Next
                Return CStr(cmd.ExecuteScalar())
            End Using
        End Using
    End Function
End Class
