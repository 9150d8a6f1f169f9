Imports AutoprovConsts

' The Queries2 reads, on the test site's database.
Public Class DataTests
    ''' <summary>
    ''' Rows use a d- prefix so they don't clash with other tests' rows in the shared database; d-s2
    ''' is inactive and d-s3 deleted, so both must come back Nothing, and d-s4's phoneId holds a
    ''' quote.
    ''' </summary>
    <Fact>
    Public Sub GetSchemeFindsAnActiveSchemeByGuidOrPhoneId()
        Exec("INSERT INTO XWCG_Schemes (GUID, phoneId, active, Deleted) VALUES ('d-s1', 'd-phone1', 1, 0), ('d-s2', 'd-phone2', 0, 0), ('d-s3', 'd-phone3', 1, 1), ('d-s4', 'd''quote', 1, 0)")
        Assert.Equal("d-phone1", Queries2.XWCG.getScheme("d-s1")("phoneId"))
        Assert.Equal("d-s1", Queries2.XWCG.getScheme("d-phone1")("GUID"))
        Assert.Null(Queries2.XWCG.getScheme("d-phone2"))
        Assert.Null(Queries2.XWCG.getScheme("d-phone3"))
        Assert.Equal("d-s4", Queries2.XWCG.getScheme("d'quote")("GUID"))
        ' A quote-breaking ID must match no row rather than every row.
        Assert.Null(Queries2.XWCG.getScheme("x' OR '1'='1"))
    End Sub

    <Fact>
    Public Sub GetParamsGivesFp2AndSimStringFallingBackToContentE()
        ' The SimString rows sit under an empty SchemeGUID with messageType 1 (ContentE) and 5;
        ' asking for 6 finds none and falls back to the ContentE row.
        Exec("INSERT INTO XWCG_Params (GUID, SchemeGUID, paramsType, messageType, Content) VALUES ('d-p1', 'd-s1', 1, 0, 'fp2'), ('d-p2', '', 2, 1, 'contentE'), ('d-p3', '', 2, 5, 'type5')")
        Assert.Equal("fp2", Queries2.XWCG.getParams("d-s1", "0", ParamsTypes.Fp2, MessageTypes.ContentE)("Content"))
        Assert.Equal("type5", Queries2.XWCG.getParams("", "0", ParamsTypes.SimString, 5)("Content"))
        Assert.Equal("contentE", Queries2.XWCG.getParams("", "0", ParamsTypes.SimString, 6)("Content"))
    End Sub

    <Fact>
    Public Sub GetFilesListsASchemesFilesByNameWithBytesOnlyWhenAsked()
        ' b.cfg is inserted first so that the by-name order a.cfg, b.cfg is tested; d-other's file
        ' must not appear.
        Exec("INSERT INTO XWCG_SchemeFiles (GUID, SchemeGUID, FileName, FileSize, FileBytes) VALUES ('d-f1', 'd-files', 'b.cfg', 1, x'01'), ('d-f2', 'd-files', 'a.cfg', 1, x'02'), ('d-f3', 'd-other', 'c.cfg', 1, x'03')")
        Dim files = Queries2.Files.GetFiles("d-files", False)
        Assert.Equal("a.cfg,b.cfg", String.Join(",", files.Rows.Cast(Of DataRow).Select(Function(row) row("FileName"))))
        Assert.False(files.Columns.Contains("FileBytes"))
        ' Row 0 is a.cfg, whose bytes are 02.
        Assert.Equal(New Byte() {2}, Queries2.Files.GetFiles("d-files", True).Rows(0)("FileBytes"))
    End Sub

    <Fact>
    Public Sub GetSettingValueReadsASetting()
        ' Nothing is inserted, so the site's database must already hold the SettingType 1 row.
        Assert.Equal(Exec("SELECT settingValue FROM XWCG_Settings WHERE SettingType = 1"), Queries2.Settings.GetSettingValue(Intern.SettingType.AESKey))
    End Sub
End Class
