Imports AutoprovConsts

Namespace AutoprovLibs.v2
    Namespace Structures
        Public Class Config
            Public Class Enums
                Public Enum InteractionType
                    SchemeFiles
                    Schemes
                    Languages
                    ParamsFp2
                End Enum
            End Class

            ''' <summary>
            ''' GetConfig fills this under all four types; the SchemeFiles entry is Nothing when
            ''' there are no schemes, and ParamsFp2 is Nothing when no scheme has an Fp2 row.
            ''' </summary>
            Public Tables As New Dictionary(Of Enums.InteractionType, DataTable)
        End Class
    End Namespace

    Public Class Config
        ' Every scheme's files (tagged with its SchemeGUID) and Fp2 params, together.
        Public Shared Function GetConfig(getFileBytes As Boolean, lcid As Integer) As Structures.Config
            Dim cfg As New Structures.Config
            Dim schemes = Queries2.Schemes.GetAllSchemes()
            Dim files As DataTable = Nothing, paramsFp2 As DataTable = Nothing
            For Each scheme As DataRow In schemes.Rows
                Dim schemeFiles = Queries2.Files.GetFiles(scheme("GUID"), getFileBytes)
                ' The tag column is added before the first scheme's table is cloned, so the merged
                ' table's schema, taken from that first scheme, includes SchemeGUID.
                schemeFiles.Columns.Add("SchemeGUID")
                If files Is Nothing Then files = schemeFiles.Clone()
                For Each file As DataRow In schemeFiles.Rows
                    ' Services filters the shared files table by this tag, e.g. SchemeGUID='v-s1'
                    ' keeps only that scheme's files.
                    file("SchemeGUID") = scheme("GUID")
                    files.ImportRow(file)
                Next
                Dim fp2 = Queries2.XWCG.getParams(scheme("GUID"), lcid, ParamsTypes.Fp2, MessageTypes.ContentE)
                ' getParams gives one row or Nothing; a scheme without an Fp2 row still has its
                ' files merged above.
                If fp2 Is Nothing Then Continue For
                If paramsFp2 Is Nothing Then paramsFp2 = fp2.Table.Clone()
                paramsFp2.ImportRow(fp2)
            Next
            cfg.Tables(Structures.Config.Enums.InteractionType.Schemes) = schemes
            cfg.Tables(Structures.Config.Enums.InteractionType.SchemeFiles) = files
            cfg.Tables(Structures.Config.Enums.InteractionType.ParamsFp2) = paramsFp2
            ' Languages are read straight from the table, only rows with Deleted=0, in no set
            ' order.
            cfg.Tables(Structures.Config.Enums.InteractionType.Languages) = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(HelpersAutoprov.DB.GetTableName(dbTables.XWCG_Languages), "Deleted=0", "")
            Return cfg
        End Function
    End Class
End Namespace
