' Plain record of a node's ID, name, description and equipment count, with no behavior of its own.
Imports QuataRo.Controls.Tree

Namespace Obneren.DAL
    Friend Class Node

        Public Property ID() As Integer
        Public Property Description() As String
        Public Property Name() As String
        Public Property EquipmentCount() As Integer
    End Class
End Namespace
