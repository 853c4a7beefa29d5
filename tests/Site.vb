' Test helpers: a browser's side of the running site (./site test starts it) and the site's
' database, reached through the SQL Server stand-in with the site's own connection string.

Imports System.Data.SqlClient
Imports System.Net
Imports System.Xml

''' <summary>
''' Every Browser sends each request to this one page, and its base address is read from SITE_URL
''' once, when the type is first used.
''' </summary>
Public Class Browser
    Public Shared ReadOnly PageUrl As String = Environment.GetEnvironmentVariable("SITE_URL") & "/upgrades/step2.aspx"

    ''' <summary>
    ''' The container keeps the session cookie between Open and PostBack calls, so successive
    ''' requests share one server session until ForgetSession replaces it.
    ''' </summary>
    Private cookies As New CookieContainer()
    ''' <summary>
    ''' Nothing means no Authorization header is sent at all.
    ''' </summary>
    Private ReadOnly user As String

    ''' <summary>A browser whose requests carry Basic credentials for user, or none.</summary>
    Public Sub New(Optional user As String = Nothing)
        Me.user = user
    End Sub

    Public Function Open() As Page
        Return Send(Nothing)
    End Function

    ''' <summary>Posts a page's form back, as a click on the control named target would.</summary>
    Public Function PostBack(form As Dictionary(Of String, String), target As String) As Page
        ' ASP.NET reads __EVENTTARGET to learn which control raised the postback; the caller's
        ' dictionary is changed in place, so it keeps these two keys afterwards.
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = ""
        ' Each key and value is percent-escaped and the pairs are joined with &; for example {"a
        ' b": "1", "c": "x&y"} becomes "a%20b=1&c=x%26y".
        Return Send(String.Join("&", form.Select(Function(f) Uri.EscapeDataString(f.Key) & "=" & Uri.EscapeDataString(f.Value))))
    End Function

    Public Sub ForgetSession()
        ' A new, empty container drops the session cookie, so the next request starts a fresh
        ' server session.
        cookies = New CookieContainer()
    End Sub

    Private Function Send(formData As String) As Page
        Dim request As HttpWebRequest = CType(WebRequest.Create(PageUrl), HttpWebRequest)
        ' Redirects are not followed, so tests read the redirect status and its Location header
        ' themselves.
        request.AllowAutoRedirect = False
        request.CookieContainer = cookies
        ' 120000 ms allows each request up to two minutes.
        request.Timeout = 120000
        ' Every user has the fixed password "password"; for "alice", the header is "Basic " plus
        ' the Base64 of "alice:password".
        If user IsNot Nothing Then request.Headers("Authorization") = "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(user & ":password"))
        If formData IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Using body As New StreamWriter(request.GetRequestStream())
                body.Write(formData)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse)
        End Try
        Using response
            Using reader As New StreamReader(response.GetResponseStream())
                ' Location is Nothing when the response has no such header.
                Return New Page With {.Status = CInt(response.StatusCode), .Location = response.Headers("Location"), .Html = reader.ReadToEnd()}
            End Using
        End Using
    End Function
End Class

Public Class Page
    Public Status As Integer
    Public Location As String
    Public Html As String

    ''' <summary>The form's fields as a browser would post them.</summary>
    Public Function Form() As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        ' An input's name and value map to "" when either attribute is missing, because Attribute
        ' returns "" when it finds no match; a repeated name keeps its last value.
        For Each input As Match In Regex.Matches(Html, "<input\s[^>]*>")
            fields(Attribute(input.Value, "name")) = Web.HttpUtility.HtmlDecode(Attribute(input.Value, "value"))
        Next
        ' The optional \r?\n? drops the line break that directly follows the opening tag; with
        ' Singleline, the lazy (.*?) spans lines and stops at the first closing tag.
        For Each area As Match In Regex.Matches(Html, "<textarea[^>]*name=""([^""]+)""[^>]*>\r?\n?(.*?)</textarea>", RegexOptions.Singleline)
            fields(area.Groups(1).Value) = Web.HttpUtility.HtmlDecode(area.Groups(2).Value)
        Next
        Return fields
    End Function

    Public Function Field(name As String) As String
        ' Throws KeyNotFoundException when the form has no field of that name.
        Return Form()(name)
    End Function

    ''' <summary>The opening tag of the element with this id.</summary>
    Public Function Element(id As String) As String
        ' The id goes into the pattern unescaped, so it must contain no regex metacharacters; the
        ' first matching tag in the HTML wins.
        Dim tag As Match = Regex.Match(Html, "<\w+\s[^>]*id=""" & id & """[^>]*>")
        Return If(tag.Success, tag.Value, Nothing)
    End Function

    Private Shared Function Attribute(tag As String, name As String) As String
        ' Only a double-quoted attribute preceded by whitespace matches; a failed match gives ""
        ' rather than Nothing.
        Return Regex.Match(tag, "\s" & name & "=""([^""]*)""").Groups(1).Value
    End Function
End Class

Public Module Database
    Public ReadOnly SiteRoot As String = Environment.GetEnvironmentVariable("SITE_ROOT")

    ''' <summary>
    ''' The connection string is read from the site's web.config when the module is initialised, so
    ''' every Query uses the same one.
    ''' </summary>
    Private ReadOnly ConnectionString As String = ReadConnectionString()

    Private Function ReadConnectionString() As String
        Dim config As New XmlDocument()
        config.Load(Path.Combine(SiteRoot, "web.config"))
        ' The XPath picks the connectionString attribute of the add entry with this name; if there
        ' is no such entry, .Value throws.
        Return config.SelectSingleNode("//connectionStrings/add[@name='PasswordstateConnectionString']/@connectionString").Value
    End Function

    Public Function Query(sql As String, ParamArray namesAndValues() As Object) As DataTable
        ' Fill opens the closed connection and closes it again; Using disposes both objects even
        ' when the query fails.
        Using cn As New SqlConnection(ConnectionString), cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To namesAndValues.Length - 1 Step 2
                ' Arguments come as name, value pairs, and a Nothing value is sent as DBNull.Value
                ' so that SQL receives NULL; an odd count throws on the unpaired last name.
                cmd.Parameters.AddWithValue(CStr(namesAndValues(i)), If(namesAndValues(i + 1), DBNull.Value))
            Next
            Dim table As New DataTable()
            Call New SqlDataAdapter(cmd).Fill(table)
            Return table
        End Using
    End Function

    Public Sub Execute(sql As String, ParamArray namesAndValues() As Object)
        ' The statement runs through Query and the resulting table is discarded, so statements
        ' that return no rows work the same way.
        Query(sql, namesAndValues)
    End Sub

    ''' <summary>The settings row as the schema makes it, at the given build; no licences, no
    ''' replication, nothing logged.</summary>
    Public Sub ResetDatabase(version As String, buildNo As Integer)
        Execute("UPDATE [SystemSettings] SET [Version] = @Version, [BuildNo] = @BuildNo, [Build7580Upgrade] = 1, [FIPSMode] = 0, " &
                "[AuthenticationOption] = 0, [FormsBasedAuthentication] = 0, [MaintenanceModeUserID] = NULL", "@Version", version, "@BuildNo", buildNo)
        Execute("DELETE FROM [Licenses]")
        Execute("DELETE FROM [DebugInfo]")
        ' The syspublications table is dropped only if it exists, which leaves the no-replication
        ' state the summary describes.
        Execute("IF OBJECT_ID('syspublications', 'U') IS NOT NULL DROP TABLE [syspublications]")
    End Sub
End Module
