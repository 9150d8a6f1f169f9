Imports Microsoft.VisualBasic
Imports System.Data

Imports HelpersObnorelPublic

Imports HelpersAutoprov
Imports HelpersAutoprov.My
Imports AutoprovConsts

Imports AutoprovLibs

Imports System.Web

Partial Public Class Queries2
Public Class Schemes
    ''' <summary>
    ''' Both table names are resolved once, when the class is first used, and reused by every query.
    ''' </summary>
    Private Shared _dbTable As String = HelpersAutoprov.DB.GetTableName(dbTables.XWCG_Schemes)
    Private Shared _dbTableParams As String = HelpersAutoprov.DB.GetTableName(dbTables.XWCG_Params)

    Public Shared Function GetAllSchemes() As DataTable
        ' Keeps rows with Deleted=0 and sets no active condition, so inactive schemes are returned
        ' too, unlike XWCG.getScheme.
        Return HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(_dbTable, "Deleted=0", "")
    End Function

    Public Shared Function GetAllParams() As DataTable
        ' Params are filtered the same way, so inactive params are included.
        Return HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(_dbTableParams, "Deleted=0", "")
    End Function

End Class
End Class
