<Serializable> _
Friend Class PBXTypesModel
    Implements IComparable(Of PBXTypesModel)

    Property Name As String
    Property SupportedEquipment As String
    Property ModuleName As String


    Public Overrides Function ToString() As String
        Return Name
    End Function

    Function CompareTo(obj As PBXTypesModel) As Integer Implements System.IComparable(Of PBXTypesModel).CompareTo
        ' Culture-sensitive order; a Nothing Name sorts first, but passing Nothing as obj throws.
        Return String.Compare(Name, obj.Name)
    End Function
End Class
