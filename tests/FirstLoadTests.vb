''' <summary>
''' The first load's checks, each with its own result. The licence check stays in force: with no
''' licence rows every first load is refused with /error/recordnotfound.aspx, and the page still
''' renders in that response.
''' </summary>
Public Class FirstLoadTests

    Public Sub New()
        ResetDatabase("7.5", 7580)
    End Sub

    <Fact>
    Public Sub FirstLoadShowsTheBuildsAndTheStartButtonBehindTheLicenceRefusal()
        Dim page As Page = New Browser("Alice").Open()

        Assert.Equal(302, page.Status)
        Assert.Equal("/error/recordnotfound.aspx", page.Location)
        Assert.Contains(">Version 7.5 (Build 7580)</span>", page.Html)
        Assert.Contains(">Version 8.5 (Build 8519)</span>", page.Html)
        Assert.Contains(".stLink2_Disabled {", page.Html)
        Assert.Contains("document.getElementById('UpgradeBuildNo').value;", page.Html)
        Assert.Contains("document.getElementById('UpgradeValid').value == 'OK';", page.Html)
        Assert.Contains("StartUpgrade(); return false;", page.Element("BeginUpgradeButton"))
        Assert.Null(page.Element("SchemaNotificationDiv"))
        Assert.Equal("7580", page.Field("UpgradeBuildNo"))
        Assert.Equal("7580", page.Field("OldBuildNo"))
    End Sub

    <Fact>
    Public Sub ReencryptionNotDoneRedirectsToTheReencryptionPage()
        Execute("UPDATE [SystemSettings] SET [Build7580Upgrade] = @Done", "@Done", False)

        Dim page As Page = New Browser("alice").Open()

        Assert.Equal("/upgrades/reencrypt7580/", page.Location)
        Assert.Null(page.Element("BeginUpgradeButton"))
    End Sub

    <Fact>
    Public Sub LicencesThatNeedAnnualSupportWithoutCurrentSupportAreRefused()
        ' 25 client access licences need annual support: none at all is refused, and so is support
        ' that expired yesterday.
        Execute("INSERT INTO [Licenses] ([LicenseType], [RegistrationName], [NoLicenses]) VALUES (@Type, @Name, @Count)",
                "@Type", "Client Access Licenses", "@Name", "Test", "@Count", 25)
        Assert.Equal("/error/annualsupportexpired.aspx", New Browser("alice").Open().Location)

        Execute("INSERT INTO [Licenses] ([LicenseType], [RegistrationName], [NoLicenses], [SupportExpires]) VALUES (@Type, @Name, @Count, @Expires)",
                "@Type", "Annual Support", "@Name", "Test", "@Count", 25, "@Expires", DateTime.Now.AddDays(-1))
        Assert.Equal("/error/annualsupportexpired.aspx", New Browser("alice").Open().Location)
    End Sub

    <Fact>
    Public Sub ReplicationWithASchemaChangeAheadDisablesTheStartButton()
        Execute("CREATE TABLE [syspublications] ([pubid] int NULL)")
        Execute("UPDATE [SystemSettings] SET [BuildNo] = @BuildNo", "@BuildNo", 8450)

        Dim page As Page = New Browser("alice").Open()

        Assert.NotNull(page.Element("SchemaNotificationDiv"))
        Assert.Contains("stLink2_Disabled", page.Element("BeginUpgradeButton"))
        Assert.DoesNotContain("StartUpgrade", page.Element("BeginUpgradeButton"))

        ' At the last build no schema change is ahead, and replication holds nothing back.
        Execute("UPDATE [SystemSettings] SET [BuildNo] = @BuildNo", "@BuildNo", 8519)
        page = New Browser("alice").Open()
        Assert.Null(page.Element("SchemaNotificationDiv"))
        Assert.Contains("StartUpgrade(); return false;", page.Element("BeginUpgradeButton"))
    End Sub

End Class
