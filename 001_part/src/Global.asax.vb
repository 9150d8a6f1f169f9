Imports System.Web
Imports System.Web.SessionState

Imports AutoprovConsts
Imports AutoprovLibs
Imports HelpersAutoprov
Imports HelpersObnorelPublic

Imports System.IO


Public Class [Global]
    Inherits System.Web.HttpApplication

    Dim pApplicationErrorString As String = ""

    Private Sub Session_OnStart()
        Dim sessionID = Session.SessionID
    End Sub

    ''' <summary>
    ''' Runs after the handler for each request. Responses whose path extension ends in aspx, ashx
    ''' or xml get no-store and no-server-caching headers. The expiry is set an hour in the past so
    ''' any copy is already stale. This match is case-sensitive, unlike the one in BeginRequest.
    ''' </summary>
    Private Sub Global_PostRequestHandlerExecute(sender As Object, e As EventArgs) Handles Me.PostRequestHandlerExecute
        Try
            Dim sExtension As String = System.IO.Path.GetExtension(HttpContext.Current.Request.Path)

            If (sExtension.EndsWith("aspx", StringComparison.InvariantCulture) _
                Or sExtension.EndsWith("ashx", StringComparison.InvariantCulture) _
                Or sExtension.EndsWith("xml", StringComparison.InvariantCulture)) Then

                Response.Cache.SetCacheability(HttpCacheability.Server)
                Response.Cache.SetExpires(Now.AddHours(-1))
                Response.Cache.SetNoStore()
                Response.Cache.SetNoServerCaching()
                Response.Cache.SetAllowResponseInBrowserHistory(False)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only .aspx paths continue, matched ignoring case; any other extension returns at once. For
    ''' each .aspx request, the application-variable setters run and config is loaded before the two
    ''' special entry paths are checked.
    ''' </summary>
    Private Sub Global_BeginRequest(sender As Object, e As EventArgs) Handles Me.BeginRequest
        Dim sExtension As String = System.IO.Path.GetExtension(HttpContext.Current.Request.Path)

        If sExtension.EndsWith(".aspx", StringComparison.InvariantCultureIgnoreCase) = False Then Return
        ' *****************************************************************
        ' DETECTD ASPX ENDING

        ' APPLICATION NON-SESSION VARIABLES
        HelpersAutoprov.Application.SetApplicationGlobalVariable("Application_NinjaToolsHelper", False)
        HelpersAutoprov.Application.SetApplicationGlobalVariable("AppVarName_License", False)
        HelpersAutoprov.Application.SetApplicationGlobalVariable("AppAllowCloseDbConnection", False)
        HelpersAutoprov.Application.SetDbConnectionsII(False)

        ' SET STRUCTURE FROM DB
        Dim cfg = AutoprovLibs.v2.Config.GetConfig(False, 0)
        HelpersAutoprov.Application.v2.SetApplicationGlobalVariable(cfg, AutoprovLibs.v2.Structures.Config.Enums.InteractionType.SchemeFiles)
        HelpersAutoprov.Application.v2.SetApplicationGlobalVariable(cfg, AutoprovLibs.v2.Structures.Config.Enums.InteractionType.Schemes)
        HelpersAutoprov.Application.v2.SetApplicationGlobalVariable(cfg, AutoprovLibs.v2.Structures.Config.Enums.InteractionType.Languages)
        HelpersAutoprov.Application.v2.SetApplicationGlobalVariable(cfg, AutoprovLibs.v2.Structures.Config.Enums.InteractionType.ParamsFp2)

        ' private-srvice entry
        If HelpersObnorelPublic.Common.StringsEqual(Context.Request.AppRelativeCurrentExecutionFilePath, "~/encrypt.aspx") Then
            ' The svc check below cannot match this path, so carrying on here ends the method the
            ' same way a Return would.
            AutoprovLibs.v2017.Cloud.AESCrypto.DoTask()
        End If
        ' webservice entry
        If HelpersObnorelPublic.Common.StringsEqual(Context.Request.AppRelativeCurrentExecutionFilePath, "~/svc.aspx") Then
            AutoprovLibs.v2017.Cloud.Services.DoTask()
            Return
        End If
    End Sub


    ''' <summary>
    ''' Session state is available by this event, so Session can be read and written. A server_guid
    ''' from the query string is stored in the session and also used to choose the connection index.
    ''' </summary>
    Private Sub Global_PostAcquireRequestState(sender As Object, e As EventArgs) Handles Me.PostAcquireRequestState
        ' add request server
        Dim pServer As String = Context.Request.QueryString.Item("server_guid")
        ' A missing query value is Nothing, which VB compares as empty, so this test is False. The
        ' session then keeps the server GUID it already held.
        If pServer > "" Then
            Session.Item("Session_PrimaryServerGUID") = pServer
        End If

        '#################################################################
        '###########   Session Variables #################################
        '#################################################################

        Dim index As Integer = 0


        ' Only a Server-type license scans the connections. The first connection whose ServerID
        ' equals the query's server_guid supplies the index; with no match the index stays 0. The
        ' stored session GUID is not consulted, so a request without server_guid does not reuse
        ' it.
        Dim lic As XLicense.Lic = Application("AppVarName_License")
        If lic.serverType = XLicense.Enums.ServerType.Server Then
            Dim dbConn As SQL2.DB_Connection
            For Each dbConn In CType(Application.Get("AppDbConnections"), Collections.IEnumerable)
                If dbConn.ServerID = pServer Then
                    index = dbConn.Index
                    Exit For
                End If
            Next
        End If


        ' Reading or writing Session throws when the handler has no session state. That exception
        ' is swallowed so the request still proceeds.
        Try
            Session("SessDbConnectionIndex") = index
        Catch ex As Exception
        End Try

    End Sub

End Class
