''' <summary>
''' The upgrade run: one build per postback of the hidden UpgradeButton, from the first load's
''' form (behind the licence refusal), to the last build and its clean-up.
''' </summary>
Public Class UpgradeTests
    Implements IDisposable

    ''' <summary>
    ''' The constructor creates these files and Dispose deletes them; the upgrade run removes them
    ''' or keeps them depending on the build it started from.
    ''' </summary>
    Private Shared ReadOnly RetiredFiles() As String = {
        "images/folder.png", "passwords/browser/iframe.html",
        "App_JScript/jquery-1.9.1.min.js", "App_JScript/jquery-3.3.1.min.js"}

    Private ReadOnly logFile As String = Path.Combine(SiteRoot, "upgrades", "upgradelog.txt")

    Public Sub New()
        ' xUnit makes a new instance for each test, so every test starts at version 7.5, build
        ' 7580, with the log removed.
        ResetDatabase("7.5", 7580)
        ' File.Delete does not throw when the log is absent.
        File.Delete(logFile)
        For Each retired As String In RetiredFiles
            ' The parent directories are made first because WriteAllText does not create them.
            Directory.CreateDirectory(Path.GetDirectoryName(SitePath(retired)))
            File.WriteAllText(SitePath(retired), "retired")
        Next
    End Sub

    Private Shared Function SitePath(relative As String) As String
        Return Path.Combine(SiteRoot, relative)
    End Function

    <Fact>
    Public Sub UpgradeMovesTheDatabaseOneBuildPerPostbackToTheLastBuild()
        Dim browser As New Browser("alice")
        Dim page As Page = browser.Open()
        Dim builds As New List(Of Integer)
        Do
            ' Each postback sends the previous response's form, which carries the hidden
            ' UpgradeBuildNo forward to the next step.
            page = browser.PostBack(page.Form(), "UpgradeButton")
            Assert.Equal(200, page.Status)
            ' A response that calls UpgradeComplete ends the run; any other response must schedule
            ' the next step.
            If page.Html.Contains("UpgradeComplete('") Then Exit Do
            Assert.Contains("NextUpgradeStep();", page.Html)
            builds.Add(CInt(page.Field("UpgradeBuildNo")))
            ' This fails on a 69th step instead of looping forever.
            Assert.InRange(builds.Count, 1, 68)
        Loop

        Assert.Equal(68, builds.Count)
        Assert.Equal(7583, builds.First())
        Assert.Equal(8519, builds.Last())
        ' The sequence equals its sorted, distinct form only if the builds strictly increase, with
        ' each one applied once.
        Assert.Equal(builds.OrderBy(Function(b) b).Distinct(), builds)
        ' UpgradeComplete reports 7580, the build the run started from.
        Assert.Contains("UpgradeComplete('7580');", page.Html)
        Assert.DoesNotContain("NextUpgradeStep();", page.Html)

        Dim settings As DataRow = Query("SELECT [Version], [BuildNo] FROM [SystemSettings]").Rows(0)
        Assert.Equal("8.5", settings("Version"))
        Assert.Equal(8519, settings("BuildNo"))
        Assert.False(Query("SELECT * FROM [PasswordLists]").Columns.Contains("IsPrivileged"))
        Assert.True(Query("SELECT * FROM [Passwords]").Columns.Contains("LastUpdatedBy"))
        Assert.Equal(0, Query("SELECT 1 AS Found WHERE OBJECT_ID('BrowserExtension', 'U') IS NOT NULL").Rows.Count)

        Dim log As String = File.ReadAllText(logFile)
        Assert.Contains("Build 7583 Upgrade Started.", log)
        Assert.Contains("Build 7615 completed successfully.", log)
        Assert.Contains("Build 8519 completed successfully.", log)
        ' Starting from 7580 comes before every retiring build, so all four files must be gone.
        Assert.All(RetiredFiles, Sub(retired) Assert.False(File.Exists(SitePath(retired)), retired))
        Assert.False(Directory.Exists(SitePath("passwords/browser")))
    End Sub

    <Fact>
    Public Sub RetiredFilesGoByTheBuildTheUpgradeStartedFrom()
        ' An upgrade that started at 8490 keeps what builds before 8488 retired and removes what
        ' builds before 8491 retired.
        Dim browser As New Browser("alice")
        Dim form As Dictionary(Of String, String) = browser.Open().Form()
        ' Jumping straight to the last build runs one step, which then completes.
        form("UpgradeBuildNo") = "8519"
        form("OldBuildNo") = "8490"

        Dim page As Page = browser.PostBack(form, "UpgradeButton")

        Assert.Contains("UpgradeComplete('8490');", page.Html)
        Assert.True(File.Exists(SitePath("App_JScript/jquery-1.9.1.min.js")))
        Assert.False(File.Exists(SitePath("App_JScript/jquery-3.3.1.min.js")))
        Assert.False(File.Exists(SitePath("images/folder.png")))
    End Sub

    <Fact>
    Public Sub ASessionWithoutBuildNoIsSentHome()
        Dim browser As New Browser("alice")
        Dim form As Dictionary(Of String, String) = browser.Open().Form()
        Execute("UPDATE [SystemSettings] SET [BuildNo] = NULL")
        ' The database has no BuildNo now, and a new session starts without the one saved on first
        ' load.
        browser.ForgetSession()

        Dim page As Page = browser.PostBack(form, "UpgradeButton")

        Assert.Equal("/", page.Location)
        ' The redirect happens before any step runs, so BuildNo stays NULL.
        Assert.Equal(DBNull.Value, Query("SELECT [BuildNo] FROM [SystemSettings]").Rows(0)("BuildNo"))
    End Sub

    <Fact>
    Public Sub APostbackFromAUserWhoDoesNotHoldMaintenanceModeRunsNoStep()
        Dim browser As New Browser("alice")
        Dim form As Dictionary(Of String, String) = browser.Open().Form()
        ' Another user now holds maintenance mode.
        Execute("UPDATE [SystemSettings] SET [MaintenanceModeUserID] = @User", "@User", "bob")

        Dim page As Page = browser.PostBack(form, "UpgradeButton")

        Assert.Equal("/error/upgradeinprogress.aspx", page.Location)
        ' BuildNo is unchanged at 7580, so no step ran.
        Assert.Equal(7580, Query("SELECT [BuildNo] FROM [SystemSettings]").Rows(0)("BuildNo"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each retired As String In RetiredFiles
            File.Delete(SitePath(retired))
        Next
        ' The directories are deleted recursively, and the Exists checks stop Delete from throwing
        ' DirectoryNotFoundException.
        If Directory.Exists(SitePath("passwords")) Then Directory.Delete(SitePath("passwords"), True)
        If Directory.Exists(SitePath("images")) Then Directory.Delete(SitePath("images"), True)
    End Sub

End Class
