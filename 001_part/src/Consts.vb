Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Configuration
Imports System.Web.Configuration

Public Class Consts
    Class ConfigManager
        ''' <summary>
        ''' Shared fields initialise in declaration order, so this must stay above the readers
        ''' below. Each flag is True only when its setting is exactly "1", so a missing key gives
        ''' False.
        ''' </summary>
        Private Shared appSetts As Collections.Specialized.NameValueCollection = ConfigurationManager.AppSettings

        Public Shared CONFIG_DATA_PATH As String = appSetts.Item("CONFIG_DATA_PATH")
        Public Shared LOG_REQUESTS As Boolean = (appSetts.Item("LOG_REQUESTS") = "1")
        Public Shared LOG_REQUESTS_ACS As Boolean = (appSetts.Item("LOG_REQUESTS_ACS") = "1")
        Public Shared LOG_REQUESTS_FOLDER As String = appSetts.Item("LOG_REQUESTS_FOLDER")
        Public Shared LICENSING_USE_FORM_2 As Boolean = (appSetts.Item("LICENSING_USE_FORM_2") = "1")
    End Class
End Class
