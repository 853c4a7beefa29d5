''' <summary>
''' What a response can't show readily: the sign-in redirects with the session values that decide
''' them, the replication check's error path, and CheckAppSettingsEncrypted.
''' </summary>
Public Class HostedTests

    Private Shared ReadOnly SiteConfig As String = File.ReadAllText(Path.Combine(SiteRoot, "web.config"))

    Public Sub New()
        ResetDatabase("7.5", 7580)
    End Sub

    <Fact>
    Public Sub WhoIsUpgradingDecidesTheSignInRedirect()
        Dim host As PageHost = PageHost.Create(SiteConfig)

        Assert.Null(host.SignInRedirect("alice", False))
        Assert.Equal("/upgrades/auth/ad.aspx", host.SignInRedirect("", False))
        Assert.Equal("/upgrades/auth/forms.aspx", host.SignInRedirect("", True))

        ' Maintenance mode is held by the user whose ID matches exactly, the lower-cased LOGON_USER.
        Execute("UPDATE [SystemSettings] SET [MaintenanceModeUserID] = @User", "@User", "alice")
        Assert.Null(host.SignInRedirect("ALICE", False))
        Assert.Equal("/error/upgradeinprogress.aspx", host.SignInRedirect("bob", False))

        ' With SAML in use, an unauthenticated session goes to the SAML sign-in, whether or not
        ' maintenance mode is recorded.
        Execute("UPDATE [SystemSettings] SET [AuthenticationOption] = @Option", "@Option", 19)
        Assert.Equal("/upgrades/auth/saml.aspx", host.SignInRedirect("alice", False))
        Execute("UPDATE [SystemSettings] SET [MaintenanceModeUserID] = NULL")
        Assert.Equal("/upgrades/auth/saml.aspx", host.SignInRedirect("", False))
    End Sub

    <Fact>
    Public Sub AnErrorInTheReplicationCheckIsLoggedAsDebugInfo()
        ' A build number that the schema-change filter can't parse.
        Execute("CREATE TABLE [syspublications] ([pubid] int NULL)")

        PageHost.Create(SiteConfig).CheckReplication("7580 7590")

        Dim logged As DataRow = Query("SELECT [Category], [Details], [Level] FROM [DebugInfo]").Rows.Cast(Of DataRow)().Single()
        Assert.Equal("General Error", logged("Category"))
        Assert.StartsWith("Error Code = ", CStr(logged("Details")))
        Assert.Equal("Error", logged("Level"))
    End Sub

    <Fact>
    Public Sub CheckAppSettingsEncryptedTellsWhetherTheRootAppSettingsAreProtected()
        Assert.False(PageHost.Create(SiteConfig).AppSettingsEncrypted())

        Dim protectedConfig As String = Regex.Replace(SiteConfig, "<appSettings>.*?</appSettings>",
            "<configProtectedData><providers><add name=""TestProtection"" type=""Base64Protection, Tests"" /></providers></configProtectedData>" &
            "<appSettings configProtectionProvider=""TestProtection""><EncryptedData>" &
            Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("<appSettings><add key=""SecretSplit1"" value=""a"" /></appSettings>")) &
            "</EncryptedData></appSettings>", RegexOptions.Singleline)
        Assert.True(PageHost.Create(protectedConfig).AppSettingsEncrypted())
    End Sub

End Class

''' <summary>A configuration protection provider for the test's web.config: base64, no key.</summary>
Public Class Base64Protection
    Inherits Configuration.ProtectedConfigurationProvider

    Public Overrides Function Decrypt(encryptedNode As Xml.XmlNode) As Xml.XmlNode
        Dim document As New Xml.XmlDocument()
        document.LoadXml(Text.Encoding.UTF8.GetString(Convert.FromBase64String(encryptedNode.InnerText)))
        Return document.DocumentElement
    End Function

    Public Overrides Function Encrypt(node As Xml.XmlNode) As Xml.XmlNode
        Throw New NotSupportedException()
    End Function
End Class
