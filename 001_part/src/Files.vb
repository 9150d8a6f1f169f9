Imports Microsoft.VisualBasic
Imports System.Data

Imports HelpersObnorelPublic

Imports HelpersAutoprov
Imports HelpersAutoprov.My
Imports AutoprovConsts

Imports AutoprovLibs

Imports System.Web

Partial Public Class Queries2
Public Class Files
    ''' <summary>
    ''' Returns the files of one scheme, sorted by FileName ascending. The FileBytes column is added
    ''' only when getFileBytes is True; otherwise the rows carry no file contents.
    ''' </summary>
    Public Shared Function GetFiles(schemeGUID As String, getFileBytes As Boolean) As DataTable
        Dim columns = "GUID, FileName, FileSize"

        If getFileBytes Then columns += ", FileBytes"

        Dim tblXWCG_SchemeFiles = HelpersAutoprov.DB.GetTableName(dbTables.XWCG_SchemeFiles)
        ' Single quotes are doubled so the value stays inside the quoted SQL literal, e.g. a'b
        ' becomes a''b.
        Dim filter = String.Format("SchemeGUID='{0}'", Replace(schemeGUID, "'", "''"))

        Return HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(tblXWCG_SchemeFiles, columns, "FileName", HelpersObnorelPublic.SQL2.OrderBY.ASC, filter, 0)
    End Function
End Class
End Class
