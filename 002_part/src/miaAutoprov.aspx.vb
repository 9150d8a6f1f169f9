' Builds the browser script for a page that sends a SIP account's settings to a handler and passes
' the returned XML to a host application over a Qt web channel. Page_Init loads jQuery, registers
' the script from JS, then prefills the textboxes. Clicking btn_do posts the current textbox
' values as JSON to miaAutoprov.ashx, using the $.ajax text built by jQueryAjax. On success the
' XML is kept, escaped, in hid_xml. sendToSDK then reads it back and calls qtChannel.jsSetLicInfo,
' which exists only once the QWebChannel callback has run.
Imports HelpersObnorelPublic
Imports System.Text
Imports System.Web

Partial Public Class _dev_miaAutoprov
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The script block from JS calls $(...), so it depends on the jQuery file registered first
    ''' here.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        Scripts.RegisterFileHeader(Page, "~/jquery/jquery.js", False)
        JS()
        ' JS embeds only the controls' ClientIDs, not their Text, so calling it before
        ' PreloadValues does not affect what is sent.
        PreloadValues()
    End Sub

    ''' <summary>
    ''' Every value here is a string, including the numeric flags, and dataset() sends them as the
    ''' strings the browser reads back.
    ''' </summary>
    Private Sub PreloadValues()
        tbox_UniqueIDOfAccount.Text = "sipaccount_234"
        tbox_Registrar.Text = "sip68.voip-provider.example"
        tbox_Realm.Text = "sip68.voip-provider.example"
        tbox_UserName.Text = "BASE64[AES_ENCODED_VALUE]"
        tbox_Password.Text = "BASE64[AES_ENCODED_VALUE]"
        ' Left empty, so dataset() sends '' for AuthUSer unless the user types something.
        tbox_AuthUSer.Text = ""
        tbox_INTEGERUsername.Text = "BASE64[AES_ENCODED_VALUE]"
        tbox_INTEGERPassword.Text = "BASE64[AES_ENCODED_VALUE]"
        tbox_INTEGERArchivURL.Text = "https://archive.example"
        tbox_DisableVideo.Text = "0"
        tbox_SocketType.Text = "UDP"
        tbox_SIPPort.Text = "5060"
        tbox_RegisterExpires.Text = "300"
        tbox_DNSServer.Text = "0"
        tbox_Anonymous.Text = "0"
        tbox_DTMFInbandOutband.Text = "1"
        tbox_UseExternalIP.Text = "1"
    End Sub

    Private Sub JS()
        ' The account's INI section may include the following INI settings:

        'UniqueIDOfAccount :    this value MUST exist in db and should identify the unique account of the user
        'UserName :     BASE64[AES_ENCODED_VALUE]
        'Password :     BASE64[AES_ENCODED_VALUE]
        'Registrar :    registrar host
        'Realm :    realm host
        'AuthUSer :
        'SocketType :   UDP
        'SIPPort :  5060
        'RegisterExpires :  300
        'UseExternalIP :    1
        'DNSServer :    0
        'Anonymous :    0
        'DisableVideo : 0
        'INTEGERArchivURL : archive url
        'INTEGERUsername : BASE64[AES_ENCODED_VALUE]
        'INTEGERPassword : BASE64[AES_ENCODED_VALUE]
        'DTMFInbandOutband : 1
        Dim js As New StringBuilder
        ' Each Append below puts lf before its fragment, so every fragment starts on its own line.
        Dim lf As String = Environment.NewLine

        ' The guard runs as soon as the block executes, and window.qtChannel is only assigned
        ' later, inside the asynchronous QWebChannel callback.
        js.AppendLine("if (typeof qt == 'undefined') {")
        js.AppendLine("   addLog('This version needs QT.WebChannelTransport');")
        js.AppendLine("} else {")
        js.AppendLine("   if (typeof qt.webChannelTransport == 'undefined') {")
        js.AppendLine("       addLog('qt.webChannelTransport is not defined');")
        js.AppendLine("   } else {")
        js.AppendLine("       new QWebChannel(qt.webChannelTransport, function(channel){")
        js.AppendLine("           var webobj = channel.objects.webobj;")
        js.AppendLine("           window.qtChannel = webobj;")
        js.AppendLine("           qtChannel.jsSetFixedSize(0, 800);")
        js.AppendLine("       });")
        js.AppendLine("   }")
        js.AppendLine("}")


        ' dataset() reads each textbox by client ID when it is called, so it sends whatever is in
        ' the fields at click time, nested under sipAccount.
        js.Append(lf & "function dataset() {")
        js.Append(lf & "        return {")
        js.Append(lf & "            sipAccount : {")
        ' The literal {0} is replaced by the control's ClientID; a literal brace in an
        ' AppendFormat string would have to be doubled, as it is for the click handler.
        js.AppendFormat(lf & "          'UniqueIDOfAccount': $('#{0}').val(),", tbox_UniqueIDOfAccount.ClientID)
        js.AppendFormat(lf & "          'Anonymous': $('#{0}').val(),", tbox_Anonymous.ClientID)
        js.AppendFormat(lf & "          'AuthUSer': $('#{0}').val(),", tbox_AuthUSer.ClientID)
        js.AppendFormat(lf & "          'DisableVideo': $('#{0}').val(),", tbox_DisableVideo.ClientID)
        js.AppendFormat(lf & "          'DNSServer': $('#{0}').val(),", tbox_DNSServer.ClientID)
        js.AppendFormat(lf & "          'DTMFInbandOutband': $('#{0}').val(),", tbox_DTMFInbandOutband.ClientID)
        js.AppendFormat(lf & "          'INTEGERArchivURL': $('#{0}').val(),", tbox_INTEGERArchivURL.ClientID)
        js.AppendFormat(lf & "          'INTEGERPassword': $('#{0}').val(),", tbox_INTEGERPassword.ClientID)
        js.AppendFormat(lf & "          'INTEGERUsername': $('#{0}').val(),", tbox_INTEGERUsername.ClientID)
        js.AppendFormat(lf & "          'Password': $('#{0}').val(),", tbox_Password.ClientID)
        js.AppendFormat(lf & "          'Realm': $('#{0}').val(),", tbox_Realm.ClientID)
        js.AppendFormat(lf & "          'RegisterExpires': $('#{0}').val(),", tbox_RegisterExpires.ClientID)
        js.AppendFormat(lf & "          'Registrar': $('#{0}').val(),", tbox_Registrar.ClientID)
        js.AppendFormat(lf & "          'SIPPort': $('#{0}').val(),", tbox_SIPPort.ClientID)
        js.AppendFormat(lf & "          'SocketType': $('#{0}').val(),", tbox_SocketType.ClientID)
        js.AppendFormat(lf & "          'UseExternalIP': $('#{0}').val(),", tbox_UseExternalIP.ClientID)
        js.AppendFormat(lf & "          'UserName': $('#{0}').val(),", tbox_UserName.ClientID)
        ' The trailing 'dummy' entry lets every formatted line above end with a comma and still
        ' form a valid object literal.
        js.Append(lf & "                'dummy':        0")
        js.Append(lf & "            }")
        js.Append(lf & "        };")
        js.Append(lf & "}")

        ' jQueryAjax(request url, timeout in seconds, data to send, success handler, error handler, complete handler)
        Dim onError As StringBuilder
        Dim success As StringBuilder
        ' The URL has no "~/" prefix, so jQueryAjax leaves it unchanged and the browser resolves
        ' it relative to the page.
        Dim urlRequested As String = "miaAutoprov.ashx"
        ' This is JavaScript source, not data; it is inserted verbatim, so the JSON is built when
        ' the request is sent.
        Dim dataToSend As String = "JSON.stringify(dataset())"

        success = New StringBuilder
        ' Because the request uses dataType 'xml', data is a parsed XML document and must be
        ' serialized back to text before storing it.
        success.Append(lf & "         var xmlString = new XMLSerializer().serializeToString(data);")
        success.AppendFormat(lf & "   $('#{0}').val(escape(xmlString));", hid_xml.ClientID)
        success.Append(lf & "         console.log(xmlString);")
        success.Append(lf & "         addLog('Receiving data, length: ' + xmlString.length);")
        success.Append(lf & "         sendToSDK();")

        onError = New StringBuilder
        onError.Append("console.info('xhr', xhr);")
        ' With Timeout 20, jQueryAjax writes "timeout: 20*1000," so the request aborts after 20000
        ' ms.
        js.Append(lf & "function sendAutoprovData() {")
        ' onError is the error handler, so a failed request only logs the xhr object to
        ' the console. The complete handler is left empty.
        js.Append(jQueryAjax(urlRequested, 20, dataToSend, success.ToString, onError.ToString, ""))
        js.Append(lf & "}")

        ' preventDefault stops the button's own action, so the whole flow stays in the browser
        ' without a postback.
        js.Append(lf & "$(function(){")
        js.AppendFormat("   $('#{0}').click(function(e){{", btn_do.ClientID)
        js.Append(lf & "        e.preventDefault();")
        ' Passing false suppresses the timestamp, and the text goes through .html(), so '<hr>'
        ' renders as a rule.
        js.Append(lf & "        addLog('<hr>', false);")
        js.Append(lf & "        addLog('Fetching sdk data from service...');")
        js.Append(lf & "        sendAutoprovData();")
        js.Append(lf & "    });")
        js.Append(lf & "});")

        ' Outside the Qt host, qtChannel is never set, so sendToSDK only logs and the XML remains
        ' in hid_xml.
        js.Append(lf & "function sendToSDK() {")
        js.Append(lf & "    if (typeof qtChannel != 'undefined') {")
        js.Append(lf & "        addLog('Sending data to SDK thru \""jsSetLicInfo()\""...');")
        ' unescape reverses the escape applied in the success handler, giving jsSetLicInfo the
        ' original XML string.
        js.AppendFormat(lf & "  qtChannel.jsSetLicInfo( unescape($('#{0}').val()) )", hid_xml.ClientID)
        js.Append(lf & "    } else {")
        js.Append(lf & "        addLog('Cannot send data to SDK thru \""jsSetLicInfo()\""... \""qtChannel\"" is not defined ');")
        js.Append(lf & "    }")
        js.Append(lf & "}")

        ' The timestamp is the first space-separated part of toTimeString(), so a value such as
        ' "14:03:27 GMT+0100" yields "14:03:27". It is omitted only when addTimeStamp is exactly
        ' false. prepend puts the newest entry at the top.
        js.Append(lf & "function addLog(text, addTimeStamp) {")
        js.Append(lf & "    let timestamp = (addTimeStamp != 'undefined' && addTimeStamp === false) ? '' : (new Date()).toTimeString().split(' ')[0];")
        js.Append(lf & "    let divTimestamp = $('<div>').html(timestamp);")
        js.Append(lf & "    let divText = $('<div>').html(text);")
        js.Append(lf & "    let logDiv = $('<div>');")
        js.Append(lf & "    logDiv.append(divTimestamp);")
        js.Append(lf & "    logDiv.append(divText);")
        js.AppendFormat(lf & "  $('#{0}').prepend(logDiv);", div_logs.ClientID)
        js.Append(lf & "}")

        Scripts.RegisterClientScriptBlock(js.ToString, "js__dev_miaAutoprov")
    End Sub

    ''' <summary>
    ''' Returns JavaScript source for one $.ajax call. DataToSend, OnSuccess, OnError and OnComplete
    ''' are inserted verbatim, so they must be valid expression or statement text. Handlers can use
    ''' the parameter names data, status, xhr and e. An empty RequestURL yields only a console.log
    ''' statement.
    ''' </summary>
    Public Shared Function jQueryAjax(RequestURL As String, Timeout As Integer, DataToSend As String, OnSuccess As String, OnError As String, OnComplete As String) As StringBuilder
        Dim ajax As New StringBuilder
        If RequestURL = "" Then
            ajax.Append("console.log('Public Shared Function jQueryAjax() > empty request uri!');")
        Else
            ' An app-relative path is made absolute; for example "~/x.ashx" in an application at
            ' "/app" becomes "/app/x.ashx".
            If RequestURL.StartsWith("~/") Then
                RequestURL = VirtualPathUtility.ToAbsolute(RequestURL)
            End If
            ajax.AppendLine("")
            ajax.AppendLine("$.ajax({")
            ajax.AppendLine(" cache: false,")
            ajax.AppendLine(" type: 'POST',")
            ajax.AppendLine(" dataType: 'xml',")
            ' The body is declared as JSON to match the JSON.stringify expression the caller
            ' supplies as data.
            ajax.AppendLine(" contentType: 'application/json; charset=utf-8',")
            ajax.AppendFormat(" data: {0},", DataToSend)
            ajax.AppendLine("")
            ' The URL goes inside single quotes unescaped, so it must not contain a quote
            ' character.
            ajax.AppendFormat(" url: '{0}',", RequestURL)
            ajax.AppendLine("")
            ' A timeout of zero or less falls back to 10 seconds, so 0 or -5 both produce
            ' "10*1000".
            ajax.AppendFormat(" timeout: {0}*1000,", IIf(Timeout > 0, Timeout, 10))
            ajax.AppendLine("")
            ajax.AppendFormat(" success: function(data, status){{ {0} }},", OnSuccess)
            ajax.AppendLine("")
            ajax.AppendFormat(" error: function(xhr, status, e){{ {0} }},", OnError)
            ajax.AppendLine("")
            ' An empty OnComplete produces an empty function body, so the complete callback does
            ' nothing.
            ajax.AppendFormat(" complete: function(status){{ {0} }}", OnComplete)
            ajax.AppendLine("")
            ajax.AppendLine("});")
        End If
        Return ajax
    End Function

End Class
