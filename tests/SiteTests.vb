Imports System.Net
Imports System.Security.Cryptography

' The site's answers, over HTTP.
Public Class SiteTests
    Private Const Handler = "/_dev/miaAutoprov.ashx"

    <Fact>
    Public Sub DevPageRendersItsValuesJQueryAndTheScriptThatPostsToTheHandler()
        ' Checks the rendered account value, the jQuery tag and the AJAX url the page posts to,
        ' that the page is not cached, and that the jQuery file itself is served.
        Dim page = Fetch("/_dev/miaAutoprov.aspx?server_guid=unlicensed")
        Assert.Equal(HttpStatusCode.OK, page.Status)
        Assert.Contains("value=""sipaccount_234""", page.Text)
        Assert.Contains("<script src=""/jquery/jquery.js""></script>", page.Text)
        Assert.Contains("url: 'miaAutoprov.ashx'", page.Text)
        Assert.Contains("no-store", page.CacheControl)
        Assert.Equal(HttpStatusCode.OK, Fetch("/jquery/jquery.js").Status)
    End Sub

    <Fact>
    Public Sub HandlerAnswersAKnownAccountWithProvisioningXml()
        ' Only GUID and phoneId are given; the handler must find the scheme by its phoneId.
        Exec("INSERT INTO XWCG_Schemes (GUID, phoneId) VALUES ('h-s1', 'h-account')")
        ' Keys use single quotes; UniqueIDOfAccount and dummy must not come back as params.
        Dim answer = Fetch(Handler, "{sipAccount: {'UniqueIDOfAccount': 'h-account', 'Anonymous': '0', 'UserName': 'BASE64', 'Registrar': 'sip.example', 'dummy': 0}}")
        Assert.Contains("no-store", answer.CacheControl)
        Dim account = XDocument.Parse(answer.Text).Descendants("SIPAccount").Single()
        Assert.Equal("h-account", account.@UniqueIDOfAccount)
        Assert.Equal("Anonymous,UserName,Registrar", String.Join(",", account.<param>.Select(Function(param) param.@name)))
        ' Only UserName is in EncryptedFields, so only it carries encrypted="true"; the others
        ' lack the attribute.
        Assert.Equal({Nothing, "true", Nothing}, account.<param>.Select(Function(param) param.@encrypted))
    End Sub

    <Fact>
    Public Sub HandlerRefusesAnUnknownOrEmptyAccount()
        ' The empty ID is refused before the database lookup, so it gives 400 rather than 404.
        Assert.Equal(HttpStatusCode.NotFound, Fetch(Handler, "{sipAccount: {'UniqueIDOfAccount': 'h-unknown', 'dummy': 0}}").Status)
        Assert.Equal(HttpStatusCode.BadRequest, Fetch(Handler, "{sipAccount: {'UniqueIDOfAccount': '', 'dummy': 0}}").Status)
    End Sub

    <Fact>
    Public Sub EncryptAnswersTheValueUnderTheStoredKeyAndRefusesNone()
        ' s3cret comes back as 44 Base64 characters: a 16-byte IV and one 16-byte cipher block.
        Dim answer = Convert.FromBase64String(Fetch("/encrypt.aspx?value=s3cret").Text)
        Using aes As Aes = Aes.Create()
            aes.Key = Convert.FromBase64String(Exec("SELECT settingValue FROM XWCG_Settings WHERE SettingType = 1"))
            ' The first 16 bytes are the IV and the rest the cipher text.
            aes.IV = answer.Take(16).ToArray()
            Assert.Equal("s3cret", Text.Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(answer, 16, answer.Length - 16)))
        End Using
        Assert.Equal(HttpStatusCode.BadRequest, Fetch("/encrypt.aspx?value=").Status)
    End Sub

    <Fact>
    Public Sub SvcAnswersAKnownPhoneFromTheStructureAndAnUnknownOneWith404()
        ' A second scheme with its own file checks that only v-s1's rows are kept; Single fails if
        ' other.cfg also appears.
        Exec("INSERT INTO XWCG_Schemes (GUID, phoneId) VALUES ('v-s1', 'v-phone'), ('v-s2', 'v-other')")
        Exec("INSERT INTO XWCG_SchemeFiles (GUID, SchemeGUID, FileName, FileSize) VALUES ('v-f1', 'v-s1', 'v.cfg', 5), ('v-f2', 'v-s2', 'other.cfg', 5)")
        Exec("INSERT INTO XWCG_Params (GUID, SchemeGUID, paramsType, Content) VALUES ('v-p1', 'v-s1', 1, 'v-fp2')")
        ' Languages come back whole, not filtered by scheme.
        Exec("INSERT INTO XWCG_Languages (lcid, Name) VALUES (1049, 'v-language')")
        ' Services reads application state, not the database, so these rows show only if the
        ' structure there was built after the inserts.
        Dim answer = XDocument.Parse(Fetch("/svc.aspx?phoneId=v-phone").Text).Root
        Assert.Equal("v-s1", answer.<Scheme>.<GUID>.Value)
        Assert.Equal("v.cfg", answer.<SchemeFiles>.Single().<FileName>.Value)
        Assert.Equal("v-fp2", answer.<ParamsFp2>.Single().<Content>.Value)
        Assert.Equal("v-language", answer.<Languages>.<Name>.Value)
        Assert.Equal(HttpStatusCode.NotFound, Fetch("/svc.aspx?phoneId=v-unknown").Status)
    End Sub
End Class
