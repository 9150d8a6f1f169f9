' Stand-in for the maker's helper library HelpersObnorelPublic, which can't be had here: only the
' members that the back end calls. SQL2 runs on SQLite through Mono.Data.Sqlite.
Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports Mono.Data.Sqlite

Namespace HelpersObnorelPublic
    Public Class SQL2
        Public Enum OrderBY
            ASC
            DESC
        End Enum

        Public Class DB_Connection
            Public ServerID As String
            Public Index As Integer
        End Class

        Public Shared Function SELECT_FROM_TABLE(table As String, filter As String, orderBy As String) As DataTable
            Return Query("SELECT * FROM " & table & Where(filter) & If(orderBy = "", "", " ORDER BY " & orderBy))
        End Function

        ' top 0: all rows
        Public Shared Function SELECT_FROM_TABLE(table As String, columns As String, orderByColumn As String, orderBy As OrderBY, filter As String, top As Integer) As DataTable
            Return Query(String.Format("SELECT {0} FROM {1}{2} ORDER BY {3} {4}{5}", columns, table, Where(filter), orderByColumn, orderBy, If(top > 0, " LIMIT " & top, "")))
        End Function

        Public Shared Function SELECT_SCALAR_FROM_TABLE(table As String, column As String, filter As String, type As Type) As Object
            Dim tbl = Query(String.Format("SELECT {0} FROM {1}{2} LIMIT 1", column, table, Where(filter)))
            If tbl.Rows.Count = 0 OrElse IsDBNull(tbl.Rows(0)(0)) Then Return Nothing
            Return Convert.ChangeType(tbl.Rows(0)(0), type)
        End Function

        ' The first row, or Nothing where none.
        Public Shared Function SELECT_ROW_FROM_TABLE(table As String, filter As String, firstOnly As Boolean) As DataRow
            Dim tbl = Query("SELECT * FROM " & table & Where(filter) & If(firstOnly, " LIMIT 1", ""))
            Return If(tbl.Rows.Count = 0, Nothing, tbl.Rows(0))
        End Function

        Private Shared Function Where(filter As String) As String
            Return If(filter = "", "", " WHERE " & filter)
        End Function

        ' Runs on the connection string at the session's SessDbConnectionIndex, else on the first.
        Private Shared Function Query(sql As String) As DataTable
            Dim index As Integer = If(HttpContext.Current?.Session?.Item("SessDbConnectionIndex"), 0)
            Using conn As New SqliteConnection(ConfigurationManager.ConnectionStrings(index).ConnectionString), adapter As New SqliteDataAdapter(sql, conn)
                Dim tbl As New DataTable
                adapter.Fill(tbl)
                Return tbl
            End Using
        End Function
    End Class

    Public Class Common
        Public Shared Function StringsEqual(a As String, b As String) As Boolean
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    Public Class Scripts
        ' Adds a script tag for url (a ~/ path is resolved) to the page's head.
        Public Shared Sub RegisterFileHeader(page As Page, url As String, async As Boolean)
            Dim script As New HtmlGenericControl("script")
            script.Attributes("src") = page.ResolveUrl(url)
            If async Then script.Attributes("async") = "async"
            page.Header.Controls.Add(script)
        End Sub

        ' Registers the block, under key, on the page that the request runs. It goes at the end of
        ' the form, so that what it runs at once finds the page's controls.
        Public Shared Sub RegisterClientScriptBlock(script As String, key As String)
            Dim page As Page = HttpContext.Current.Handler
            page.ClientScript.RegisterStartupScript(page.GetType(), key, script, True)
        End Sub
    End Class
End Namespace
