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

    ''' <summary>
    ''' The PBX modules the host installs, from PBXTypes.csv in its folder (a header line, then
    ''' name;supported equipment;module per line), sorted by name; none when the file is missing.
    ''' </summary>
    Friend Shared Function BuildPBXTypes(ByVal setupSettings As tsSettingsModule.SetupSettings) As List(Of PBXTypesModel)
        Dim result As New List(Of PBXTypesModel)
        Dim fileName As String = IO.Path.Combine(setupSettings.ApplicationPath, "PBXTypes.csv")
        If Not IO.File.Exists(fileName) Then Return result
        Using parser As New FileIO.TextFieldParser(fileName)
            parser.SetDelimiters(";")
            parser.HasFieldsEnclosedInQuotes = True
            If Not parser.EndOfData Then parser.ReadFields()
            While Not parser.EndOfData
                Dim fields() As String = parser.ReadFields()
                If fields.Length >= 3 Then
                    result.Add(New PBXTypesModel With {.Name = fields(0), .SupportedEquipment = fields(1), .ModuleName = fields(2)})
                End If
            End While
        End Using
        result.Sort()
        Return result
    End Function
End Class
