' Loads every row returned by a stored procedure into a list of Lithology_Image when constructed,
' then answers lookups by lithology name. The constructor opens the connection, runs the procedure
' and hands the reader to PopulateMembers, which builds one entry per row. Each lookup scans the
' list in order and acts on the first entry whose name matches, so a repeated name hides its later
' rows.
Imports System.Data.sqlclient
Imports System.Drawing


Public Class Lithology_Image_List : Inherits List(Of Lithology_Image)

    Private _isEmpty As Boolean = False
    Private _length As Integer = 0

    Public Sub New()
        Call Retrieve_Data()

    End Sub

    Private Sub Retrieve_Data()
        Dim conn As New SqlConnection(Database.Connection)

        ' If the connection cannot be opened, the exception is swallowed and the list stays empty
        ' with _isEmpty still False.
        Try

            conn.Open()
        Catch ex As Exception
            Return
        End Try

        Dim sql_command As SqlCommand = conn.CreateCommand
        sql_command.CommandType = CommandType.StoredProcedure
        sql_command.CommandText = "[spGetLithologyImages_Logsheet]"

        Try
            Dim dr As SqlDataReader = sql_command.ExecuteReader()

            Call PopulateMembers(dr)
        Finally
            conn.Close()
        End Try

    End Sub

    Private Sub PopulateMembers(ByVal dr As SqlDataReader)
        If dr.HasRows = False Then
            _isEmpty = True
        Else
            While dr.Read
                MyBase.Add(New Lithology_Image(dr))
                _length += 1
            End While

            dr.Close()
        End If
    End Sub

    Public Function Get_Lithology_Image(ByVal Lithology_Name As String) As Image
        For Each temp_lithology_image As Lithology_Image In Me
            If temp_lithology_image.Lithology_Name = Lithology_Name Then
                Return temp_lithology_image.Lithology_Image
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' With no matching name the function ends without a Return, so it yields the default Color,
    ''' which is Color.Empty.
    ''' </summary>
    Public Function Get_Lithology_Color(ByVal Lithology_Name As String) As Color
        For Each temp_lithology_image As Lithology_Image In Me
            If temp_lithology_image.Lithology_Name = Lithology_Name Then
                Return temp_lithology_image.Lithology_Color
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns False for an unknown name as well as for a name whose row had no image.
    ''' </summary>
    Public Function Check_Lithology_Image(ByVal Lithology_Name As String) As Boolean
        For Each temp_lithology_image As Lithology_Image In Me
            If temp_lithology_image.Lithology_Name = Lithology_Name Then
                If temp_lithology_image.Lithology_Image Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End If
        Next
    End Function

    Public Function Check_Lithology_Color(ByVal Lithology_Name As String) As Boolean
        For Each temp_lithology_image As Lithology_Image In Me
            If temp_lithology_image.Lithology_Name = Lithology_Name Then
                ' Color.Empty is the value an entry holds when its colour column was absent or
                ' NULL.
                If temp_lithology_image.Lithology_Color = Color.Empty Then
                    Return False
                Else
                    Return True
                End If
            End If
        Next
    End Function

End Class
