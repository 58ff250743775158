''' <summary>
''' Attribute for any target that records an author and notes, both fixed by the constructor, plus a
''' LastChanged string.
''' </summary>
<AttributeUsage(AttributeTargets.All)>
Public Class DeveloperInfoAttribute
    Inherits Attribute

    Dim _notes As String
    Dim _author As String
    Dim _lastChanged As String

#Region "Properties"
    Public ReadOnly Property Notes() As String
        Get
            Return _notes
        End Get
    End Property
    Public ReadOnly Property Author() As String
        Get
            Return _author
        End Get
    End Property
    ''' <summary>
    ''' LastChanged is the only member with a setter, so it can be given as a named argument where
    ''' the attribute is applied. Otherwise it stays Nothing.
    ''' </summary>
    Public Property LastChanged() As String
        Get
            Return _lastChanged
        End Get
        Set(ByVal value As String)
            _lastChanged = value
        End Set
    End Property
#End Region

    Public Sub New(ByVal author As String, ByVal notes As String)
        _author = author
        _notes = notes

    End Sub
End Class
