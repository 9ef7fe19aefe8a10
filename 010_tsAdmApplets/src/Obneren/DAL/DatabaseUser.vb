' Holds one database login as a tree node: its identity fields, its role names, and integer ID
' lists of the PBXs and departments it is tied to, plus read-only summary texts of those lists for
' display. A value of -1 in either ID list switches that summary to a fixed resource text. Copy
' builds a separate instance whose three lists are passed through DeepClone.
Imports QuataRo.Controls.Tree

Namespace Obneren.DAL
    <Serializable()> _
    Friend Class DatabaseUser
        Inherits QuataRo.Controls.Tree.Node


        Public Property Login As String

        Friend Password As String

        Public Property Username As String

        Public Property SID As String
        Public Property UserID As Integer

        Public ReadOnly Property RolesList() As String
            Get
                ' The role names are joined with a separator taken from StringResolver, so two
                ' roles give one string with one separator between them.
                Return String.Join(StringResolver.DecodeString(1237677010), Roles.ToArray())
            End Get
        End Property

        Public ReadOnly Property PBXsList As String
            Get
                ' With no -1 present, the summary is just the count, so PBXs {3, 7} shows "2".
                If PBXs.Contains(-1) Then Return ResourceStrings.GetText003()
                Return PBXs.Count.ToString()
            End Get
        End Property

        Public ReadOnly Property DepartmentsList As String
            Get
                If Departments.Contains(-1) Then Return ResourceStrings.GetText003()
                ' The number of departments does not affect the text: any list without -1 gets the
                ' same resource text.
                Return ResourceStrings.GetText217()
            End Get
        End Property

        Public Property Departments As List(Of Integer)

        Public Property Roles As List(Of String)

        Public Property PBXs As List(Of Integer)

        ''' <summary>
        ''' The scalar properties are assigned directly, while the lists go through DeepClone
        ''' instead of being assigned.
        ''' </summary>
        Public Function Copy() As DatabaseUser
            Dim rv As New DatabaseUser
            rv.Login = Login
            rv.Username = Username
            rv.SID = SID
            rv.UserID = UserID
            rv.Roles = QuataRo.Shared.Components.SerializeExtensions.CloneExtensions.DeepClone(Of List(Of String))(Roles)
            rv.PBXs = QuataRo.Shared.Components.SerializeExtensions.CloneExtensions.DeepClone(Of List(Of Integer))(PBXs)
            rv.Departments = QuataRo.Shared.Components.SerializeExtensions.CloneExtensions.DeepClone(Of List(Of Integer))(Departments)
            Return rv
        End Function

        Public Overrides Function ToString() As String
            Return Username
        End Function

    End Class
End Namespace
