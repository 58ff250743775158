' Attribute for properties that says whether a property is displayed and with which Display_Type.
' The type is forced to Display_Type.None whenever display is off.
Imports System.ComponentModel

<AttributeUsage(AttributeTargets.Property)>
Public Class Display_Property
    Inherits Attribute

#Region "Variables"
    Private _display As Boolean

    Private _display_type As Display_Type
#End Region

#Region "Properties"
    Public ReadOnly Property Display() As Boolean
        Get
            Return _display
        End Get
    End Property
    Public ReadOnly Property Display_Type() As Display_Type
        Get
            Return _display_type
        End Get
    End Property
#End Region

#Region "New"
    Public Sub New(ByVal Display As Boolean, Optional ByVal DisplayType As Display_Type = Display_Type.None)
        _display = Display
        ' New(False, X) stores None whatever X is, while New(True) keeps the default of None.
        If _display = False Then _display_type = Display_Type.None Else _display_type = DisplayType
    End Sub
#End Region

End Class
