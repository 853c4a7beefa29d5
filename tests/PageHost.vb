' Test helper: runs members of the page's class inside an ASP.NET application domain made over a
' copy of the site's bin and a web.config of the test's own, for what no response shows.

Imports System.Web
Imports System.Web.Hosting
Imports System.Web.SessionState

Public Class PageHost
    Inherits MarshalByRefObject

    Public Shared Function Create(webConfig As String) As PageHost
        Dim site As String = Path.Combine(Path.GetTempPath(), "step2-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(site, "bin"))
        For Each assembly As String In Directory.GetFiles(Path.Combine(SiteRoot, "bin"))
            File.Copy(assembly, Path.Combine(site, "bin", Path.GetFileName(assembly)))
        Next
        File.Copy(GetType(PageHost).Assembly.Location, Path.Combine(site, "bin", "Tests.dll"))
        File.WriteAllText(Path.Combine(site, "web.config"), webConfig)
        Return CType(ApplicationHost.CreateApplicationHost(GetType(PageHost), "/", site), PageHost)
    End Function

    ''' <summary>CheckAppSettingsEncrypted, called during a request as the site calls it.</summary>
    Public Function AppSettingsEncrypted() As Boolean
        HttpContext.Current = New HttpContext(New SimpleWorkerRequest("upgrades/step2.aspx", "", New StringWriter()))
        Return upgrades_step2.CheckAppSettingsEncrypted()
    End Function

    ''' <summary>
    ''' Where CheckUserCanPerformUpgrade sends a request that the host signed in as logonUser (empty
    ''' for none).
    ''' </summary>
    Public Function SignInRedirect(logonUser As String, formsBasedAuthentication As Boolean) As String
        PageInRequest(logonUser, "FormsBasedAuthentication", formsBasedAuthentication).CheckUserCanPerformUpgrade()
        Return HttpContext.Current.Response.RedirectLocation
    End Function

    Public Sub CheckReplication(buildNo As String)
        PageInRequest("alice", "BuildNo", buildNo).CheckDatabaseReplicationExists()
    End Sub

    ''' <summary>The page, in a request of its own with these session values.</summary>
    Private Function PageInRequest(logonUser As String, ParamArray sessionNamesAndValues() As Object) As ASP.upgrades_step2_aspx
        Dim context As New HttpContext(New SignedInRequest(logonUser))
        HttpContext.Current = context
        SessionStateUtility.AddHttpSessionStateToContext(context, New HttpSessionStateContainer("test", New SessionStateItemCollection(),
            New HttpStaticObjectsCollection(), 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
        For i As Integer = 0 To sessionNamesAndValues.Length - 1 Step 2
            context.Session(CStr(sessionNamesAndValues(i))) = sessionNamesAndValues(i + 1)
        Next
        Dim page As New ASP.upgrades_step2_aspx()
        ' Mono's Page hands out its context and Response only while it processes a request;
        ' ProcessRequest would set these fields, and then run every other check of the first load.
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        GetType(System.Web.UI.Page).GetField("_context", flags).SetValue(page, context)
        GetType(System.Web.UI.Page).GetField("_response", flags).SetValue(page, context.Response)
        Return page
    End Function

    Private Class SignedInRequest
        Inherits SimpleWorkerRequest

        Private ReadOnly logonUser As String

        Public Sub New(logonUser As String)
            MyBase.New("upgrades/step2.aspx", "", New StringWriter())
            Me.logonUser = logonUser
        End Sub

        Public Overrides Function GetServerVariable(name As String) As String
            Return If(name = "LOGON_USER", logonUser, MyBase.GetServerVariable(name))
        End Function
    End Class
End Class
