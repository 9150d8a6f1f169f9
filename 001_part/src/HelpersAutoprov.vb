Imports System.Configuration
Imports AutoprovLibs.v2.Structures

Namespace HelpersAutoprov
    Public Class DB
        ''' <summary>
        ''' e.g. dbTables.XWCG_Languages gives "XWCG_Languages".
        ''' </summary>
        Public Shared Function GetTableName(table As AutoprovConsts.dbTables) As String
            Return table.ToString()
        End Function
    End Class

    Public Class Application
        ' Sets Application(name) when it is unset or force is True: the licence for
        ' AppVarName_License, else web.config's appSettings value of that name.
        Public Shared Sub SetApplicationGlobalVariable(name As String, force As Boolean)
            Dim app = HttpContext.Current.Application
            ' An existing value wins unless force is set; a value of Nothing counts as unset, so a
            ' missing appSetting is looked up again on each call.
            If app(name) IsNot Nothing AndAlso Not force Then Return
            If name = "AppVarName_License" Then
                app(name) = XLicense.Reader.GetLicense()
            Else
                app(name) = ConfigurationManager.AppSettings(name)
            End If
        End Sub

        ' One DB_Connection per web.config connection string, Index its position, ServerID its name.
        Public Shared Sub SetDbConnectionsII(force As Boolean)
            Dim app = HttpContext.Current.Application
            If app("AppDbConnections") IsNot Nothing AndAlso Not force Then Return
            Dim connections As New List(Of HelpersObnorelPublic.SQL2.DB_Connection)
            For Each setting As ConnectionStringSettings In ConfigurationManager.ConnectionStrings
                ' Index takes the count before Add, so entries are numbered 0, 1, 2 in
                ' ConnectionStrings order, the position that Query opens for
                ' SessDbConnectionIndex.
                connections.Add(New HelpersObnorelPublic.SQL2.DB_Connection With {.ServerID = setting.Name, .Index = connections.Count})
            Next
            app("AppDbConnections") = connections
        End Sub

        Public Class v2
            Public Shared Sub SetApplicationGlobalVariable(cfg As Config, type As Config.Enums.InteractionType)
                ' Stored under type.ToString(), the key Services.DoTask reads; cfg.Tables(type)
                ' throws for a type that is not set, though GetConfig sets all four.
                HttpContext.Current.Application(type.ToString()) = cfg.Tables(type)
            End Sub
        End Class
    End Class
End Namespace
