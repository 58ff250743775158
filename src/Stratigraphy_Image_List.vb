' Loads the stratigraphy image rows from a stored procedure as soon as it is constructed, then
' answers name lookups over the loaded entries. The constructor opens a connection, runs the
' procedure, wraps each row in a Stratigraphy_Image and closes the connection. The Get and Check
' methods scan the list in insertion order and use the first entry whose name matches, so a later
' duplicate name is never seen.
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing


Public Class Stratigraphy_Image_List
    Inherits List(Of Stratigraphy_Image)

    ''' <summary>
    ''' Set only when the query returns no rows; a failed connection leaves it False.
    ''' </summary>
    Private _isEmpty As Boolean = False

    Private _length As Integer = 0

    Public Sub New()
        Retrieve_Data()
    End Sub

    Private Sub Retrieve_Data()
        Dim con As New SqlConnection(Database.Connection)
        Try
            con.Open()
        Catch ex As Exception
            ' A connection failure is swallowed here, leaving the list empty.
            Exit Sub
        End Try

        Dim cmd As SqlCommand = con.CreateCommand
        cmd.CommandType = CommandType.StoredProcedure

        cmd.CommandText = "[spGetStratigraphyImages_Logsheet]"

        Try
            Dim dr As SqlDataReader = cmd.ExecuteReader()

            PopulateMembers(dr)
        Finally
            con.Close()
        End Try
    End Sub

    Private Sub PopulateMembers(ByVal dr As SqlDataReader)

        If Not dr.HasRows Then
            _isEmpty = True
        Else
            While dr.Read
                Me.Add(New Stratigraphy_Image(dr))
                _length += 1
            End While
            dr.Close()
        End If

    End Sub

    Public Function Get_Stratigraphy_Image(ByVal Stratigraphy_Name As String) As Image

        For Each item As Stratigraphy_Image In Me
            If item.Stratigraphy_Name = Stratigraphy_Name Then
                Return item.Stratigraphy_Image
            End If
        Next

        Return Nothing
    End Function

    Public Function Get_Stratigraphy_Color(ByVal Stratigraphy_Name As String) As Drawing.Color

        For Each item As Stratigraphy_Image In Me
            If item.Stratigraphy_Name = Stratigraphy_Name Then
                Return item.Stratigraphy_Color
            End If
        Next

        ' Returning Nothing yields Color.Empty, so Check_Stratigraphy_Color reports False both for
        ' an unknown name and for an entry whose color column was missing or null.
        Return Nothing
    End Function

    Public Function Check_Stratigraphy_Image(ByVal Stratigraphy_Name As String) As Boolean

        For Each item As Stratigraphy_Image In Me
            If item.Stratigraphy_Name = Stratigraphy_Name Then
                Return Not item.Stratigraphy_Image Is Nothing
            End If
        Next

        Return False
    End Function

    Public Function Check_Stratigraphy_Color(ByVal Stratigraphy_Name As String) As Boolean

        For Each item As Stratigraphy_Image In Me
            If item.Stratigraphy_Name = Stratigraphy_Name Then
                Return item.Stratigraphy_Color <> Color.Empty
            End If
        Next

        Return False
    End Function
End Class
