Imports System.Data.SqlClient

Namespace Passwordstate

    ''' <summary>
    ''' Helpers that the pages share: the head styling, the debug log, the current date and time,
    ''' and the database commands of the upgrade.
    ''' </summary>
    Public Module Common

        ''' <summary>
        ''' The style element for the classes that the page's markup uses.
        ''' </summary>
        Public Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">" & vbCrLf &
                "body { font-family: Segoe UI, Arial, sans-serif; font-size: 13px; color: #333; }" & vbCrLf &
                ".PageBackground { background-color: #fff; }" & vbCrLf &
                ".BaseColor { background-color: #2b579a; }" & vbCrLf &
                ".panelTitle { font-weight: bold; font-size: 15px; color: #2b579a; }" & vbCrLf &
                ".pageContainer { padding: 10px 20px; }" & vbCrLf &
                ".title { font-size: 18px; font-weight: bold; padding-bottom: 4px; }" & vbCrLf &
                ".line { border-bottom: 1px solid #2b579a; margin-bottom: 10px; }" & vbCrLf &
                ".multiPage { border: 1px solid #ccc; }" & vbCrLf &
                ".stLink2 { padding: 6px 14px; background-color: #2b579a; color: #fff; text-decoration: none; }" & vbCrLf &
                ".stLink2_Disabled { padding: 6px 14px; background-color: #ccc; color: #888; text-decoration: none; cursor: default; }" & vbCrLf &
                ".popupmessage { font-weight: bold; color: #2b579a; padding: 10px 20px; }" & vbCrLf &
                "</style>" & vbCrLf
        End Function

        ''' <summary>
        ''' Records an error, or other detail, as a row of the DebugInfo table.
        ''' </summary>
        Public Sub AddDebugInfoData(category As String, details As String, level As String)
            ExecuteSql("INSERT INTO [DebugInfo] ([LogDate], [Category], [Details], [Level]) VALUES (@LogDate, @Category, @Details, @Level)",
                       "@LogDate", GetCurrentDateTime(), "@Category", category, "@Details", details, "@Level", level)
        End Sub

        Public Function GetCurrentDateTime() As DateTime
            Return DateTime.Now
        End Function

        ''' <summary>
        ''' Runs one statement on the application's database, with its values as parameters given
        ''' in name and value pairs.
        ''' </summary>
        Friend Sub ExecuteSql(sql As String, ParamArray namesAndValues() As Object)
            Using cn As New SqlConnection(ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
                cn.Open()
                Using cmd As New SqlCommand(sql, cn)
                    For i As Integer = 0 To namesAndValues.Length - 1 Step 2
                        cmd.Parameters.AddWithValue(CStr(namesAndValues(i)), namesAndValues(i + 1))
                    Next
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Module

End Namespace
