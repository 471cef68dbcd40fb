' Stand-in for the company framework's database access (TELLEVAN.DataBase.DataBase), which no
' registry serves. The SQL Server behind it can't be had: the SQL runs on SQLite through
' Mono.Data.Sqlite, with T-SQL's two-argument isnull(a, b) turned into SQLite's ifnull(a, b).
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace TELLEVAN.DataBase
    Public Class DataBase
        Private ReadOnly m_connectionString As String

        Public Sub New(ByVal connectionString As String)
            m_connectionString = connectionString
        End Sub

        ''' <summary>Runs the SQL and returns its rows.</summary>
        Public Function GetDataTable(ByVal sql As String) As DataTable
            sql = Regex.Replace(sql, "\bisnull\s*\(", "ifnull(", RegexOptions.IgnoreCase)
            Dim dt As New DataTable
            Using cn As New SqliteConnection(m_connectionString)
                Using da As New SqliteDataAdapter(sql, cn)
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function
    End Class
End Namespace
