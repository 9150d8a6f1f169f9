Imports Microsoft.VisualBasic

Imports HelpersObnorelPublic

Imports HelpersAutoprov
Imports HelpersAutoprov.My
Imports AutoprovConsts

Imports AutoprovLibs

Imports System.Web

Partial Public Class Queries2
Public Class Settings
    ''' <summary>
    ''' Reads settingValue from the row whose SettingType equals the enum's integer value and
    ''' returns it as a String. The number is inserted unquoted-safe, so no escaping is needed.
    ''' </summary>
    Public Shared Function GetSettingValue(settingType As AutoprovConsts.Intern.SettingType) As String
        Dim tblXWCG_Settings = HelpersAutoprov.DB.GetTableName(dbTables.XWCG_Settings)
        Dim filter As String = String.Format("SettingType='{0}'", CType(settingType, Int32))
        Return HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(tblXWCG_Settings, "settingValue", filter, GetType(String))
    End Function
End Class
End Class
