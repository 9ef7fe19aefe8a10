' Holds a unit's ID, name and address together with the integer counters DepartmentsCount and
' AbonentsCount.
Imports QuataRo.Controls.Tree

Namespace Obneren.DAL
    Friend Class Department

        Public Property ID As Integer

        Public Property Name As String

        Public Property Address As String

        Public Property DepartmentsCount As Integer

        Public Property AbonentsCount As Integer

    End Class
End Namespace
