''' <summary>
''' Builds eleven Test_Class rows; i = 2 gives "2", "3", "5" and 2.
''' </summary>
Public Class Test_Parent
    Inherits Generic.List(Of Test_Class)

    Public Sub New()
        For i As Integer = 0 To 10
            Me.Add(New Test_Class(i.ToString, (i + 1).ToString, (i + 3).ToString, i))
        Next
    End Sub
End Class
