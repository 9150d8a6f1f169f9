Imports System.Net
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The site that "./site.sh test" started, and its database, which the Queries2 reads here share.
Public Module Site
    Private ReadOnly Url As String = Environment.GetEnvironmentVariable("SITE_URL")
    Private ReadOnly Data As String = Environment.GetEnvironmentVariable("SITE_DATA")

    ''' <summary>
    ''' Runs before the module's first use, pointing DataDirectory at SITE_DATA, the folder whose
    ''' autoprov.db Exec opens.
    ''' </summary>
    Sub New()
        AppDomain.CurrentDomain.SetData("DataDirectory", Data)
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing for a statement with no rows such as
    ''' an INSERT; each call opens its own connection.
    ''' </summary>
    Public Function Exec(sql As String) As Object
        Using connection As New SqliteConnection("Data Source=" & IO.Path.Combine(Data, "autoprov.db")), command = connection.CreateCommand()
            connection.Open()
            command.CommandText = sql
            Return command.ExecuteScalar()
        End Using
    End Function

    ' GET path, or POST json to it.
    Public Function Fetch(path As String, Optional json As String = Nothing) As (Status As HttpStatusCode, Text As String, CacheControl As String)
        ' The path is appended to SITE_URL as is, so it must start with /.
        Dim request As HttpWebRequest = WebRequest.Create(Url & path)
        If json IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/json; charset=utf-8"
            Using writer As New IO.StreamWriter(request.GetRequestStream())
                writer.Write(json)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = request.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            response = ex.Response
        End Try
        Using reader As New IO.StreamReader(response.GetResponseStream())
            Return (response.StatusCode, reader.ReadToEnd(), response.Headers("Cache-Control"))
        End Using
    End Function
End Module
