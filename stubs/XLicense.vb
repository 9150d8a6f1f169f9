' Stand-in for the licence library XLicense, which can't be had here. No licence can be had: its
' reader always refuses, so serverType is never Server.
Namespace XLicense
    Public Structure Lic
        Public serverType As Enums.ServerType
    End Structure

    Public Class Enums
        Public Enum ServerType
            None
            Server
        End Enum
    End Class

    Public Class Reader
        Public Shared Function GetLicense() As Lic
            Return New Lic With {.serverType = Enums.ServerType.None}
        End Function
    End Class
End Namespace
