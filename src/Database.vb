' Reads two values from the application's configuration through ConfigurationManager: the
' "DatabaseConnection" connection string and the "Mineral_Max" app setting. Each falls back to a
' default when its entry is missing.
Imports System.Configuration

Public Class Database
    'Database Access Configurations

    Public Shared Function Connection() As String
        ' When the entry is missing, the caller gets String.Empty, not Nothing.
        If Not System.Configuration.ConfigurationManager.ConnectionStrings("DatabaseConnection") Is Nothing Then
            Return System.Configuration.ConfigurationManager.ConnectionStrings("DatabaseConnection").ToString
        Else
            Return String.Empty
        End If
    End Function

    Public Shared Function Mineral_Max() As Single
        Dim Temp As Single = 0
        If Not System.Configuration.ConfigurationManager.AppSettings("Mineral_Max") Is Nothing Then
            ' A missing or unparsable setting gives Single.MaxValue. For example, "abc" fails
            ' TryParse, while "2.5" returns 2.5.
            If Single.TryParse(System.Configuration.ConfigurationManager.AppSettings("Mineral_Max"), Temp) Then
                Return Temp
            Else
                Return Single.MaxValue
            End If
        End If

        Return Single.MaxValue
    End Function
End Class
