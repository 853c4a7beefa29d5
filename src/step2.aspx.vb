' Runs a database upgrade one build at a time from a single page. The first request checks that
' the build 7580 re-encryption flag is set and loads the FIPS setting that picks which secrets
' routine runs. It then confirms the user may upgrade, checks support licensing, records the
' database location and, on a replicated database, disables the begin button when a pending build
' changes the schema. Each click of the upgrade button compares the hidden build number against an
' ascending chain of thresholds, runs the one step it falls under, reloads the number from
' Session("BuildNo") and registers a client call for the next step. Once no threshold is left,
' retired files and folders are deleted and the client is told the upgrade is complete, with the
' build the run began from. Session values carry state between these calls: UserID, FIPSMode,
' MaintenanceModeUserID, DBLocation and BuildNo.
Imports System.Web
Imports System.Web.UI

Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports System.IO.Path
Imports System.Configuration
Imports System.Web.Configuration
Imports System.Web.UI.WebControls
Imports System.Web.HttpServerUtility
Imports Telerik.Web.UI
Imports Telerik.Web
Imports Telerik.Web.UI.Upload
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.Security
Imports System.Security.Principal
Imports Passwordstate.Crypto
Imports Passwordstate.Upgrade


''' <summary>
''' Code-behind page whose first-load checks and click handler share state through Session and
''' through two controls, UpgradeBuildNo and OldBuildNo. Implementing IRequiresSessionState gives
''' the request read and write access to session state, which every method here reads or writes.
''' </summary>
Public Class upgrades_step2
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' These protected fields are bound to the markup controls with matching IDs. RadScriptManager
    ''' derives from ScriptManager, which the click handler uses to register its startup scripts.
    ''' </summary>
    Protected WithEvents RadCodeBlock1 As Global.Telerik.Web.UI.RadCodeBlock
    Protected WithEvents RadScriptManager1 As Global.Telerik.Web.UI.RadScriptManager
    Protected WithEvents RadAjaxManager1 As Global.Telerik.Web.UI.RadAjaxManager
    Protected WithEvents RadTabStrip1 As Global.Telerik.Web.UI.RadTabStrip
    Protected WithEvents UpgradePage As Global.Telerik.Web.UI.RadPageView
    Protected WithEvents RadMultiPage1 As Global.Telerik.Web.UI.RadMultiPage


    ''' <summary>
    ''' Logon types for the dwLogonType argument of LogonUser. The values are the Windows
    ''' LOGON32_LOGON_* numbers, so they must not be renumbered.
    ''' </summary>
    Public Const LOGON32_LOGON_INTERACTIVE As Integer = 2
    Public Const LOGON32_LOGON_NETWORK As Integer = 3
    Public Const LOGON32_LOGON_BATCH As Integer = 4
    Public Const LOGON32_LOGON_SERVICE As Integer = 5
    Public Const LOGON32_LOGON_UNLOCK As Integer = 7
    Public Const LOGON32_LOGON_NETWORK_CLEARTEXT As Integer = 8
    Public Const LOGON32_LOGON_NEW_CREDENTIALS As Integer = 9

    ''' <summary>
    ''' Logon providers for the dwLogonProvider argument. Zero lets Windows choose its default
    ''' provider for the logon type.
    ''' </summary>
    Public Const LOGON32_PROVIDER_DEFAULT As Integer = 0
    Public Const LOGON32_PROVIDER_WINNT35 As Integer = 1
    Public Const LOGON32_PROVIDER_WINNT40 As Integer = 2
    Public Const LOGON32_PROVIDER_WINNT50 As Integer = 3
    ''' <summary>
    ''' Declares the Win32 LogonUser function from advapi32. It returns nonzero on success and zero
    ''' on failure. On success it writes a token handle into phToken, and the caller then owns that
    ''' handle and must close it.
    ''' </summary>
    Public Declare Function LogonUser Lib "advapi32.DLL" (ByVal lpszUserName As String, ByVal lpszDomain As String, ByVal lpszPassword As String, ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, ByRef phToken As IntPtr) As Integer




    ''' <summary>
    ''' First load runs the guard checks and seeds the hidden build fields. Postbacks check the user
    ''' again and raise the time limit, and the click handler does the step.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only the initial request runs the full chain of checks. The order matters, because
        ' several steps read session values that an earlier step writes. A Response.Redirect with
        ' the default end-response ends the request before the later steps can run.
        If Not Page.IsPostBack Then

            ' The labels read Version, BuildNo, ProposedVersion and ProposedBuildNo from session,
            ' so these must already be set when this page loads. A missing value concatenates as
            ' an empty string, which gives a label such as "Version  (Build )".
            CurrentBuildLabel.Text = "Version " & Session("Version") & " (Build " & Session("BuildNo") & ")"
            ProposedBuildLabel.Text = "Version " & Session("ProposedVersion") & " (Build " & Session("ProposedBuildNo") & ")"

            litHead.Text = Environment.NewLine & Passwordstate.Common.ReturnCSSStyling()

            ' Must run before the FIPS test below, because this call copies FIPSMode from
            ' SystemSettings into session. It also redirects to the re-encryption page, ending the
            ' request, when the build 7580 flag is not set.
            CheckIfBuild7580ReencryptionComplete()

            ' Both fields start at the same build. The click handler advances UpgradeBuildNo after
            ' each step, and its value picks the next step. OldBuildNo is written only here, so it
            ' keeps the starting build for the UpgradeComplete call and for the build-dependent
            ' deletions in RemoveOldFiles.
            UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))
            OldBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' Only a session value that compares equal to True selects the FIPS variant of the
            ' secrets routine; otherwise the standard one runs. Both run on first load only,
            ' because the postback branch does not call either of them.
            If HttpContext.Current.Session("FIPSMode") = True Then
                JoinSplitSecrets_FIPS()
            Else
                JoinSplitSecrets()
            End If

            ' The user check comes before the licence and location checks, so a request without a
            ' permitted user is redirected before any licence rows are read. Every redirect inside
            ' it ends the request.
            CheckUserCanPerformUpgrade()
            ' When no Client Access License row exists, this method redirects with endResponse
            ' False. The request therefore carries on through CheckDBLocation and the rest of this
            ' block, even though the browser is sent to the error page.
            CheckValidAnnualSupportLicense()
            ' Stores DBLocation in session for later use. The value is "0" when the query fails.
            CheckDBLocation()

            If UpgradeBuildNo.Text = "" Then
                Response.Redirect("/")
            End If

            ' Runs after the other checks. On a replicated database with a pending schema-changing
            ' build, it disables the begin button and shows the notice.
            CheckDatabaseReplicationExists()

            ' ScriptTimeout is in seconds, so 3600 allows one hour per request. Each upgrade step
            ' runs in its own postback, so the limit applies to a single step, not to the whole
            ' run.
            Server.ScriptTimeout = 3600
            Dim rSection As New System.Web.Configuration.HttpRuntimeSection()
            rSection.ExecutionTimeout = TimeSpan.FromMinutes(60)

        Else

            ' Each click of the upgrade button arrives as a postback, and one build step may run
            ' for a long time, so the one-hour limit is needed on this path too. The user is checked
            ' again first, so a postback from anyone who may not upgrade runs no step.
            CheckUserCanPerformUpgrade()
            Server.ScriptTimeout = 3600
            Dim rSection As New System.Web.Configuration.HttpRuntimeSection()
            rSection.ExecutionTimeout = TimeSpan.FromMinutes(60)
        End If
    End Sub


    ''' <summary>
    ''' Redirects the request away unless an authenticated user who may run the upgrade is present.
    ''' Every redirect here uses the default end-response, so a redirected request stops inside this
    ''' method. It depends on SAMLAuthenticationInUse for two things: the SAML decision and the
    ''' MaintenanceModeUserID session value that the last branch compares.
    ''' </summary>
    Sub CheckUserCanPerformUpgrade()

        ' In VB an unset session entry compares equal to "", so a missing UserID also counts as
        ' empty here. It is then filled from the Windows logon name, lowercased. When the site
        ' allows anonymous access, LOGON_USER is empty and UserID stays empty.
        If HttpContext.Current.Session("UserID") = "" Or IsDBNull(HttpContext.Current.Session("UserID")) Then
            HttpContext.Current.Session("UserID") = LCase(HttpContext.Current.Request.ServerVariables("LOGON_USER"))
        End If

        ' Called before the maintenance-mode test because it refreshes
        ' Session("MaintenanceModeUserID") from the database. It returns the text "True" or
        ' "False", so the comparison here is a string comparison.
        If SAMLAuthenticationInUse() = "True" Then
            ' Under SAML only the Authenticated session flag is tested. The maintenance-mode
            ' holder is not compared on this path.
            If Session("Authenticated") = True Then
                ' do nothing
            Else
                ' An unauthenticated SAML session is sent to the SAML login.
                Response.Redirect("/upgrades/auth/saml.aspx")
            End If
        Else
            ' A UserID that is still empty after the LOGON_USER fallback means no Windows identity
            ' reached the request. The user is sent to a login page chosen by the
            ' FormsBasedAuthentication session flag.
            If HttpContext.Current.Session("UserID") = "" Or IsDBNull(HttpContext.Current.Session("UserID")) Then
                If HttpContext.Current.Session("FormsBasedAuthentication") = True Then
                    Response.Redirect("/upgrades/auth/forms.aspx")
                Else
                    Response.Redirect("/upgrades/auth/ad.aspx")
                End If
            Else
                ' A non-empty MaintenanceModeUserID names the user who holds the upgrade, and
                ' anyone else is sent to the upgrade-in-progress page. For example, holder
                ' "admin1" with current UserID "admin2" redirects, while matching IDs pass. When
                ' the value is empty, any signed-in user passes.
                If Session("MaintenanceModeUserID") <> "" AndAlso Session("MaintenanceModeUserID") <> Session("UserID") Then
                    HttpContext.Current.Response.Redirect("/error/upgradeinprogress.aspx")
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reads every SystemSettings row and returns "True" when any row has AuthenticationOption 19,
    ''' and "False" otherwise. As a side effect it copies MaintenanceModeUserID into session. With
    ''' several rows the last row read wins, and with no rows the session value keeps what it had
    ''' before.
    ''' </summary>
    Function SAMLAuthenticationInUse() As String

        Dim sql As String = ""
        ' Declared As String, so False is stored as the text "False". Callers therefore compare
        ' the result with the string "True".
        Dim _isInUse As String = False

        ' Prefixes the SQL Server Native Client 11 provider name so the configured SQL Server
        ' connection string can be used with the OleDb classes.
        Dim cn As New OleDb.OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
        cn.Open()
        ' One query supplies both values. AuthenticationOption decides the result, and
        ' MaintenanceModeUserID is read for CheckUserCanPerformUpgrade.
        sql = "SELECT AuthenticationOption, MaintenanceModeUserID FROM [SystemSettings]"
        Dim cmd As New OleDb.OleDbCommand(sql, cn)
        Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()
        If dr.HasRows Then
            Do While dr.Read()

                Dim _authOption As String = dr("AuthenticationOption").ToString()
                Session("MaintenanceModeUserID") = dr("MaintenanceModeUserID").ToString()

                ' The flag is set once and never cleared, so one matching row is enough even if a
                ' later row holds a different option.
                If _authOption = "19" Then
                    _isInUse = "True"
                End If
            Loop
        End If
        dr.Dispose()
        cmd.Dispose()
        cn.Dispose()

        SAMLAuthenticationInUse = _isInUse

    End Function


    ''' <summary>
    ''' Opens the configuration at the application root and reports whether its appSettings section
    ''' is protected, that is, encrypted by a protected-configuration provider. Being Shared, it
    ''' reads no page or session state and needs no page instance.
    ''' </summary>
    Public Shared Function CheckAppSettingsEncrypted() As Boolean

        Dim _isEncrypted As Boolean = False
        Dim configuration = WebConfigurationManager.OpenWebConfiguration("~")
        Dim section = TryCast(configuration.GetSection("appSettings"), AppSettingsSection)

        If section.SectionInformation.IsProtected Then
            _isEncrypted = True
        End If

        CheckAppSettingsEncrypted = _isEncrypted

    End Function


    ''' <summary>
    ''' Guards the upgrade behind the build 7580 re-encryption. It reads Build7580Upgrade and
    ''' FIPSMode from SystemSettings, stores FIPSMode in session for Page_Load, and redirects to the
    ''' re-encryption page unless the flag converts to True. With an empty table the flag stays
    ''' False, so the user is redirected.
    ''' </summary>
    Sub CheckIfBuild7580ReencryptionComplete()

        Dim sql As String = ""
        Dim _reencryptionComplete As Boolean = False

        Dim cn As New OleDb.OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
        cn.Open()
        sql = "SELECT Build7580Upgrade, FIPSMode FROM [SystemSettings]"
        Dim cmd As New OleDb.OleDbCommand(sql, cn)
        Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()
        If dr.HasRows Then
            Do While dr.Read()
                ' FIPSMode is stored as the raw column value without conversion, so later tests
                ' compare whatever type the provider returns. With several rows the last row read
                ' wins.
                HttpContext.Current.Session("FIPSMode") = dr("FIPSMode")
                ' CBool turns a bit value into a Boolean, so 1 gives True and 0 gives False.
                _reencryptionComplete = CBool(dr("Build7580Upgrade"))
            Loop
        End If
        dr.Dispose()
        cmd.Dispose()
        cn.Dispose()

        If _reencryptionComplete = False Then
            ' Passing True ends the response, so nothing after this call in Page_Load runs for
            ' this request.
            HttpContext.Current.Response.Redirect("/upgrades/reencrypt7580/", True)
        End If

    End Sub


    ''' <summary>
    ''' Copies SystemSettings.DBLocation into session as text. When the query throws, "0" is stored
    ''' instead. When the query succeeds but returns no rows, the session value is left unchanged.
    ''' </summary>
    Sub CheckDBLocation()

        Dim sql As String = ""

        Try
            Dim cn As New OleDb.OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            cn.Open()
            sql = "SELECT DBLocation FROM [SystemSettings]"
            Dim cmd As New OleDb.OleDbCommand(sql, cn)
            Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()
                    ' ToString turns a NULL into an empty string, so the session value can be ""
                    ' as well as a stored location.
                    HttpContext.Current.Session("DBLocation") = dr("DBLocation").ToString()
                Loop
            End If
            dr.Dispose()
            cmd.Dispose()
            cn.Dispose()
        Catch ex As Exception
            ' If we get here, this means the install updated ran fine, but we haven't updated the database yet, so set to upgrading the main Passwordstate database
            HttpContext.Current.Session("DBLocation") = "0"
        End Try

    End Sub


    ''' <summary>
    ''' Looks for a syspublications user table in the connected database. If it exists, the method
    ''' shows the schema notice and disables the begin button when any build listed by
    ''' QuerySchemaBuildChanges is newer than Session("BuildNo"). Without that table the page stays
    ''' as it was. Errors are not rethrown but logged and kept in session, so the page still renders
    ''' with the button enabled.
    ''' </summary>
    Sub CheckDatabaseReplicationExists()

        Dim sql As String = ""
        Dim _replicationEnabled As Boolean = False

        Try
            Dim cn As New OleDb.OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            cn.Open()

            Dim builder As New SqlClient.SqlConnectionStringBuilder()
            builder.ConnectionString = ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString
            Dim _server = builder.DataSource
            Dim _database = builder.InitialCatalog


            ' OBJECT_ID with type 'U' is non-null only when a user table of that name is visible
            ' in the current database. Either way the batch returns exactly one row holding 1 or
            ' 0.
            sql = "IF OBJECT_ID('syspublications', 'U') IS NOT NULL "
            sql = sql & "SELECT 1 AS ReplicationExists "
            sql = sql & "ELSE "
            sql = sql & "SELECT 0 AS ReplicationExists"

            Dim cmd As New OleDb.OleDbCommand(sql, cn)
            Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()
                    ' The integer converts implicitly to Boolean, so 1 gives True and 0 gives
                    ' False.
                    _replicationEnabled = dr("ReplicationExists")
                Loop
            End If
            dr.Dispose()
            cmd.Dispose()
            cn.Dispose()

            If _replicationEnabled = True Then

                Dim _foundNewerBuildNoInTable As Boolean = False
                ' The list is built in memory on each call, so no database read is needed to
                ' decide whether a pending build changes the schema.
                Dim _schemaBuildChanges As DataTable = QuerySchemaBuildChanges()

                ' The filter text is built from the session build number, so that value must be a
                ' plain number. For current build 8450 the filter is "BuildNo > 8450", which
                ' matches 8459, 8488, 8501 and 8519, so the button is disabled. At 8519 nothing
                ' matches. An empty BuildNo gives "BuildNo > ", which throws and lands in the
                ' catch below.
                For Each _Row As DataRow In _schemaBuildChanges.Select("BuildNo > " & Session("BuildNo"))
                    _foundNewerBuildNoInTable = True
                Next

                If _foundNewerBuildNoInTable = True Then
                    ' Blocks the start in three ways: server-side Enabled, removal of the client
                    ' click script, and the disabled CSS class. The page keeps the rest of its
                    ' content.
                    SchemaNotificationDiv.Visible = True
                    BeginUpgradeButton.Enabled = False
                    BeginUpgradeButton.OnClientClick = Nothing
                    BeginUpgradeButton.CssClass = "stLink2_Disabled"
                End If

            End If

        Catch ex As Exception
            ' Only an exception whose message is exactly "RedirectException" takes the redirect
            ' branch. Every other exception is recorded under ErrorCode and stacktrace in session
            ' and written to the debug log.
            If ex.Message = "RedirectException" Then
                Response.Redirect("", True)
            Else
                ' Log the error
                HttpContext.Current.Session("ErrorCode") = ex.Message
                HttpContext.Current.Session("stacktrace") = ex.StackTrace
                Passwordstate.Common.AddDebugInfoData("General Error", "Error Code = " & ex.Message & ", StackTrace = " & ex.StackTrace, "Error")
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Returns one BuildNo row for each upgrade build that changes the schema. The list lives only
    ''' in code, so a new build that adds, drops or alters columns or objects must be added here as
    ''' well as to the step chain in UpgradeButton_Click. Otherwise replicated installs are not held
    ''' back before it. Row order does not matter, because the caller filters with DataTable.Select.
    ''' </summary>
    Function QuerySchemaBuildChanges() As DataTable

        ' These BuildNo's are checked to see if there is schema changes in them... Important that columns added, deleted or modifed are identified
        ' If a build has a script that creates a new table (with an insert into at the time the table is created), that is not necessarly an issue, but probably best to get a new screen-shot of that table's output and commit to source control
        ' This is because the replicated nodes wont be able to write to this table until the second node has synchronised/replicated the new table
        Dim schemaBuildChanges As New DataTable
        ' Added without a type, so the column holds strings and each build below is stored as
        ' text. Every listed number has four digits, the same width as the builds handled by the
        ' click handler.
        schemaBuildChanges.Columns.Add("BuildNo")

        ' Deleted Stored Procedure
        schemaBuildChanges.Rows.Add("7583")

        ' Deleted Table
        schemaBuildChanges.Rows.Add("7615")

        ' Added a column to a table
        schemaBuildChanges.Rows.Add("7641")

        ' Added a column to a table
        schemaBuildChanges.Rows.Add("7646")

        ' Added a column to a table
        schemaBuildChanges.Rows.Add("7668")

        ' Added a column to a table
        ' Deleted a column
        schemaBuildChanges.Rows.Add("7721")

        ' Added a column
        schemaBuildChanges.Rows.Add("7789")

        ' Added a column
        schemaBuildChanges.Rows.Add("7798")

        ' Added a table
        schemaBuildChanges.Rows.Add("7817")

        ' Added a column
        schemaBuildChanges.Rows.Add("7883")

        ' Added a column
        schemaBuildChanges.Rows.Add("8000")

        ' Added a column
        schemaBuildChanges.Rows.Add("8037")

        ' Added a column
        schemaBuildChanges.Rows.Add("8058")

        ' Added table
        schemaBuildChanges.Rows.Add("8091")

        ' Added column
        schemaBuildChanges.Rows.Add("8114")

        ' Added table
        schemaBuildChanges.Rows.Add("8165")

        ' Added columns (2)
        schemaBuildChanges.Rows.Add("8180")

        ' Added column to License table
        schemaBuildChanges.Rows.Add("8204")

        ' Added table
        schemaBuildChanges.Rows.Add("8215")

        ' Added column to Hosts and HostsAudit tables
        schemaBuildChanges.Rows.Add("8242")

        ' Added column to Hosts and HostsAudit tables
        schemaBuildChanges.Rows.Add("8256")

        ' Added columns (2)
        schemaBuildChanges.Rows.Add("8275")

        ' Added column to SystemSettings table
        schemaBuildChanges.Rows.Add("8325")

        ' Added columns (3)
        schemaBuildChanges.Rows.Add("8334")

        ' Added columns (3)
        schemaBuildChanges.Rows.Add("8361")

        ' Added column
        schemaBuildChanges.Rows.Add("8388")

        ' Added columns (2)
        schemaBuildChanges.Rows.Add("8411")

        ' Added columns (2)
        schemaBuildChanges.Rows.Add("8449")

        ' Added column
        schemaBuildChanges.Rows.Add("8459")

        ' Added column
        schemaBuildChanges.Rows.Add("8488")

        ' Deleted a column in the PasswordLists table (IsPrivileged)
        schemaBuildChanges.Rows.Add("8501")

        ' Added column
        schemaBuildChanges.Rows.Add("8519")

        QuerySchemaBuildChanges = schemaBuildChanges

    End Function


    ''' <summary>
    ''' Enforces support licensing before an upgrade. It loads every Client Access Licenses row, and
    ''' for each row whose NoLicenses is neither 5 nor 10, it requires every Annual Support row to
    ''' have a SupportExpires that is not earlier than the current time. Any failure redirects to an
    ''' error page. Rows come from a SqlDataSource run in code and are copied into local tables
    ''' before they are tested.
    ''' </summary>
    Sub CheckValidAnnualSupportLicense()

        Dim sql As String = ""
        ' Holds the Client Access License rows; annualSupportLicenses below holds the Annual
        ' Support rows with the same six columns.
        Dim availableLicenses As New DataTable
        availableLicenses.Columns.Add("LicenseID")
        availableLicenses.Columns.Add("LicenseType")
        availableLicenses.Columns.Add("RegistrationName")
        availableLicenses.Columns.Add("NoLicenses")
        availableLicenses.Columns.Add("SupportExpires")
        availableLicenses.Columns.Add("RegistrationKey")

        Dim annualSupportLicenses As New DataTable
        annualSupportLicenses.Columns.Add("LicenseID")
        annualSupportLicenses.Columns.Add("LicenseType")
        annualSupportLicenses.Columns.Add("RegistrationName")
        annualSupportLicenses.Columns.Add("NoLicenses")
        annualSupportLicenses.Columns.Add("SupportExpires")
        annualSupportLicenses.Columns.Add("RegistrationKey")

        Dim dv As DataView
        Dim aSds As New SqlDataSource()
        Dim DSArgs As DataSourceSelectArguments

        ' No sort or paging is requested. In its default DataSet mode, SqlDataSource.Select
        ' returns a DataView, which the loops below enumerate as DataRowView items.
        DSArgs = New DataSourceSelectArguments(Nothing)
        dv = Nothing

        ' Uses the plain connection string, without the OLE DB provider prefix the other queries
        ' add, because SqlDataSource talks to SQL Server through its default SqlClient provider.
        aSds.ConnectionString = ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString
        sql = "SELECT * FROM [Licenses] "
        sql = sql & "WHERE LicenseType = 'Client Access Licenses'"
        aSds.SelectCommand = sql
        dv = aSds.Select(DSArgs)

        ' Only six named columns are copied. Text fields are forced to strings, so a NULL
        ' RegistrationName or NoLicenses becomes an empty string.
        For Each dr As DataRowView In dv
            availableLicenses.Rows.Add(dr("LicenseID"), dr("LicenseType"), dr("RegistrationName").ToString(), dr("NoLicenses").ToString(), dr("SupportExpires"), dr("RegistrationKey").ToString())
        Next

        If availableLicenses.Rows.Count = 0 Then
            ' Records the page path and this method's name in session for the not-found page. It
            ' then redirects with endResponse False, which does not stop the request: the method
            ' returns normally and Page_Load continues with its remaining checks.
            HttpContext.Current.Session("FunctionCall") = "Page = " & Page.Request.Url.AbsolutePath & ", Method = " & System.Reflection.MethodBase.GetCurrentMethod().Name
            Response.Redirect("/error/recordnotfound.aspx", False)
        Else
            For Each dr As DataRow In availableLicenses.Rows

                ' Compares text with integers, so VB converts NoLicenses to a number. A row with
                ' 25 needs the support check, while 5 or 10 skips it. An empty value cannot be
                ' converted and makes the comparison throw. Both tests always run, because And
                ' does not short-circuit.
                If (dr("NoLicenses").ToString() <> 5 And dr("NoLicenses").ToString() <> 10) Then

                    ' This query runs again for every Client Access License row that needs a
                    ' support check, and each run appends to annualSupportLicenses without clearing
                    ' it. With two such rows, every Annual Support row is checked twice. The
                    ' result is the same, because each row must pass the same test every time.
                    sql = "SELECT * FROM [Licenses] "
                    sql = sql & "WHERE LicenseType = 'Annual Support'"
                    aSds.SelectCommand = sql
                    ' Running Select again with a new SelectCommand replaces dv. The Client Access
                    ' rows were already copied, so the outer loop over availableLicenses is not
                    ' affected.
                    dv = aSds.Select(DSArgs)

                    For Each dr2 As DataRowView In dv
                        annualSupportLicenses.Rows.Add(dr2("LicenseID"), dr2("LicenseType"), dr2("RegistrationName").ToString(), dr2("NoLicenses").ToString(), dr2("SupportExpires"), dr2("RegistrationKey").ToString())
                    Next

                    ' Having no Annual Support row at all counts as expired support. This redirect
                    ' ends the request.
                    If annualSupportLicenses.Rows.Count = 0 Then
                        Response.Redirect("/error/annualsupportexpired.aspx")

                    Else

                        ' Every Annual Support row is tested, so one expired row redirects even
                        ' when another row is current. With one row that expired a month ago and
                        ' one expiring a year ahead, the first row triggers the redirect.
                        For Each dr3 As DataRow In annualSupportLicenses.Rows

                            If annualSupportLicenses.Rows.Count = 0 Then
                                HttpContext.Current.Session("FunctionCall") = "Page = " & Page.Request.Url.AbsolutePath & ", Method = " & System.Reflection.MethodBase.GetCurrentMethod().Name
                                Response.Redirect("/error/recordnotfound.aspx", False)
                            Else

                                ' A NULL SupportExpires was copied as DBNull, whose ToString is
                                ' empty, so a missing date is treated as expired.
                                If dr3("SupportExpires").ToString() = "" Then
                                    Response.Redirect("/error/annualsupportexpired.aspx")
                                Else
                                    ' The date was stored as text in the local table and is
                                    ' converted back with CDate under the same server culture.
                                    ' With the current time at noon on a given day, an expiry at
                                    ' midnight that day is earlier and redirects, while an expiry
                                    ' at 13:00 that day passes.
                                    If CDate(dr3("SupportExpires")) < Passwordstate.Common.GetCurrentDateTime() Then
                                        Response.Redirect("/error/annualsupportexpired.aspx")
                                    End If
                                End If

                            End If
                        Next

                    End If

                End If
            Next
        End If

        ' Reached only when no ending redirect ran. A redirect that ends the request leaves this
        ' method before these lines.
        availableLicenses.Dispose()
        annualSupportLicenses.Dispose()

    End Sub


    ''' <summary>
    ''' Runs one upgrade step per click. The hidden build number selects the first Case whose
    ''' threshold is above it. That step's work runs, UpdateBuildNo receives the target version and
    ''' build, and the hidden field is reloaded from Session("BuildNo") so the next click can pick
    ''' the following step. A startup script then calls NextUpgradeStep on the client. At or past
    ''' the last threshold, the cleanup and completion branch runs instead.
    ''' </summary>
    Protected Sub UpgradeButton_Click(sender As Object, e As EventArgs) Handles UpgradeButton.Click

        ' An unset session entry compares equal to "", so a missing BuildNo also redirects. The
        ' redirect ends the request.
        If HttpContext.Current.Session("BuildNo") = "" Then
            Response.Redirect("/")
        End If

        Dim currentBuildNo As Integer

        ' CInt throws on an empty or non-numeric value, so the hidden field must hold a whole
        ' build number. Page_Load and every step below leave it that way.
        currentBuildNo = CInt(UpgradeBuildNo.Text)

        Threading.Thread.Sleep(500)

        ' Cases are tested from top to bottom and the first match wins, so the thresholds must
        ' stay in ascending order. With build 7600, the tests for 7583 and 7592 fail and Is < 7603
        ' runs Build_7603_Updates. A build equal to a threshold, such as 7603, falls through to
        ' the next case. A new build goes in as a new Case above Case Else, with a higher
        ' threshold.
        Select Case (currentBuildNo)

            Case Is < 7583
                ' The start message is written before the update routine, so the log shows which
                ' step was under way if the routine throws.
                UpdateUpgradeLogFile("Build 7583 Upgrade Started.")
                Build_7583_Updates()
                ' If the routine above throws, neither UpdateBuildNo nor the reload below runs, so
                ' the build number is not moved past a step that failed.
                UpdateBuildNo("7.5", "7583")
                ' The field is read back from session rather than set to 7583, so it matches
                ' whatever build is in session once UpdateBuildNo returns. If that value did not
                ' move, the next click would run this same case again.
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' Steps with no build-specific routine only write their two log lines and pass the new
            ' build to UpdateBuildNo, so an install moves through them one click each.
            Case Is < 7592
                UpdateUpgradeLogFile("Build 7592 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7592 completed successfully.")
                UpdateBuildNo("7.5", "7592")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' From this step on the version argument is "7.6", and it stays there until the 7721
            ' step. The first argument must match the build's line when a case is added.
            Case Is < 7603
                UpdateUpgradeLogFile("Build 7603 Upgrade Started.")
                Build_7603_Updates()
                UpdateBuildNo("7.6", "7603")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7610
                UpdateUpgradeLogFile("Build 7610 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7610 completed successfully.")
                UpdateBuildNo("7.6", "7610")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7615
                UpdateUpgradeLogFile("Build 7615 Upgrade Started.")
                Build_7615_Updates()
                UpdateBuildNo("7.6", "7615")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7619
                UpdateUpgradeLogFile("Build 7619 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7619 completed successfully.")
                UpdateBuildNo("7.6", "7619")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7623
                UpdateUpgradeLogFile("Build 7623 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7623 completed successfully.")
                UpdateBuildNo("7.6", "7623")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' Build 7641 is also listed in QuerySchemaBuildChanges. On a replicated database below
            ' this build, CheckDatabaseReplicationExists disables the begin button on first load.
            Case Is < 7641
                UpdateUpgradeLogFile("Build 7641 Upgrade Started.")
                Build_7641_Updates()
                UpdateBuildNo("7.6", "7641")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7646
                UpdateUpgradeLogFile("Build 7646 Upgrade Started.")
                Build_7646_Updates()
                UpdateBuildNo("7.6", "7646")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7668
                UpdateUpgradeLogFile("Build 7668 Upgrade Started.")
                Build_7668_Updates()
                UpdateBuildNo("7.6", "7668")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7676
                UpdateUpgradeLogFile("Build 7676 Upgrade Started.")
                Build_7676_Updates()
                UpdateBuildNo("7.6", "7676")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' The version argument moves to "7.7" here. Build 7721 is listed in
            ' QuerySchemaBuildChanges as well.
            Case Is < 7721
                UpdateUpgradeLogFile("Build 7721 Upgrade Started.")
                Build_7721_Updates()
                UpdateBuildNo("7.7", "7721")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7723
                UpdateUpgradeLogFile("Build 7723 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7723 completed successfully.")
                UpdateBuildNo("7.7", "7723")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7732
                UpdateUpgradeLogFile("Build 7732 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7732 completed successfully.")
                UpdateBuildNo("7.7", "7732")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7737
                UpdateUpgradeLogFile("Build 7737 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7737 completed successfully.")
                UpdateBuildNo("7.7", "7737")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7742
                UpdateUpgradeLogFile("Build 7742 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7742 completed successfully.")
                UpdateBuildNo("7.7", "7742")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7748
                UpdateUpgradeLogFile("Build 7748 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7748 completed successfully.")
                UpdateBuildNo("7.7", "7748")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7763
                UpdateUpgradeLogFile("Build 7763 Upgrade Started.")
                Build_7763_Updates()
                UpdateBuildNo("7.7", "7763")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7772
                UpdateUpgradeLogFile("Build 7772 Upgrade Started.")
                Build_7772_Updates()
                UpdateBuildNo("7.7", "7772")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7773
                UpdateUpgradeLogFile("Build 7773 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7773 completed successfully.")
                UpdateBuildNo("7.7", "7773")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7789
                UpdateUpgradeLogFile("Build 7789 Upgrade Started.")
                Build_7789_Updates()
                UpdateBuildNo("7.7", "7789")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7798
                UpdateUpgradeLogFile("Build 7798 Upgrade Started.")
                Build_7798_Updates()
                UpdateBuildNo("7.7", "7798")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' The version argument moves to "7.8" with this step, the first of that line handled
            ' here.
            Case Is < 7817
                UpdateUpgradeLogFile("Build 7817 Upgrade Started.")
                Build_7817_Updates()
                UpdateBuildNo("7.8", "7817")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7819
                UpdateUpgradeLogFile("Build 7819 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7819 completed successfully.")
                UpdateBuildNo("7.8", "7819")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7821
                UpdateUpgradeLogFile("Build 7821 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7821 completed successfully.")
                UpdateBuildNo("7.8", "7821")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7825
                UpdateUpgradeLogFile("Build 7825 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7825 completed successfully.")
                UpdateBuildNo("7.8", "7825")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7830
                UpdateUpgradeLogFile("Build 7830 Upgrade Started.")
                Build_7830_Updates()
                UpdateBuildNo("7.8", "7830")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7844
                UpdateUpgradeLogFile("Build 7844 Upgrade Started.")
                Build_7844_Updates()
                UpdateBuildNo("7.8", "7844")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7847
                UpdateUpgradeLogFile("Build 7847 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7847 completed successfully.")
                UpdateBuildNo("7.8", "7847")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7854
                UpdateUpgradeLogFile("Build 7854 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7854 completed successfully.")
                UpdateBuildNo("7.8", "7854")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7863
                UpdateUpgradeLogFile("Build 7863 Upgrade Started.")
                Build_7863_Updates()
                UpdateBuildNo("7.8", "7863")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7868
                UpdateUpgradeLogFile("Build 7868 Upgrade Started.")
                UpdateUpgradeLogFile("Build 7868 completed successfully.")
                UpdateBuildNo("7.8", "7868")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 7883
                UpdateUpgradeLogFile("Build 7883 Upgrade Started.")
                Build_7883_Updates()
                UpdateBuildNo("7.8", "7883")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' The version argument moves to "8.0". A run that starts at 7890 lands directly in
            ' this case, because every lower threshold is already at or below its build.
            Case Is < 8000
                UpdateUpgradeLogFile("Build 8000 Upgrade Started.")
                Build_8000_Updates()
                UpdateBuildNo("8.0", "8000")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8037
                UpdateUpgradeLogFile("Build 8037 Upgrade Started.")
                Build_8037_Updates()
                UpdateBuildNo("8.0", "8037")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8058
                UpdateUpgradeLogFile("Build 8058 Upgrade Started.")
                Build_8058_Updates()
                UpdateBuildNo("8.0", "8058")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8065
                UpdateUpgradeLogFile("Build 8065 Upgrade Started.")
                UpdateUpgradeLogFile("Build 8065 completed successfully.")
                UpdateBuildNo("8.0", "8065")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8071
                UpdateUpgradeLogFile("Build 8071 Upgrade Started.")
                Build_8071_Updates()
                UpdateBuildNo("8.0", "8071")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8091
                UpdateUpgradeLogFile("Build 8091 Upgrade Started.")
                Build_8091_Updates()
                UpdateBuildNo("8.0", "8091")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8097
                UpdateUpgradeLogFile("Build 8097 Upgrade Started.")
                Build_8097_Updates()
                UpdateBuildNo("8.0", "8097")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' The version argument moves to "8.1". From build 8097, each click comes here before
            ' reaching the 8136 step.
            Case Is < 8114
                UpdateUpgradeLogFile("Build 8114 Upgrade Started.")
                Build_8114_Updates()
                UpdateBuildNo("8.1", "8114")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8136
                UpdateUpgradeLogFile("Build 8136 Upgrade Started.")
                Build_8136_Updates()
                UpdateBuildNo("8.1", "8136")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8146
                UpdateUpgradeLogFile("Build 8146 Upgrade Started.")
                Build_8146_Updates()
                UpdateBuildNo("8.1", "8146")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8150
                UpdateUpgradeLogFile("Build 8150 Upgrade Started.")
                Build_8150_Updates()
                UpdateBuildNo("8.1", "8150")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8165
                UpdateUpgradeLogFile("Build 8165 Upgrade Started.")
                Build_8165_Updates()
                UpdateBuildNo("8.1", "8165")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8180
                UpdateUpgradeLogFile("Build 8180 Upgrade Started.")
                Build_8180_Updates()
                UpdateBuildNo("8.1", "8180")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' The version argument moves to "8.2" with this step, whose build is also in the
            ' schema-change list.
            Case Is < 8204
                UpdateUpgradeLogFile("Build 8204 Upgrade Started.")
                Build_8204_Updates()
                UpdateBuildNo("8.2", "8204")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8205
                UpdateUpgradeLogFile("Build 8205 Upgrade Started.")
                UpdateUpgradeLogFile("Build 8205 completed successfully.")
                UpdateBuildNo("8.2", "8205")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8215
                UpdateUpgradeLogFile("Build 8215 Upgrade Started.")
                Build_8215_Updates()
                UpdateBuildNo("8.2", "8215")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8225
                UpdateUpgradeLogFile("Build 8225 Upgrade Started.")
                Build_8225_Updates()
                UpdateBuildNo("8.2", "8225")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8242
                UpdateUpgradeLogFile("Build 8242 Upgrade Started.")
                Build_8242_Updates()
                UpdateBuildNo("8.2", "8242")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8256
                UpdateUpgradeLogFile("Build 8256 Upgrade Started.")
                Build_8256_Updates()
                UpdateBuildNo("8.2", "8256")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8275
                UpdateUpgradeLogFile("Build 8275 Upgrade Started.")
                Build_8275_Updates()
                UpdateBuildNo("8.2", "8275")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8284
                UpdateUpgradeLogFile("Build 8284 Upgrade Started.")
                Build_8284_Updates()
                UpdateBuildNo("8.2", "8284")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' The version argument moves to "8.3". This step's build appears in
            ' QuerySchemaBuildChanges too.
            Case Is < 8325
                UpdateUpgradeLogFile("Build 8325 Upgrade Started.")
                Build_8325_Updates()
                UpdateBuildNo("8.3", "8325")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8334
                UpdateUpgradeLogFile("Build 8334 Upgrade Started.")
                Build_8334_Updates()
                UpdateBuildNo("8.3", "8334")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8345
                UpdateUpgradeLogFile("Build 8345 Upgrade Started.")
                UpdateUpgradeLogFile("Build 8345 completed successfully.")
                UpdateBuildNo("8.3", "8345")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8361
                UpdateUpgradeLogFile("Build 8361 Upgrade Started.")
                Build_8361_Updates()
                UpdateBuildNo("8.3", "8361")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8388
                UpdateUpgradeLogFile("Build 8388 Upgrade Started.")
                Build_8388_Updates()
                UpdateBuildNo("8.3", "8388")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8397
                UpdateUpgradeLogFile("Build 8397 Upgrade Started.")
                UpdateUpgradeLogFile("Build 8397 completed successfully.")
                UpdateBuildNo("8.3", "8397")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' The version argument moves to "8.4" with this schema-changing step.
            Case Is < 8411
                UpdateUpgradeLogFile("Build 8411 Upgrade Started.")
                Build_8411_Updates()
                UpdateBuildNo("8.4", "8411")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8449
                UpdateUpgradeLogFile("Build 8449 Upgrade Started.")
                Build_8449_Updates()
                UpdateBuildNo("8.4", "8449")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8455
                UpdateUpgradeLogFile("Build 8455 Upgrade Started.")
                UpdateUpgradeLogFile("Build 8455 completed successfully.")
                UpdateBuildNo("8.4", "8455")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8459
                UpdateUpgradeLogFile("Build 8459 Upgrade Started.")
                Build_8459_Updates()
                UpdateBuildNo("8.4", "8459")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8488
                UpdateUpgradeLogFile("Build 8488 Upgrade Started.")
                Build_8488_Updates()
                UpdateBuildNo("8.4", "8488")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            Case Is < 8491
                UpdateUpgradeLogFile("Build 8491 Upgrade Started.")
                UpdateUpgradeLogFile("Build 8491 completed successfully.")
                UpdateBuildNo("8.4", "8491")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' The version argument moves to "8.5". Build 8501 is in the schema-change list as
            ' well.
            Case Is < 8501
                UpdateUpgradeLogFile("Build 8501 Upgrade Started.")
                Build_8501_Updates()
                UpdateBuildNo("8.5", "8501")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' The last threshold. A run at 8501 comes here and runs Build_8519_Updates, and once
            ' the session reads 8519, the next click falls to Case Else.
            Case Is < 8519
                UpdateUpgradeLogFile("Build 8519 Upgrade Started.")
                Build_8519_Updates()
                UpdateBuildNo("8.5", "8519")
                UpgradeBuildNo.Text = CInt(HttpContext.Current.Session("BuildNo"))

            ' Reached for any build of 8519 or higher. OldBuildNo still holds the build the run
            ' started from, and the client receives it in the UpgradeComplete call.
            Case Else
                ' This is our last build, so clean up any unwanted files
                RemoveOldFiles()

                ' Or we have got to the last section, so display the Upgrade Complete Message
                ScriptManager.RegisterStartupScript(Me, Me.GetType(), "myJavascript", "UpgradeComplete('" & OldBuildNo.Text & "');", True)

        End Select

        ' Registered with the same type and key "myJavascript" as the completion call. A
        ' registration whose type and key are already registered is ignored, so after Case Else
        ' the client gets only UpgradeComplete, and after any other case it gets NextUpgradeStep.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "myJavascript", "NextUpgradeStep();", True)

    End Sub


    Sub RemoveOldFiles()

        ' A single Try covers every deletion. The first delete that throws, for example on a
        ' locked or access-denied file, skips every deletion after it. Its error is logged as
        ' debug info, and the caller still reports the upgrade as complete. File.Delete
        ' does not throw for a missing file, but it does throw when the file's folder is gone.
        ' Directory.Delete throws for a missing folder. The Exists checks therefore keep one
        ' already-removed item from stopping the rest of the list.
        Try
            ' MapPath("~") gives the physical application root. Every path below is appended to it
            ' directly, so the list relies on that root ending in a directory separator.
            Dim rootFolder As String = Server.MapPath("~")

            ' Each retired page goes together with its bin entries, a .compiled file and an
            ' App_Web assembly that share the same suffix.
            If File.Exists(rootFolder & "error\dbroleupdaterequired.aspx") Then
                File.Delete(rootFolder & "error\dbroleupdaterequired.aspx")
            End If
            If File.Exists(rootFolder & "bin\dbroleupdaterequired.aspx.d741960f.compiled") Then
                File.Delete(rootFolder & "bin\dbroleupdaterequired.aspx.d741960f.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_dbroleupdaterequired.aspx.d741960f.dll") Then
                File.Delete(rootFolder & "bin\App_Web_dbroleupdaterequired.aspx.d741960f.dll")
            End If

            ' The file is deleted before its folder. Directory.Delete with True then removes the
            ' folder and anything still in it, including files not named here.
            If File.Exists(rootFolder & "passwords\browser\iframe.html") Then
                File.Delete(rootFolder & "passwords\browser\iframe.html")
            End If
            If Directory.Exists(rootFolder & "passwords\browser") Then
                Directory.Delete(rootFolder & "passwords\browser", True)
            End If
            If File.Exists(rootFolder & "App_JScript\cs_library.min.js") Then
                File.Delete(rootFolder & "App_JScript\cs_library.min.js")
            End If
            If File.Exists(rootFolder & "App_JScript\cs_library-7000.min.js") Then
                File.Delete(rootFolder & "App_JScript\cs_library-7000.min.js")
            End If
            If File.Exists(rootFolder & "App_JScript\cs_library-7223.min.js") Then
                File.Delete(rootFolder & "App_JScript\cs_library-7223.min.js")
            End If
            If File.Exists(rootFolder & "App_JScript\cs_library-7610.min.js") Then
                File.Delete(rootFolder & "App_JScript\cs_library-7610.min.js")
            End If
            If File.Exists(rootFolder & "App_JScript\cs_library-7623.js") Then
                File.Delete(rootFolder & "App_JScript\cs_library-7623.js")
            End If
            If File.Exists(rootFolder & "passwords\shared\viewpassword.aspx") Then
                File.Delete(rootFolder & "passwords\shared\viewpassword.aspx")
            End If
            If File.Exists(rootFolder & "bin\viewpassword.aspx.408d15b8.compiled") Then
                File.Delete(rootFolder & "bin\viewpassword.aspx.408d15b8.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_viewpassword.aspx.408d15b8.dll") Then
                File.Delete(rootFolder & "bin\App_Web_viewpassword.aspx.408d15b8.dll")
            End If

            If File.Exists(rootFolder & "App_Themes\stylesheet-7223.css") Then
                File.Delete(rootFolder & "App_Themes\stylesheet-7223.css")
            End If
            If File.Exists(rootFolder & "images\folder.png") Then
                File.Delete(rootFolder & "images\folder.png")
            End If
            If File.Exists(rootFolder & "images\folder_prop.png") Then
                File.Delete(rootFolder & "images\folder_prop.png")
            End If
            ' Windows file APIs accept forward slashes as separators, so this mixed form resolves
            ' to the same place as a backslash path.
            If File.Exists(rootFolder & "selfdestruct/App_Themes/stylesheet-7223.css") Then
                File.Delete(rootFolder & "selfdestruct/App_Themes/stylesheet-7223.css")
            End If

            If File.Exists(rootFolder & "passwords\hosts\pendingresets.aspx") Then
                File.Delete(rootFolder & "passwords\hosts\pendingresets.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_pendingresets.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_pendingresets.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "bin\pendingresets.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\pendingresets.aspx.3bf47617.compiled")
            End If

            If File.Exists(rootFolder & "passwords\hosts\bulkpermissions.aspx") Then
                File.Delete(rootFolder & "passwords\hosts\bulkpermissions.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_bulkpermissions.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_bulkpermissions.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "bin\bulkpermissions.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\bulkpermissions.aspx.3bf47617.compiled")
            End If

            If File.Exists(rootFolder & "passwords\hosts\permissions.aspx") Then
                File.Delete(rootFolder & "passwords\hosts\permissions.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_permissions.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_permissions.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "bin\permissions.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\permissions.aspx.3bf47617.compiled")
            End If

            If File.Exists(rootFolder & "passwords\hosts\reschedulefailedtask.aspx") Then
                File.Delete(rootFolder & "passwords\hosts\reschedulefailedtask.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_reschedulefailedtask.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_reschedulefailedtask.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "bin\reschedulefailedtask.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\reschedulefailedtask.aspx.3bf47617.compiled")
            End If

            If File.Exists(rootFolder & "passwords\hosts\resettasks.aspx") Then
                File.Delete(rootFolder & "passwords\hosts\resettasks.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_resettasks.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_resettasks.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "bin\resettasks.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\resettasks.aspx.3bf47617.compiled")
            End If

            If File.Exists(rootFolder & "passwords\hosts\linkscript.aspx") Then
                File.Delete(rootFolder & "passwords\hosts\linkscript.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_linkscript.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_linkscript.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "bin\linkscript.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\linkscript.aspx.3bf47617.compiled")
            End If
            If File.Exists(rootFolder & "bin\resettasks.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\resettasks.aspx.3bf47617.compiled")
            End If

            If File.Exists(rootFolder & "passwords\hosts\editresource.aspx") Then
                File.Delete(rootFolder & "passwords\hosts\editresource.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_editresource.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_editresource.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "bin\editresource.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\editresource.aspx.3bf47617.compiled")
            End If

            If File.Exists(rootFolder & "passwords\shared\resettasks.aspx") Then
                File.Delete(rootFolder & "passwords\shared\resettasks.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_resettasks.aspx.408d15b8.dll") Then
                File.Delete(rootFolder & "bin\App_Web_resettasks.aspx.408d15b8.dll")
            End If
            If File.Exists(rootFolder & "bin\resettasks.aspx.408d15b8.compiled") Then
                File.Delete(rootFolder & "bin\resettasks.aspx.408d15b8.compiled")
            End If

            If File.Exists(rootFolder & "setup\scripts\Get-Resources.ps1") Then
                File.Delete(rootFolder & "setup\scripts\Get-Resources.ps1")
            End If

            If File.Exists(rootFolder & "passwords\shared\passwordresethistory.aspx") Then
                File.Delete(rootFolder & "passwords\shared\passwordresethistory.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_passwordresethistory.aspx.408d15b8.dll") Then
                File.Delete(rootFolder & "bin\App_Web_passwordresethistory.aspx.408d15b8.dll")
            End If
            If File.Exists(rootFolder & "bin\passwordresethistory.aspx.408d15b8.compiled") Then
                File.Delete(rootFolder & "bin\passwordresethistory.aspx.408d15b8.compiled")
            End If

            If File.Exists(rootFolder & "passwords\shared\existingadaccount.aspx") Then
                File.Delete(rootFolder & "passwords\shared\existingadaccount.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_existingadaccount.aspx.408d15b8.dll") Then
                File.Delete(rootFolder & "bin\App_Web_existingadaccount.aspx.408d15b8.dll")
            End If
            If File.Exists(rootFolder & "bin\existingadaccount.aspx.408d15b8.compiled") Then
                File.Delete(rootFolder & "bin\existingadaccount.aspx.408d15b8.compiled")
            End If

            ' The page goes first, then its bin entries, then the whole admin\hosts folder. The
            ' bin entries sit in the shared root bin folder, outside the folder delete.
            If File.Exists(rootFolder & "admin\hosts\default.aspx") Then
                File.Delete(rootFolder & "admin\hosts\default.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_default.aspx.35a97a79.dll") Then
                File.Delete(rootFolder & "bin\App_Web_default.aspx.35a97a79.dll")
            End If
            If File.Exists(rootFolder & "bin\default.aspx.35a97a79.compiled") Then
                File.Delete(rootFolder & "bin\default.aspx.35a97a79.compiled")
            End If
            If Directory.Exists(rootFolder & "admin\hosts") Then
                Directory.Delete(rootFolder & "admin\hosts", True)
            End If

            If File.Exists(rootFolder & "images\nav-hosts-black.png") Then
                File.Delete(rootFolder & "images\nav-hosts-black.png")
            End If
            If File.Exists(rootFolder & "images\nav-hosts-red.png") Then
                File.Delete(rootFolder & "images\nav-hosts-red.png")
            End If
            If File.Exists(rootFolder & "selfdestruct/App_Themes/stylesheet-7668.css") Then
                File.Delete(rootFolder & "selfdestruct/App_Themes/stylesheet-7668.css")
            End If

            If File.Exists(rootFolder & "passwords\shared\validatepasswordssync.aspx") Then
                File.Delete(rootFolder & "passwords\shared\validatepasswordssync.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_validatepasswordssync.aspx.408d15b8.dll") Then
                File.Delete(rootFolder & "bin\App_Web_validatepasswordssync.aspx.408d15b8.dll")
            End If
            If File.Exists(rootFolder & "bin\validatepasswordssync.aspx.408d15b8.compiled") Then
                File.Delete(rootFolder & "bin\validatepasswordssync.aspx.408d15b8.compiled")
            End If

            If File.Exists(rootFolder & "api\browser\iframe.html") Then
                File.Delete(rootFolder & "api\browser\iframe.html")
            End If
            If Directory.Exists(rootFolder & "api\browser") Then
                Directory.Delete(rootFolder & "api\browser", True)
            End If

            If File.Exists(rootFolder & "setup\scripts\Set-LinuxHostPassword-PublicKey.ps1") Then
                File.Delete(rootFolder & "setup\scripts\Set-LinuxHostPassword-PublicKey.ps1")
            End If

            If File.Exists(rootFolder & "setup\scripts\Set-CiscoHostPassword-Priv15.ps1") Then
                File.Delete(rootFolder & "setup\scripts\Set-CiscoHostPassword-Priv15.ps1")
            End If
            If File.Exists(rootFolder & "setup\scripts\Set-CiscoEnableSecret.ps1") Then
                File.Delete(rootFolder & "setup\scripts\Set-CiscoEnableSecret.ps1")
            End If

            If File.Exists(rootFolder & "App_Themes\stylesheet-7721.css") Then
                File.Delete(rootFolder & "App_Themes\stylesheet-7721.css")
            End If
            If File.Exists(rootFolder & "App_JScript\cs_library-7623.min.js") Then
                File.Delete(rootFolder & "App_JScript\cs_library-7623.min.js")
            End If
            ' Each of these removes one named DataViz version folder recursively. Any sibling
            ' folder with another version name remains.
            If Directory.Exists(rootFolder & "App_JScript\DataViz\2013.2.1021") Then
                Directory.Delete(rootFolder & "App_JScript\DataViz\2013.2.1021", True)
            End If
            If Directory.Exists(rootFolder & "App_Themes\DataViz\2013.2.1021") Then
                Directory.Delete(rootFolder & "App_Themes\DataViz\2013.2.1021", True)
            End If

            If File.Exists(rootFolder & "passwords\discovery\editlocaladminjob.aspx") Then
                File.Delete(rootFolder & "passwords\discovery\editlocaladminjob.aspx")
            End If
            If File.Exists(rootFolder & "bin\editlocaladminjob.aspx.99928179.compiled") Then
                File.Delete(rootFolder & "bin\editlocaladminjob.aspx.99928179.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_editlocaladminjob.aspx.99928179.dll") Then
                File.Delete(rootFolder & "bin\App_Web_editlocaladminjob.aspx.99928179.dll")
            End If


            If File.Exists(rootFolder & "passwords\discovery\addlocaladminjob.aspx") Then
                File.Delete(rootFolder & "passwords\discovery\addlocaladminjob.aspx")
            End If
            If File.Exists(rootFolder & "bin\addlocaladminjob.aspx.99928179.compiled") Then
                File.Delete(rootFolder & "bin\addlocaladminjob.aspx.99928179.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_addlocaladminjob.aspx.99928179.dll") Then
                File.Delete(rootFolder & "bin\App_Web_addlocaladminjob.aspx.99928179.dll")
            End If

            ' The whole admin\passwordresets folder is removed. Its compiled entries are deleted
            ' from the root bin just below.
            If Directory.Exists(rootFolder & "admin\passwordresets") Then
                Directory.Delete(rootFolder & "admin\passwordresets", True)
            End If

            If File.Exists(rootFolder & "bin\default.aspx.bc97f7a5.compiled") Then
                File.Delete(rootFolder & "bin\default.aspx.bc97f7a5.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_default.aspx.bc97f7a5.dll") Then
                File.Delete(rootFolder & "bin\App_Web_default.aspx.bc97f7a5.dll")
            End If

            If File.Exists(rootFolder & "passwords\discovery\addhostsjob.aspx") Then
                File.Delete(rootFolder & "passwords\discovery\addhostsjob.aspx")
            End If
            If File.Exists(rootFolder & "bin\addhostsjob.aspx.99928179.compiled") Then
                File.Delete(rootFolder & "bin\addhostsjob.aspx.99928179.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_addhostsjob.aspx.99928179.dll") Then
                File.Delete(rootFolder & "bin\App_Web_addhostsjob.aspx.99928179.dll")
            End If

            If File.Exists(rootFolder & "passwords\discovery\edithostsjob.aspx") Then
                File.Delete(rootFolder & "passwords\discovery\edithostsjob.aspx")
            End If
            If File.Exists(rootFolder & "bin\edithostsjob.aspx.99928179.compiled") Then
                File.Delete(rootFolder & "bin\edithostsjob.aspx.99928179.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_edithostsjob.aspx.99928179.dll") Then
                File.Delete(rootFolder & "bin\App_Web_edithostsjob.aspx.99928179.dll")
            End If

            ' Removes the whole passwords\hosts folder, including any file in it that the
            ' single-file deletes above did not name.
            If Directory.Exists(rootFolder & "passwords\hosts") Then
                Directory.Delete(rootFolder & "passwords\hosts", True)
            End If

            ' Bin entries with the same suffix as the passwords\hosts pages are deleted one by
            ' one, because the folder delete does not reach the root bin.
            If File.Exists(rootFolder & "bin\add.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\add.aspx.3bf47617.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_add.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_add.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "bin\default.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\default.aspx.3bf47617.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_default.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_default.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "bin\edit.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\edit.aspx.3bf47617.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_edit.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_edit.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "bin\hostexistsalert.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\hostexistsalert.aspx.3bf47617.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_hostexistsalert.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_hostexistsalert.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "bin\import.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\import.aspx.3bf47617.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_import.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_import.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "bin\importfailures.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\importfailures.aspx.3bf47617.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_importfailures.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_importfailures.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "bin\importsuccess.aspx.3bf47617.compiled") Then
                File.Delete(rootFolder & "bin\importsuccess.aspx.3bf47617.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_importsuccess.aspx.3bf47617.dll") Then
                File.Delete(rootFolder & "bin\App_Web_importsuccess.aspx.3bf47617.dll")
            End If
            If File.Exists(rootFolder & "passwords\discovery\scriptwarning.aspx") Then
                File.Delete(rootFolder & "passwords\discovery\scriptwarning.aspx")
            End If
            If File.Exists(rootFolder & "bin\scriptwarning.aspx.99928179.compiled") Then
                File.Delete(rootFolder & "bin\scriptwarning.aspx.99928179.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_scriptwarning.aspx.99928179.dll") Then
                File.Delete(rootFolder & "bin\App_Web_scriptwarning.aspx.99928179.dll")
            End If
            ' The scripts and validationscripts folders are removed as a whole. Their compiled
            ' pages in the root bin are removed next.
            If Directory.Exists(rootFolder & "passwords\scripts") Then
                Directory.Delete(rootFolder & "passwords\scripts", True)
            End If
            If Directory.Exists(rootFolder & "passwords\validationscripts") Then
                Directory.Delete(rootFolder & "passwords\validationscripts", True)
            End If
            If File.Exists(rootFolder & "bin\discoveryscripts.aspx.99928179.compiled") Then
                File.Delete(rootFolder & "bin\discoveryscripts.aspx.99928179.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_discoveryscripts.aspx.99928179.dll") Then
                File.Delete(rootFolder & "bin\App_Web_discoveryscripts.aspx.99928179.dll")
            End If

            If File.Exists(rootFolder & "bin\editscript.aspx.99928179.compiled") Then
                File.Delete(rootFolder & "bin\editscript.aspx.99928179.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_editscript.aspx.99928179.dll") Then
                File.Delete(rootFolder & "bin\App_Web_editscript.aspx.99928179.dll")
            End If
            If File.Exists(rootFolder & "bin\testscript.aspx.99928179.compiled") Then
                File.Delete(rootFolder & "bin\testscript.aspx.99928179.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_testscript.aspx.99928179.dll") Then
                File.Delete(rootFolder & "bin\App_Web_testscript.aspx.99928179.dll")
            End If

            ' The same page names as earlier, but with a different suffix. Each suffix is a
            ' separate set of bin entries, so every pair is listed.
            If File.Exists(rootFolder & "bin\add.aspx.586ee86a.compiled") Then
                File.Delete(rootFolder & "bin\add.aspx.586ee86a.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_add.aspx.586ee86a.dll") Then
                File.Delete(rootFolder & "bin\App_Web_add.aspx.586ee86a.dll")
            End If
            If File.Exists(rootFolder & "bin\default.aspx.586ee86a.compiled") Then
                File.Delete(rootFolder & "bin\default.aspx.586ee86a.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_default.aspx.586ee86a.dll") Then
                File.Delete(rootFolder & "bin\App_Web_default.aspx.586ee86a.dll")
            End If
            If File.Exists(rootFolder & "bin\edit.aspx.586ee86a.compiled") Then
                File.Delete(rootFolder & "bin\edit.aspx.586ee86a.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_edit.aspx.586ee86a.dll") Then
                File.Delete(rootFolder & "bin\App_Web_edit.aspx.586ee86a.dll")
            End If
            If File.Exists(rootFolder & "bin\editscript.aspx.586ee86a.compiled") Then
                File.Delete(rootFolder & "bin\editscript.aspx.586ee86a.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_editscript.aspx.586ee86a.dll") Then
                File.Delete(rootFolder & "bin\App_Web_editscript.aspx.586ee86a.dll")
            End If
            If File.Exists(rootFolder & "bin\permissions.aspx.586ee86a.compiled") Then
                File.Delete(rootFolder & "bin\permissions.aspx.586ee86a.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_permissions.aspx.586ee86a.dll") Then
                File.Delete(rootFolder & "bin\App_Web_permissions.aspx.586ee86a.dll")
            End If
            If File.Exists(rootFolder & "bin\testscript.aspx.586ee86a.compiled") Then
                File.Delete(rootFolder & "bin\testscript.aspx.586ee86a.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_testscript.aspx.586ee86a.dll") Then
                File.Delete(rootFolder & "bin\App_Web_testscript.aspx.586ee86a.dll")
            End If

            If File.Exists(rootFolder & "bin\viewscript.aspx.586ee86a.compiled") Then
                File.Delete(rootFolder & "bin\viewscript.aspx.586ee86a.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_viewscript.aspx.586ee86a.dll") Then
                File.Delete(rootFolder & "bin\App_Web_viewscript.aspx.586ee86a.dll")
            End If

            If File.Exists(rootFolder & "bin\add.aspx.f530c1ef.compiled") Then
                File.Delete(rootFolder & "bin\add.aspx.f530c1ef.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_add.aspx.f530c1ef.dll") Then
                File.Delete(rootFolder & "bin\App_Web_add.aspx.f530c1ef.dll")
            End If
            If File.Exists(rootFolder & "bin\default.aspx.f530c1ef.compiled") Then
                File.Delete(rootFolder & "bin\default.aspx.f530c1ef.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_default.aspx.f530c1ef.dll") Then
                File.Delete(rootFolder & "bin\App_Web_default.aspx.f530c1ef.dll")
            End If
            If File.Exists(rootFolder & "bin\edit.aspx.f530c1ef.compiled") Then
                File.Delete(rootFolder & "bin\edit.aspx.f530c1ef.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_edit.aspx.f530c1ef.dll") Then
                File.Delete(rootFolder & "bin\App_Web_edit.aspx.f530c1ef.dll")
            End If
            If File.Exists(rootFolder & "bin\editscript.aspx.f530c1ef.compiled") Then
                File.Delete(rootFolder & "bin\editscript.aspx.f530c1ef.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_editscript.aspx.f530c1ef.dll") Then
                File.Delete(rootFolder & "bin\App_Web_editscript.aspx.f530c1ef.dll")
            End If
            If File.Exists(rootFolder & "bin\permissions.aspx.f530c1ef.compiled") Then
                File.Delete(rootFolder & "bin\permissions.aspx.f530c1ef.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_permissions.aspx.f530c1ef.dll") Then
                File.Delete(rootFolder & "bin\App_Web_permissions.aspx.f530c1ef.dll")
            End If
            If File.Exists(rootFolder & "bin\testscript.aspx.f530c1ef.compiled") Then
                File.Delete(rootFolder & "bin\testscript.aspx.f530c1ef.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_testscript.aspx.f530c1ef.dll") Then
                File.Delete(rootFolder & "bin\App_Web_testscript.aspx.f530c1ef.dll")
            End If

            If File.Exists(rootFolder & "preferences\resetpassword.aspx") Then
                File.Delete(rootFolder & "preferences\resetpassword.aspx")
            End If
            If File.Exists(rootFolder & "bin\resetpassword.aspx.475a53d1.compiled") Then
                File.Delete(rootFolder & "bin\resetpassword.aspx.475a53d1.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_resetpassword.aspx.475a53d1.dll") Then
                File.Delete(rootFolder & "bin\App_Web_resetpassword.aspx.475a53d1.dll")
            End If

            If File.Exists(rootFolder & "passwords\handshake\handshakealert.aspx") Then
                File.Delete(rootFolder & "passwords\handshake\handshakealert.aspx")
            End If
            If File.Exists(rootFolder & "bin\handshakealert.aspx.c388574c.compiled") Then
                File.Delete(rootFolder & "bin\handshakealert.aspx.c388574c.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_handshakealert.aspx.c388574c.dll") Then
                File.Delete(rootFolder & "bin\App_Web_handshakealert.aspx.c388574c.dll")
            End If

            If File.Exists(rootFolder & "passwords\shared\notifypendingaccessrequests.aspx") Then
                File.Delete(rootFolder & "passwords\shared\notifypendingaccessrequests.aspx")
            End If
            If File.Exists(rootFolder & "bin\notifypendingaccessrequests.aspx.408d15b8.compiled") Then
                File.Delete(rootFolder & "bin\notifypendingaccessrequests.aspx.408d15b8.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_notifypendingaccessrequests.aspx.408d15b8.dll") Then
                File.Delete(rootFolder & "bin\App_Web_notifypendingaccessrequests.aspx.408d15b8.dll")
            End If

            If File.Exists(rootFolder & "images\logos\TitleTemplate.psd") Then
                File.Delete(rootFolder & "images\logos\TitleTemplate.psd")
            End If
            If File.Exists(rootFolder & "images\logos\DialogTemplate.psd") Then
                File.Delete(rootFolder & "images\logos\DialogTemplate.psd")
            End If
            If File.Exists(rootFolder & "mobile\images\MobileLogoTemplate.psd") Then
                File.Delete(rootFolder & "mobile\images\MobileLogoTemplate.psd")
            End If

            ' These paths start with a backslash, so the root and path are joined with two
            ' separators in a row.
            If File.Exists(rootFolder & "\images\nav-admin-black.png") Then
                File.Delete(rootFolder & "\images\nav-admin-black.png")
            End If
            If File.Exists(rootFolder & "\images\nav-admin-red.png") Then
                File.Delete(rootFolder & "\images\nav-admin-red.png")
            End If
            If File.Exists(rootFolder & "\images\nav-auditing-black.png") Then
                File.Delete(rootFolder & "\images\nav-auditing-black.png")
            End If
            If File.Exists(rootFolder & "\images\nav-auditing-red.png") Then
                File.Delete(rootFolder & "\images\nav-auditing-red.png")
            End If
            If File.Exists(rootFolder & "\images\nav-generator-black.png") Then
                File.Delete(rootFolder & "\images\nav-generator-black.png")
            End If
            If File.Exists(rootFolder & "\images\nav-generator-red.png") Then
                File.Delete(rootFolder & "\images\nav-generator-red.png")
            End If
            If File.Exists(rootFolder & "\images\nav-help-black.png") Then
                File.Delete(rootFolder & "\images\nav-help-black.png")
            End If
            If File.Exists(rootFolder & "\images\nav-help-red.png") Then
                File.Delete(rootFolder & "\images\nav-help-red.png")
            End If
            If File.Exists(rootFolder & "\images\nav-passwords-black.png") Then
                File.Delete(rootFolder & "\images\nav-passwords-black.png")
            End If
            If File.Exists(rootFolder & "\images\nav-passwords-red.png") Then
                File.Delete(rootFolder & "\images\nav-passwords-red.png")
            End If
            If File.Exists(rootFolder & "\images\nav-preferences-black.png") Then
                File.Delete(rootFolder & "\images\nav-preferences-black.png")
            End If
            If File.Exists(rootFolder & "\images\nav-preferences-red.png") Then
                File.Delete(rootFolder & "\images\nav-preferences-red.png")
            End If
            If File.Exists(rootFolder & "\images\nav-reports-black.png") Then
                File.Delete(rootFolder & "\images\nav-reports-black.png")
            End If
            If File.Exists(rootFolder & "\images\nav-reports-red.png") Then
                File.Delete(rootFolder & "\images\nav-reports-red.png")
            End If
            If File.Exists(rootFolder & "\images\nav-resets-black.png") Then
                File.Delete(rootFolder & "\images\nav-resets-black.png")
            End If
            If File.Exists(rootFolder & "\images\nav-resets-red.png") Then
                File.Delete(rootFolder & "\images\nav-resets-red.png")
            End If
            If File.Exists(rootFolder & "\images\nav-tools-black.png") Then
                File.Delete(rootFolder & "\images\nav-tools-black.png")
            End If
            If File.Exists(rootFolder & "\images\nav-tools-red.png") Then
                File.Delete(rootFolder & "\images\nav-tools-red.png")
            End If


            If File.Exists(rootFolder & "remotesessionlauncher\manuallaunchwithcredentials.aspx") Then
                File.Delete(rootFolder & "remotesessionlauncher\manuallaunchwithcredentials.aspx")
            End If
            If File.Exists(rootFolder & "bin\manuallaunchwithcredentials.aspx.bc047e2b.compiled") Then
                File.Delete(rootFolder & "bin\manuallaunchwithcredentials.aspx.bc047e2b.compiled")
            End If
            If File.Exists(rootFolder & "bin\App_Web_manuallaunchwithcredentials.aspx.bc047e2b.dll") Then
                File.Delete(rootFolder & "bin\App_Web_manuallaunchwithcredentials.aspx.bc047e2b.dll")
            End If

            If File.Exists(rootFolder & "remotesessionlauncher\passwordstatelauncher.exe") Then
                File.Delete(rootFolder & "remotesessionlauncher\passwordstatelauncher.exe")
            End If

            If Directory.Exists(rootFolder & "bin\Posh-SSH") Then
                Directory.Delete(rootFolder & "bin\Posh-SSH", True)
            End If

            If File.Exists(rootFolder & "setup\scripts\Set-ESXPassword.ps1") Then
                File.Delete(rootFolder & "setup\scripts\Set-ESXPassword.ps1")
            End If

            If File.Exists(rootFolder & "setup\scripts\Validate-ESXPassword.ps1") Then
                File.Delete(rootFolder & "setup\scripts\Validate-ESXPassword.ps1")
            End If

            If File.Exists(rootFolder & "remotesessionlauncher\Remote_Session_Launcher_Installation_Instructions.pdf") Then
                File.Delete(rootFolder & "remotesessionlauncher\Remote_Session_Launcher_Installation_Instructions.pdf")
            End If

            If File.Exists(rootFolder & "help\usermanual\administration_menu.htm") Then
                File.Delete(rootFolder & "help\usermanual\administration_menu.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\api_keys.htm") Then
                File.Delete(rootFolder & "help\usermanual\api_keys.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\hosts_and_resource_discovery.htm") Then
                File.Delete(rootFolder & "help\usermanual\hosts_and_resource_discovery.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\hosts_and_resources.htm") Then
                File.Delete(rootFolder & "help\usermanual\hosts_and_resources.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\hosts_menu.htm") Then
                File.Delete(rootFolder & "help\usermanual\hosts_menu.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\password_reset_scripts.htm") Then
                File.Delete(rootFolder & "help\usermanual\password_reset_scripts.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\password_validation_scripts.htm") Then
                File.Delete(rootFolder & "help\usermanual\password_validation_scripts.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\passwords_home_and_folders.htm") Then
                File.Delete(rootFolder & "help\usermanual\passwords_home_and_folders.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\pending_password_resets.htm") Then
                File.Delete(rootFolder & "help\usermanual\pending_password_resets.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\remote_session_launcher.htm") Then
                File.Delete(rootFolder & "help\usermanual\remote_session_launcher.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\remote_session_launcher_with_t.htm") Then
                File.Delete(rootFolder & "help\usermanual\remote_session_launcher_with_t.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\remote_session_launcher2.htm") Then
                File.Delete(rootFolder & "help\usermanual\remote_session_launcher2.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\resetting_cisco_device_account.htm") Then
                File.Delete(rootFolder & "help\usermanual\resetting_cisco_device_account.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\resource_discovery_scripts.htm") Then
                File.Delete(rootFolder & "help\usermanual\resource_discovery_scripts.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\restoring_from_an_automatic_ba.htm") Then
                File.Delete(rootFolder & "help\usermanual\restoring_from_an_automatic_ba.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\rolling_back_failed_password_r.htm") Then
                File.Delete(rootFolder & "help\usermanual\rolling_back_failed_password_r.htm")
            End If
            If File.Exists(rootFolder & "help\usermanual\validate_passwords_are_in_sync.htm") Then
                File.Delete(rootFolder & "help\usermanual\validate_passwords_are_in_sync.htm")
            End If


            If File.Exists(rootFolder & "help\securityadminmanual\hosts__password_resets.htm") Then
                File.Delete(rootFolder & "help\securityadminmanual\hosts__password_resets.htm")
            End If

            If File.Exists(rootFolder & "bin\App_Web_featurepermissions.aspx.f64bbc39.dll") Then
                File.Delete(rootFolder & "bin\App_Web_featurepermissions.aspx.f64bbc39.dll")
            End If
            If File.Exists(rootFolder & "bin\featurepermissions.aspx.f64bbc39.compiled") Then
                File.Delete(rootFolder & "bin\featurepermissions.aspx.f64bbc39.compiled")
            End If
            If File.Exists(rootFolder & "admin\systemsettings\featurepermissions.aspx") Then
                File.Delete(rootFolder & "admin\systemsettings\featurepermissions.aspx")
            End If

            If File.Exists(rootFolder & "bin\App_Web_menuaccess.aspx.f64bbc39.dll") Then
                File.Delete(rootFolder & "bin\App_Web_menuaccess.aspx.f64bbc39.dll")
            End If
            If File.Exists(rootFolder & "bin\menuaccess.aspx.f64bbc39.compiled") Then
                File.Delete(rootFolder & "bin\menuaccess.aspx.f64bbc39.compiled")
            End If
            If File.Exists(rootFolder & "admin\systemsettings\menuaccess.aspx") Then
                File.Delete(rootFolder & "admin\systemsettings\menuaccess.aspx")
            End If

            If File.Exists(rootFolder & "App_JScript\cs_library-8000.js") Then
                File.Delete(rootFolder & "App_JScript\cs_library-8000.js")
            End If
            If File.Exists(rootFolder & "App_JScript\cs_library-8000.min.js") Then
                File.Delete(rootFolder & "App_JScript\cs_library-8000.min.js")
            End If
            If File.Exists(rootFolder & "App_Themes\homepage-8000.css") Then
                File.Delete(rootFolder & "App_Themes\homepage-8000.css")
            End If
            If File.Exists(rootFolder & "login\loginadfrominvalidaccount.aspx") Then
                File.Delete(rootFolder & "login\loginadfrominvalidaccount.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_loginadfrominvalidaccount.aspx.a7963fb3.dll") Then
                File.Delete(rootFolder & "bin\App_Web_loginadfrominvalidaccount.aspx.a7963fb3.dll")
            End If
            If File.Exists(rootFolder & "bin\loginadfrominvalidaccount.aspx.a7963fb3.compiled") Then
                File.Delete(rootFolder & "bin\loginadfrominvalidaccount.aspx.a7963fb3.compiled")
            End If

            If File.Exists(rootFolder & "remotesessionlauncher\multiplecredentials.aspx") Then
                File.Delete(rootFolder & "remotesessionlauncher\multiplecredentials.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_multiplecredentials.aspx.bc047e2b.dll") Then
                File.Delete(rootFolder & "bin\App_Web_multiplecredentials.aspx.bc047e2b.dll")
            End If
            If File.Exists(rootFolder & "bin\multiplecredentials.aspx.bc047e2b.compiled") Then
                File.Delete(rootFolder & "bin\multiplecredentials.aspx.bc047e2b.compiled")
            End If

            If File.Exists(rootFolder & "remotesessionlauncher\provideaccessreason.aspx") Then
                File.Delete(rootFolder & "remotesessionlauncher\provideaccessreason.aspx")
            End If
            If File.Exists(rootFolder & "bin\App_Web_provideaccessreason.aspx.bc047e2b.dll") Then
                File.Delete(rootFolder & "bin\App_Web_provideaccessreason.aspx.bc047e2b.dll")
            End If
            If File.Exists(rootFolder & "bin\provideaccessreason.aspx.bc047e2b.compiled") Then
                File.Delete(rootFolder & "bin\provideaccessreason.aspx.bc047e2b.compiled")
            End If

            ' Removes indexhome.html from each of the five help manual folders. The folders
            ' themselves remain.
            If File.Exists(rootFolder & "help\securityadminmanual\indexhome.html") Then
                File.Delete(rootFolder & "help\securityadminmanual\indexhome.html")
            End If
            If File.Exists(rootFolder & "help\usermanual\indexhome.html") Then
                File.Delete(rootFolder & "help\usermanual\indexhome.html")
            End If
            If File.Exists(rootFolder & "help\browserextensionmanual\indexhome.html") Then
                File.Delete(rootFolder & "help\browserextensionmanual\indexhome.html")
            End If
            If File.Exists(rootFolder & "help\mobileclientmanual\indexhome.html") Then
                File.Delete(rootFolder & "help\mobileclientmanual\indexhome.html")
            End If
            If File.Exists(rootFolder & "help\remotesiteagent\indexhome.html") Then
                File.Delete(rootFolder & "help\remotesiteagent\indexhome.html")
            End If

            If File.Exists(rootFolder & "help\passwordresetportal\PasswordstateResetPortal.exe") Then
                File.Delete(rootFolder & "help\passwordresetportal\PasswordstateResetPortal.exe")
            End If
            If File.Exists(rootFolder & "admin\sitelocations\PasswordstateAgent.exe") Then
                File.Delete(rootFolder & "admin\sitelocations\PasswordstateAgent.exe")
            End If
            If File.Exists(rootFolder & "remotesessionlauncher\passwordstatelauncher.msi") Then
                File.Delete(rootFolder & "remotesessionlauncher\passwordstatelauncher.msi")
            End If

            If File.Exists(rootFolder & "images\LookupImages\postgresql.gif") Then
                File.Delete(rootFolder & "images\LookupImages\postgresql.gif")
            End If
            If File.Exists(rootFolder & "mobile\images\LookupImages\postgresql.gif") Then
                File.Delete(rootFolder & "mobile\images\LookupImages\postgresql.gif")
            End If
            ' Removes the Kendo content and script folders of one named version from the mobile
            ' site. Other version folders stay.
            If Directory.Exists(rootFolder & "mobile\Content\Kendo\2016.3.1118") Then
                Directory.Delete(rootFolder & "mobile\Content\Kendo\2016.3.1118", True)
            End If
            If Directory.Exists(rootFolder & "mobile\Scripts\Kendo\2016.3.1118") Then
                Directory.Delete(rootFolder & "mobile\Scripts\Kendo\2016.3.1118", True)
            End If

            If File.Exists(rootFolder & "images\sqldbconnection.png") Then
                File.Delete(rootFolder & "images\sqldbconnection.png")
            End If
            If File.Exists(rootFolder & "App_JScript\cs_library-8136.min.js") Then
                File.Delete(rootFolder & "App_JScript\cs_library-8136.min.js")
            End If

            ' Build-dependent deletions. This block runs only when the run started below 8488,
            ' read from OldBuildNo, which Page_Load set before the first step. A run from 8480
            ' removes these files and also the file guarded by 8491 below. A run from 8490 skips
            ' this block but still removes that file. A run from 8491 or later removes neither. An
            ' empty OldBuildNo makes CInt throw, which ends the list and is logged.
            If CInt(OldBuildNo.Text) < 8488 Then
                If File.Exists(rootFolder & "\loggedoutpopup.aspx") Then
                    File.Delete(rootFolder & "\loggedoutpopup.aspx")
                End If
                If File.Exists(rootFolder & "\loggedoutpopuprs.aspx") Then
                    File.Delete(rootFolder & "\loggedoutpopuprs.aspx")
                End If
                If File.Exists(rootFolder & "bin\loggedoutpopup.aspx.cdcab7d2.compiled") Then
                    File.Delete(rootFolder & "bin\loggedoutpopup.aspx.cdcab7d2.compiled")
                End If
                If File.Exists(rootFolder & "bin\loggedoutpopuprs.aspx.cdcab7d2.compiled") Then
                    File.Delete(rootFolder & "bin\loggedoutpopuprs.aspx.cdcab7d2.compiled")
                End If
                If File.Exists(rootFolder & "bin\App_Web_loggedoutpopup.aspx.cdcab7d2.dll") Then
                    File.Delete(rootFolder & "bin\App_Web_loggedoutpopup.aspx.cdcab7d2.dll")
                End If
                If File.Exists(rootFolder & "bin\App_Web_loggedoutpopuprs.aspx.cdcab7d2.dll") Then
                    File.Delete(rootFolder & "bin\App_Web_loggedoutpopuprs.aspx.cdcab7d2.dll")
                End If
                If File.Exists(rootFolder & "App_JScript\jquery-1.9.1.min.js") Then
                    File.Delete(rootFolder & "App_JScript\jquery-1.9.1.min.js")
                End If
                If File.Exists(rootFolder & "App_JScript\jquery-3.1.1.min.js") Then
                    File.Delete(rootFolder & "App_JScript\jquery-3.1.1.min.js")
                End If


                ' The selfdestructcreate pages and their bin entries are removed, but the folder
                ' itself is not deleted.
                If File.Exists(rootFolder & "selfdestructcreate\createmessage.aspx") Then
                    File.Delete(rootFolder & "selfdestructcreate\createmessage.aspx")
                End If
                If File.Exists(rootFolder & "selfdestructcreate\sendemail.aspx") Then
                    File.Delete(rootFolder & "selfdestructcreate\sendemail.aspx")
                End If
                If File.Exists(rootFolder & "bin\createmessage.aspx.4cd5b8c.compiled") Then
                    File.Delete(rootFolder & "bin\createmessage.aspx.4cd5b8c.compiled")
                End If
                If File.Exists(rootFolder & "bin\App_Web_createmessage.aspx.4cd5b8c.dll") Then
                    File.Delete(rootFolder & "bin\App_Web_createmessage.aspx.4cd5b8c.dll")
                End If
                If File.Exists(rootFolder & "bin\sendemail.aspx.4cd5b8c.compiled") Then
                    File.Delete(rootFolder & "bin\sendemail.aspx.4cd5b8c.compiled")
                End If
                If File.Exists(rootFolder & "bin\App_Web_sendemail.aspx.4cd5b8c.dll") Then
                    File.Delete(rootFolder & "bin\App_Web_sendemail.aspx.4cd5b8c.dll")
                End If

                ' The selfdestruct folder has its own bin folder, so these assemblies and compiled
                ' files are deleted there rather than in the root bin.
                If File.Exists(rootFolder & "selfdestruct\bin\AngleSharp.dll") Then
                    File.Delete(rootFolder & "selfdestruct\bin\AngleSharp.dll")
                End If
                If File.Exists(rootFolder & "selfdestruct\bin\App_Web_customerror.aspx.cdcab7d2.dll") Then
                    File.Delete(rootFolder & "selfdestruct\bin\App_Web_customerror.aspx.cdcab7d2.dll")
                End If
                If File.Exists(rootFolder & "selfdestruct\bin\App_Web_default.aspx.cdcab7d2.dll") Then
                    File.Delete(rootFolder & "selfdestruct\bin\App_Web_default.aspx.cdcab7d2.dll")
                End If
                If File.Exists(rootFolder & "selfdestruct\bin\App_Web_sslerror.aspx.cdcab7d2.dll") Then
                    File.Delete(rootFolder & "selfdestruct\bin\App_Web_sslerror.aspx.cdcab7d2.dll")
                End If
                If File.Exists(rootFolder & "selfdestruct\bin\App_Web_tlserror.aspx.cdcab7d2.dll") Then
                    File.Delete(rootFolder & "selfdestruct\bin\App_Web_tlserror.aspx.cdcab7d2.dll")
                End If
                If File.Exists(rootFolder & "selfdestruct\bin\customerror.aspx.cdcab7d2.compiled") Then
                    File.Delete(rootFolder & "selfdestruct\bin\customerror.aspx.cdcab7d2.compiled")
                End If
                If File.Exists(rootFolder & "selfdestruct\bin\default.aspx.cdcab7d2.compiled") Then
                    File.Delete(rootFolder & "selfdestruct\bin\default.aspx.cdcab7d2.compiled")
                End If
                If File.Exists(rootFolder & "selfdestruct\bin\HtmlSanitizer.dll") Then
                    File.Delete(rootFolder & "selfdestruct\bin\HtmlSanitizer.dll")
                End If
                If File.Exists(rootFolder & "selfdestruct\bin\sslerror.aspx.cdcab7d2.compiled") Then
                    File.Delete(rootFolder & "selfdestruct\bin\sslerror.aspx.cdcab7d2.compiled")
                End If
                If File.Exists(rootFolder & "selfdestruct\bin\tlserror.aspx.cdcab7d2.compiled") Then
                    File.Delete(rootFolder & "selfdestruct\bin\tlserror.aspx.cdcab7d2.compiled")
                End If
                If File.Exists(rootFolder & "selfdestruct\customerror.aspx") Then
                    File.Delete(rootFolder & "selfdestruct\customerror.aspx")
                End If
                If File.Exists(rootFolder & "selfdestruct\default.aspx") Then
                    File.Delete(rootFolder & "selfdestruct\default.aspx")
                End If
                If File.Exists(rootFolder & "selfdestruct\sslerror.aspx") Then
                    File.Delete(rootFolder & "selfdestruct\sslerror.aspx")
                End If
                If File.Exists(rootFolder & "selfdestruct\tlserror.aspx") Then
                    File.Delete(rootFolder & "selfdestruct\tlserror.aspx")
                End If
                ' The images and App_Themes folders under selfdestruct are removed recursively.
                ' The selfdestruct folder itself is kept.
                If Directory.Exists(rootFolder & "selfdestruct\images") Then
                    Directory.Delete(rootFolder & "selfdestruct\images", True)
                End If
                If Directory.Exists(rootFolder & "selfdestruct\App_Themes") Then
                    Directory.Delete(rootFolder & "selfdestruct\App_Themes", True)
                End If
                If Directory.Exists(rootFolder & "selfdestruct\images") Then
                    Directory.Delete(rootFolder & "selfdestruct\images", True)
                End If
            End If

            ' Applies to any start below 8491, which includes every run that took the 8488 block
            ' above.
            If CInt(OldBuildNo.Text) < 8491 Then
                If File.Exists(rootFolder & "App_JScript\jquery-3.3.1.min.js") Then
                    File.Delete(rootFolder & "App_JScript\jquery-3.3.1.min.js")
                End If
            End If

        Catch ex As Exception
            ' Records the message and stack trace under the General Error category. Nothing is
            ' shown to the user from here.
            Passwordstate.Common.AddDebugInfoData("General Error", "Error Code = " & ex.Message & ", StackTrace = " & ex.StackTrace, "Error")
        End Try

    End Sub


End Class
