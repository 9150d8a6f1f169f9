' The numbers are what the database holds (schema.sql).
Namespace AutoprovConsts
    ''' <summary>
    ''' Each member's name is the SQL table name itself, as GetTableName returns ToString, so
    ''' renaming a member changes the table queried.
    ''' </summary>
    Public Enum dbTables
        XWCG_Schemes
        XWCG_Params
        XWCG_SchemeFiles
        XWCG_Settings
        XWCG_Languages
    End Enum

    Public Enum ParamsTypes
        Fp2 = 1
        SimString = 2
    End Enum

    Public Enum MessageTypes
        ContentE = 1
    End Enum

    Public Class Intern
        Public Enum SettingType
            AESKey = 1
        End Enum
    End Class
End Namespace
