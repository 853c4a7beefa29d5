Imports System.IO

Namespace Passwordstate

    ''' <summary>
    ''' The database steps of the upgrade, one a build, and the log and build-number records that
    ''' go with them.
    ''' </summary>
    Public Module Upgrade

        ''' <summary>
        ''' Appends a dated line to ~/upgrades/upgradelog.txt.
        ''' </summary>
        Public Sub UpdateUpgradeLogFile(text As String)
            ' MapPath needs a current request, so this works only on a request thread.
            ' AppendAllText creates the file when it is missing but not the upgrades folder. Each
            ' call adds one line: local time as year-month-day and 24-hour hours:minutes:seconds,
            ' then " - ", the text and the platform's line break.
            File.AppendAllText(HttpContext.Current.Server.MapPath("~/upgrades/upgradelog.txt"),
                               DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " - " & text & Environment.NewLine)
        End Sub

        ''' <summary>
        ''' Records the version and build in the settings row and in the session.
        ''' </summary>
        Public Sub UpdateBuildNo(version As String, buildNo As String)
            ' The UPDATE has no WHERE clause, so it sets every row of SystemSettings;
            ' Session_Start reads all rows and keeps the last one. CInt turns "8519" into 8519 for
            ' the column, and it throws on text that is not a number before any database work is
            ' done.
            ExecuteSql("UPDATE [SystemSettings] SET [Version] = @Version, [BuildNo] = @BuildNo", "@Version", version, "@BuildNo", CInt(buildNo))
            ' The session changes only after the UPDATE has succeeded. It keeps the build as the
            ' string it was given, the same form that Session_Start stores.
            HttpContext.Current.Session("Version") = version
            HttpContext.Current.Session("BuildNo") = buildNo
        End Sub

        ''' <summary>
        ''' Runs a build's statements in order, then logs that the build completed.
        ''' </summary>
        Private Sub RunBuildUpdates(buildNo As String, ParamArray statements() As String)
            ' Each statement goes through ExecuteSql, which opens its own connection, so no
            ' transaction spans a build. When a later statement throws, the earlier ones stay
            ' applied and the exception leaves this method.
            For Each sql As String In statements
                ExecuteSql(sql)
            Next
            ' Reached only when every statement has run; with no statements, as for build 7603,
            ' only this line is written. The build number itself is not recorded here; that is
            ' UpdateBuildNo's work.
            UpdateUpgradeLogFile("Build " & buildNo & " completed successfully.")
        End Sub

        ' Deleted a stored procedure
        Public Sub Build_7583_Updates()
            ' The OBJECT_ID check with type P turns the drop into a no-op when the procedure is
            ' already gone, so this build can run again without an error.
            RunBuildUpdates("7583",
                            "IF OBJECT_ID('sp_GetBrowserExtensionSettings', 'P') IS NOT NULL DROP PROCEDURE [sp_GetBrowserExtensionSettings]")
        End Sub

        Public Sub Build_7603_Updates()
            ' A build with no database change still goes through RunBuildUpdates, so its
            ' completion is logged like the others.
            RunBuildUpdates("7603")
        End Sub

        ' Deleted a table
        Public Sub Build_7615_Updates()
            ' Type U limits the check to user tables, and the drop is skipped when no such table
            ' exists.
            RunBuildUpdates("7615",
                            "IF OBJECT_ID('BrowserExtension', 'U') IS NOT NULL DROP TABLE [BrowserExtension]")
        End Sub

        ' Added a column to a table
        Public Sub Build_7641_Updates()
            ' Unlike the guarded drops, this ADD fails on SQL Server when the column already
            ' exists. Running the build a second time therefore throws and logs nothing.
            RunBuildUpdates("7641",
                            "ALTER TABLE [Passwords] ADD [ExpiryNotificationSent] bit NULL")
        End Sub

        ' Added a column to a table
        Public Sub Build_7646_Updates()
            RunBuildUpdates("7646",
                            "ALTER TABLE [PasswordLists] ADD [PreventDragAndDrop] bit NULL")
        End Sub

        ' Added a column to a table
        Public Sub Build_7668_Updates()
            RunBuildUpdates("7668",
                            "ALTER TABLE [Hosts] ADD [SessionRecording] bit NULL")
        End Sub

        Public Sub Build_7676_Updates()
            RunBuildUpdates("7676")
        End Sub

        ' Added a column, and deleted a column
        Public Sub Build_7721_Updates()
            ' The two statements run one by one. If the DROP fails, for example because an index
            ' or constraint still uses BrowserAutoFill, OTPUri has already been added and the
            ' build is not logged.
            RunBuildUpdates("7721",
                            "ALTER TABLE [Passwords] ADD [OTPUri] nvarchar(255) NULL",
                            "ALTER TABLE [PasswordLists] DROP COLUMN [BrowserAutoFill]")
        End Sub

        Public Sub Build_7763_Updates()
            RunBuildUpdates("7763")
        End Sub

        Public Sub Build_7772_Updates()
            RunBuildUpdates("7772")
        End Sub

        ' Added a column
        Public Sub Build_7789_Updates()
            RunBuildUpdates("7789",
                            "ALTER TABLE [PasswordLists] ADD [ApprovalRequired] bit NULL")
        End Sub

        ' Added a column
        Public Sub Build_7798_Updates()
            RunBuildUpdates("7798",
                            "ALTER TABLE [Passwords] ADD [LastCheckedOut] datetime NULL")
        End Sub

        ' Added a table
        Public Sub Build_7817_Updates()
            ' CREATE TABLE is not guarded either and fails when ScheduledReports already exists.
            ' IDENTITY(1,1) numbers ReportID from 1 upward in steps of 1.
            RunBuildUpdates("7817",
                            "CREATE TABLE [ScheduledReports] ([ReportID] int IDENTITY(1,1) PRIMARY KEY, [ReportName] nvarchar(255) NULL, [Schedule] nvarchar(255) NULL)")
        End Sub

        Public Sub Build_7830_Updates()
            RunBuildUpdates("7830")
        End Sub

        Public Sub Build_7844_Updates()
            RunBuildUpdates("7844")
        End Sub

        Public Sub Build_7863_Updates()
            RunBuildUpdates("7863")
        End Sub

        ' Added a column
        Public Sub Build_7883_Updates()
            RunBuildUpdates("7883",
                            "ALTER TABLE [Hosts] ADD [OperatingSystem] nvarchar(255) NULL")
        End Sub

        ' Added a column
        Public Sub Build_8000_Updates()
            ' SQL Server allows nvarchar lengths up to 4000, so 4000 is the largest fixed length a
            ' column can declare.
            RunBuildUpdates("8000",
                            "ALTER TABLE [PasswordLists] ADD [Guide] nvarchar(4000) NULL")
        End Sub

        ' Added a column
        Public Sub Build_8037_Updates()
            RunBuildUpdates("8037",
                            "ALTER TABLE [Passwords] ADD [ResetTaskID] int NULL")
        End Sub

        ' Added a column
        Public Sub Build_8058_Updates()
            RunBuildUpdates("8058",
                            "ALTER TABLE [Passwords] ADD [ExpiryReminderDays] int NULL")
        End Sub

        Public Sub Build_8071_Updates()
            RunBuildUpdates("8071")
        End Sub

        ' Added a table
        Public Sub Build_8091_Updates()
            ' PasswordID is a plain nullable int with no foreign key, so nothing in the database
            ' ties these rows to Passwords.
            RunBuildUpdates("8091",
                            "CREATE TABLE [PasswordResetSchedules] ([ScheduleID] int IDENTITY(1,1) PRIMARY KEY, [PasswordID] int NULL, [NextReset] datetime NULL)")
        End Sub

        Public Sub Build_8097_Updates()
            RunBuildUpdates("8097")
        End Sub

        ' Added a column
        Public Sub Build_8114_Updates()
            RunBuildUpdates("8114",
                            "ALTER TABLE [Hosts] ADD [Port] int NULL")
        End Sub

        Public Sub Build_8136_Updates()
            RunBuildUpdates("8136")
        End Sub

        Public Sub Build_8146_Updates()
            RunBuildUpdates("8146")
        End Sub

        Public Sub Build_8150_Updates()
            RunBuildUpdates("8150")
        End Sub

        ' Added a table
        Public Sub Build_8165_Updates()
            RunBuildUpdates("8165",
                            "CREATE TABLE [HostTypes] ([HostTypeID] int IDENTITY(1,1) PRIMARY KEY, [HostType] nvarchar(100) NULL)")
        End Sub

        ' Added two columns
        Public Sub Build_8180_Updates()
            ' The first column stays added if the second ADD fails, as in build 7721.
            RunBuildUpdates("8180",
                            "ALTER TABLE [Passwords] ADD [GenericField1] nvarchar(255) NULL",
                            "ALTER TABLE [Passwords] ADD [GenericField2] nvarchar(255) NULL")
        End Sub

        ' Added a column to the Licenses table
        Public Sub Build_8204_Updates()
            RunBuildUpdates("8204",
                            "ALTER TABLE [Licenses] ADD [LicenseVersion] nvarchar(20) NULL")
        End Sub

        ' Added a table
        Public Sub Build_8215_Updates()
            RunBuildUpdates("8215",
                            "CREATE TABLE [AuthorizedWebServers] ([ServerID] int IDENTITY(1,1) PRIMARY KEY, [ServerName] nvarchar(255) NULL)")
        End Sub

        Public Sub Build_8225_Updates()
            RunBuildUpdates("8225")
        End Sub

        ' Added a column to the Hosts and HostsAudit tables
        Public Sub Build_8242_Updates()
            ' Hosts is altered before HostsAudit, so a failure on HostsAudit leaves Hosts with the
            ' new column and the build unlogged.
            RunBuildUpdates("8242",
                            "ALTER TABLE [Hosts] ADD [DatabaseServerType] nvarchar(50) NULL",
                            "ALTER TABLE [HostsAudit] ADD [DatabaseServerType] nvarchar(50) NULL")
        End Sub

        ' Added a column to the Hosts and HostsAudit tables
        Public Sub Build_8256_Updates()
            RunBuildUpdates("8256",
                            "ALTER TABLE [Hosts] ADD [InstanceName] nvarchar(255) NULL",
                            "ALTER TABLE [HostsAudit] ADD [InstanceName] nvarchar(255) NULL")
        End Sub

        ' Added two columns
        Public Sub Build_8275_Updates()
            RunBuildUpdates("8275",
                            "ALTER TABLE [PasswordLists] ADD [SiteID] int NULL",
                            "ALTER TABLE [PasswordLists] ADD [SiteLocation] nvarchar(255) NULL")
        End Sub

        Public Sub Build_8284_Updates()
            RunBuildUpdates("8284")
        End Sub

        ' Added a column to the SystemSettings table
        Public Sub Build_8325_Updates()
            ' UpdateBuildNo sets only Version and BuildNo, so this new column stays NULL in the
            ' settings row until something else writes it.
            RunBuildUpdates("8325",
                            "ALTER TABLE [SystemSettings] ADD [SessionTimeout] int NULL")
        End Sub

        ' Added three columns
        Public Sub Build_8334_Updates()
            ' These are three separate ALTERs. A rerun fails on the first one, AccountType, before
            ' the others are tried.
            RunBuildUpdates("8334",
                            "ALTER TABLE [Passwords] ADD [AccountType] nvarchar(50) NULL",
                            "ALTER TABLE [Passwords] ADD [AccountTypeID] int NULL",
                            "ALTER TABLE [Passwords] ADD [WebUserID] nvarchar(255) NULL")
        End Sub

        ' Added three columns
        Public Sub Build_8361_Updates()
            RunBuildUpdates("8361",
                            "ALTER TABLE [Hosts] ADD [MacAddress] nvarchar(50) NULL",
                            "ALTER TABLE [Hosts] ADD [IPAddress] nvarchar(50) NULL",
                            "ALTER TABLE [Hosts] ADD [VirtualMachine] bit NULL")
        End Sub

        ' Added a column
        Public Sub Build_8388_Updates()
            RunBuildUpdates("8388",
                            "ALTER TABLE [PasswordLists] ADD [HandshakeApprovalRequired] bit NULL")
        End Sub

        ' Added two columns
        Public Sub Build_8411_Updates()
            RunBuildUpdates("8411",
                            "ALTER TABLE [Passwords] ADD [HeartbeatStatus] nvarchar(50) NULL",
                            "ALTER TABLE [Passwords] ADD [HeartbeatChecked] datetime NULL")
        End Sub

        ' Added two columns
        Public Sub Build_8449_Updates()
            RunBuildUpdates("8449",
                            "ALTER TABLE [PasswordLists] ADD [PasswordStrengthPolicyID] int NULL",
                            "ALTER TABLE [PasswordLists] ADD [PasswordGeneratorID] int NULL")
        End Sub

        ' Added a column
        Public Sub Build_8459_Updates()
            RunBuildUpdates("8459",
                            "ALTER TABLE [Hosts] ADD [DiscoveryJobID] int NULL")
        End Sub

        ' Added a column
        Public Sub Build_8488_Updates()
            RunBuildUpdates("8488",
                            "ALTER TABLE [Passwords] ADD [SSHKeyFingerprint] nvarchar(255) NULL")
        End Sub

        ' Deleted the IsPrivileged column of the PasswordLists table
        Public Sub Build_8501_Updates()
            ' DROP COLUMN fails when the column is already gone. On SQL Server it also fails while
            ' a constraint or index depends on the column.
            RunBuildUpdates("8501",
                            "ALTER TABLE [PasswordLists] DROP COLUMN [IsPrivileged]")
        End Sub

        ' Added a column
        Public Sub Build_8519_Updates()
            ' 8519 is the last build here, and the same number that Session_Start puts in
            ' ProposedBuildNo.
            RunBuildUpdates("8519",
                            "ALTER TABLE [Passwords] ADD [LastUpdatedBy] nvarchar(255) NULL")
        End Sub

    End Module

End Namespace
