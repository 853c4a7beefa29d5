Imports System.Data.SqlClient

''' <summary>
''' The application: a new session gets what the upgrade's earlier step leaves in it, the installed
''' version and build and the sign-in choice from the settings row, and the version and build that
''' the upgrade goes to, the last that upgrades_step2 knows.
''' </summary>
Public Class Global_asax
    Inherits HttpApplication

    Sub Session_Start(sender As Object, e As EventArgs)
        Using cn As New SqlConnection(ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            cn.Open()
            Using cmd As New SqlCommand("SELECT [Version], [BuildNo], [FormsBasedAuthentication] FROM [SystemSettings]", cn)
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    Do While dr.Read()
                        Session("Version") = dr("Version").ToString()
                        Session("BuildNo") = dr("BuildNo").ToString()
                        Session("FormsBasedAuthentication") = dr("FormsBasedAuthentication")
                    Loop
                End Using
            End Using
        End Using
        Session("ProposedVersion") = "8.5"
        Session("ProposedBuildNo") = "8519"
    End Sub

End Class
