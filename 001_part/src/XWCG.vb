Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Text

Imports HelpersObnorelPublic

Imports HelpersAutoprov
Imports HelpersAutoprov.My
Imports AutoprovConsts

Imports AutoprovLibs

Imports System.Web

Partial Public Class Queries2
Public Class XWCG
    ''' <summary>
    ''' One argument is matched against both GUID and phoneId, so either identifier finds the
    ''' scheme. Only active, undeleted rows qualify.
    ''' </summary>
    Public Shared Function getScheme(phoneId As String) As DataRow
        Dim tblXWCG_Schemes = HelpersAutoprov.DB.GetTableName(dbTables.XWCG_Schemes)
        ' {0} appears twice and both places get the same escaped value, e.g. O'x becomes O''x.
        Dim filter = String.Format("active=1 AND Deleted=0 AND (GUID='{0}' OR phoneId='{0}')", Replace(phoneId, "'", "''"))

        Return SQL2.SELECT_ROW_FROM_TABLE(tblXWCG_Schemes, filter, True)
    End Function
    Public Shared Function getParams(schemeGUID As String, lcid As String, paramsType As ParamsTypes, messageType As MessageTypes) As DataRow
        Dim tblXWCG_Params = HelpersAutoprov.DB.GetTableName(dbTables.XWCG_Params)

        Dim filter As New Text.StringBuilder
        filter.Append(" Deleted=0")
        filter.Append(" AND active=1")
        filter.AppendFormat(" AND paramsType={0}", CType(paramsType, Int32))

        ' SimString params are picked by message type alone and ignore schemeGUID. Every other
        ' params type is picked by scheme.
        If paramsType = ParamsTypes.SimString Then
            filter.AppendFormat(" AND messageType={0}", CType(messageType, Int32))
        Else
            filter.AppendFormat(" AND SchemeGUID='{0}'", Replace(schemeGUID, "'", "''"))
        End If

        Dim prms = SQL2.SELECT_ROW_FROM_TABLE(tblXWCG_Params, filter.ToString, True)

        ' если параметры для типа сообщения не найдены,
        ' тогда в качестве базового контента присваиваем ContentE
        If paramsType = ParamsTypes.SimString AndAlso prms Is Nothing AndAlso messageType <> MessageTypes.ContentE Then
            prms = getParams("", "0", ParamsTypes.SimString, MessageTypes.ContentE)
        End If

        Return prms
    End Function
End Class
End Class
