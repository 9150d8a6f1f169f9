Imports System.Security.Cryptography
Imports AutoprovConsts
Imports InteractionType = AutoprovLibs.v2.Structures.Config.Enums.InteractionType

Namespace AutoprovLibs.v2017.Cloud
    ' encrypt.aspx?value=...: BASE64[AES_ENCODED_VALUE], the random IV before the cipher text,
    ' under the AES key in XWCG_Settings.
    Public Class AESCrypto
        ''' <summary>
        ''' A new Aes instance draws a fresh random IV and uses CBC with PKCS7 padding by default,
        ''' so equal values encrypt differently; e.g. s3cret, 6 bytes, pads to one 16-byte block,
        ''' giving 32 bytes with the IV and 44 Base64 characters.
        ''' </summary>
        Public Shared Sub DoTask()
            Dim context = HttpContext.Current
            Dim value = context.Request.QueryString("value")
            context.Response.ContentType = "text/plain"
            ' A missing or empty value gets 400 before the key is read.
            If String.IsNullOrEmpty(value) Then
                context.Response.StatusCode = 400
                context.Response.Write("No value to encrypt")
            Else
                Using aes As Aes = Aes.Create()
                    ' The key is read again on every request; its decoded length must be 16, 24 or
                    ' 32 bytes or setting Key throws.
                    aes.Key = Convert.FromBase64String(Queries2.Settings.GetSettingValue(Intern.SettingType.AESKey))
                    Dim bytes = Text.Encoding.UTF8.GetBytes(value)
                    Dim cipher = aes.CreateEncryptor().TransformFinalBlock(bytes, 0, bytes.Length)
                    ' The 16-byte IV leads, so a reader splits the bytes at 16, as the encrypt
                    ' test does.
                    context.Response.Write(Convert.ToBase64String(aes.IV.Concat(cipher).ToArray()))
                End Using
            End If
            context.ApplicationInstance.CompleteRequest()
        End Sub
    End Class

    ' svc.aspx?phoneId=...: the phone's scheme with its files, its Fp2 params and the languages,
    ' from the structure in application state.
    Public Class Services
        Public Shared Sub DoTask()
            Dim context = HttpContext.Current
            Dim phoneId = context.Request.QueryString("phoneId")
            ' An empty phoneId skips the lookup and gets 404, just as an unknown one does.
            Dim scheme = If(String.IsNullOrEmpty(phoneId), Nothing, Queries2.XWCG.getScheme(phoneId))
            If scheme Is Nothing Then
                context.Response.StatusCode = 404
                context.Response.ContentType = "text/plain"
                context.Response.Write("Unknown phoneId")
            Else
                Dim answer As New DataSet("svc")
                answer.Tables.Add(Copy(scheme.Table, {scheme}, "Scheme"))
                ' Quotes are doubled for the DataTable.Select expression, e.g. GUID a'b gives
                ' SchemeGUID='a''b'.
                Dim filter = String.Format("SchemeGUID='{0}'", Replace(scheme("GUID"), "'", "''"))
                For Each type In {InteractionType.SchemeFiles, InteractionType.ParamsFp2, InteractionType.Languages}
                    ' Tables come from application state under the InteractionType name; an unset
                    ' one is skipped, so its element is absent from the XML.
                    Dim tbl As DataTable = context.Application(type.ToString())
                    If tbl Is Nothing Then Continue For
                    answer.Tables.Add(Copy(tbl, If(type = InteractionType.Languages, tbl.Select(), tbl.Select(filter)), type.ToString()))
                Next
                context.Response.ContentType = "text/xml"
                answer.WriteXml(context.Response.Output)
            End If
            context.ApplicationInstance.CompleteRequest()
        End Sub

        ''' <summary>
        ''' Copying keeps the shared application tables out of this request's DataSet, since a
        ''' DataTable can belong to only one, and leaves their names unchanged.
        ''' </summary>
        Private Shared Function Copy(tbl As DataTable, rows As IEnumerable(Of DataRow), name As String) As DataTable
            Dim result = tbl.Clone()
            result.TableName = name
            For Each row In rows
                result.ImportRow(row)
            Next
            Return result
        End Function
    End Class
End Namespace
