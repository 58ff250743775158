' Attribute for properties that pairs a required Item_Type with a Graph_Type defaulting to
' Graph_Type.None. Both are read-only after construction.
Imports System.ComponentModel

<AttributeUsage(AttributeTargets.Property)>
Public Class Section_Type
    Inherits Attribute
#Region "Variables"
    Private _item_type As Item_Type
    Private _graph_type As Graph_Type
#End Region

#Region "Properties"
    Public ReadOnly Property Graph_Type() As Graph_Type
        Get
            Return _graph_type
        End Get
    End Property
    Public ReadOnly Property Item_Type() As Item_Type
        Get
            Return _item_type
        End Get
    End Property
#End Region

#Region "New"
    Public Sub New(ByVal ItemType As Item_Type, Optional ByVal GraphType As Graph_Type = Graph_Type.None)
        ' The graph type is stored as given, whatever the item type is.
        _graph_type = GraphType
        _item_type = ItemType
    End Sub
#End Region

End Class
