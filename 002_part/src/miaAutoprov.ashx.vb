Imports System.Web.Script.Serialization
Imports System.Web.SessionState
Imports System.Xml.Serialization
Imports Provisioning = ProvisioningXMLBuilder.RootProvisioning

' miaAutoprov.ashx: the page's posted {sipAccount: {...}} as provisioning XML for the SDK.
Public Class _dev_miaAutoprovHandler
    Implements IHttpHandler, IRequiresSessionState

    ' The fields whose values are BASE64[AES_ENCODED_VALUE].
    Private Shared ReadOnly EncryptedFields As String() = {"UserName", "Password", "INTEGERUsername", "INTEGERPassword"}

    ''' <summary>
    ''' Instances may be reused across requests; the handler keeps per-request data only in locals.
    ''' </summary>
    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim json = New IO.StreamReader(context.Request.InputStream).ReadToEnd()
        ' A body that isn't a JSON object holding a sipAccount object fails here with an
        ' exception, before any status is set.
        Dim account As Dictionary(Of String, Object) = New JavaScriptSerializer().DeserializeObject(json)("sipAccount")
        Dim uniqueID As String = account("UniqueIDOfAccount")
        context.Response.ContentType = "text/plain"
        ' The empty check runs before the lookup, so an empty ID gets 400, not 404.
        If String.IsNullOrEmpty(uniqueID) Then
            context.Response.StatusCode = 400
            context.Response.Write("UniqueIDOfAccount is empty")
            Return
        End If
        ' UniqueIDOfAccount MUST exist in db
        If Queries2.XWCG.getScheme(uniqueID) Is Nothing Then
            context.Response.StatusCode = 404
            context.Response.Write("Unknown UniqueIDOfAccount")
            Return
        End If

        Dim sipAccount As New Provisioning.c_Provisioning.c_SipAccount With {.UniqueIDOfAccount = uniqueID, .Params = New List(Of ProvisioningXMLBuilder.Param)}
        ' Params follow the posted key order, which the handler test checks.
        For Each field In account
            ' The ID goes into the account's attribute rather than a param, and dummy is dropped.
            If field.Key = "UniqueIDOfAccount" OrElse field.Key = "dummy" Then Continue For
            ' Encrypted is set by an exact, case-sensitive name match against EncryptedFields; the
            ' value is passed on unconverted.
            sipAccount.Params.Add(New ProvisioningXMLBuilder.Param With {.Name = field.Key, .Value = field.Value, .Encrypted = EncryptedFields.Contains(field.Key)})
        Next
        Dim root As New Provisioning With {.Provisioning = New Provisioning.c_Provisioning With {.SipAccounts = New List(Of Provisioning.c_Provisioning.c_SipAccount) From {sipAccount}}}
        ' Only the success path switches to XML; error answers stay plain text.
        context.Response.ContentType = "text/xml"
        Call New XmlSerializer(GetType(Provisioning)).Serialize(context.Response.Output, root)
    End Sub
End Class
