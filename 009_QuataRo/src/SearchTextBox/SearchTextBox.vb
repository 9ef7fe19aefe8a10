Namespace SearchTextBox
    ''' <summary>
    ''' The search box of the pickers: a text box that takes InactiveBackColor while it has no focus
    ''' (an empty InactiveBackColor leaves the colour alone).
    ''' </summary>
    <System.ComponentModel.Designer(GetType(SearchTextBoxDesigner))>
    Public Class SearchTextBox
        Inherits TextBox

        Private _activeBackColor As Color = SystemColors.Window

        Public Property InactiveBackColor As Color = Color.Empty

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            If Not InactiveBackColor.IsEmpty Then BackColor = _activeBackColor
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            If Not InactiveBackColor.IsEmpty Then BackColor = InactiveBackColor
            MyBase.OnLeave(e)
        End Sub
    End Class
End Namespace
