' Describes one dated entry with an integer day type, a flag to repeat it every year and a
' provider ID. ToString returns Description, so that text is what lists display.
Imports QuataRo.Controls.Tree

Namespace Obneren.DAL

    <Serializable()> _
    Public Class DateModifier

        Public Property ID As Integer

        Public Property DayDate As Date

        Public Property EveryYear As Boolean

        Public Property DayType As Integer

        Public Property Description As String

        Public Property ProviderID As Integer

        Public Overrides Function ToString() As String
            Return Description
        End Function

    End Class

End Namespace
