''' <summary>
''' Sets how the search box control behaves at design time. The constructor turns off automatic
''' resize handles, and SelectionRules strips top and bottom sizing, so the control can only be
''' stretched horizontally. When a new control is dropped, InitializeNewComponent first applies the
''' base defaults. It then clears Text, but only when a writable, browsable String property exists.
''' It also sets the cursor to IBeam and the border to FixedSingle, each guarded by a type check so
''' an absent or differently typed property is left alone. PreFilterProperties replaces the Text
''' descriptor with one built on the designer type, so the property grid edits Text through the
''' designer's private Text property, whose setter also selects the control. ResetText and
''' ShouldSerializeText are the reset and serialize pair that descriptor finds by naming convention,
''' and serialization defers to the control's own Text descriptor.
''' </summary>
Friend NotInheritable Class SearchTextBoxDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner
    Public Sub New()
        MyBase.New()
        MyBase.AutoResizeHandles = False
    End Sub
    Public Overrides Sub InitializeNewComponent(ByVal defaultValues As System.Collections.IDictionary)
        MyBase.InitializeNewComponent(defaultValues)
        Dim _text As ComponentModel.PropertyDescriptor = ComponentModel.TypeDescriptor.GetProperties(Me.Component)("Text")
        If Not _text Is Nothing AndAlso _text.PropertyType Is GetType(String) AndAlso Not _text.IsReadOnly AndAlso _text.IsBrowsable Then
            _text.SetValue(Me.Component, String.Empty)
        End If
        Dim _cursor As ComponentModel.PropertyDescriptor = ComponentModel.TypeDescriptor.GetProperties(Me.Component)("Cursor")
        If Not _cursor Is Nothing AndAlso _cursor.PropertyType Is GetType(Cursor) Then
            _cursor.SetValue(Me.Component, Cursors.IBeam)
        End If
        Dim _borderstyle As ComponentModel.PropertyDescriptor = ComponentModel.TypeDescriptor.GetProperties(Me.Component)("BorderStyle")
        If Not _borderstyle Is Nothing AndAlso _borderstyle.PropertyType Is GetType(BorderStyle) Then
            _borderstyle.SetValue(Me.Component, BorderStyle.FixedSingle)
        End If
    End Sub
    Protected Overrides Sub PreFilterProperties(ByVal properties As System.Collections.IDictionary)
        MyBase.PreFilterProperties(properties)
        Dim PropertyNames() As String = New String(0) {"Text"}
        Dim Attributes() As Attribute = New Attribute() {}
        Dim i As Integer, oldPropertyDesc As ComponentModel.PropertyDescriptor
        For i = 0 To PropertyNames.Length - 1
            oldPropertyDesc = CType(properties(PropertyNames(i)), ComponentModel.PropertyDescriptor)
            If Not oldPropertyDesc Is Nothing Then properties(PropertyNames(i)) = ComponentModel.TypeDescriptor.CreateProperty(GetType(SearchTextBoxDesigner), oldPropertyDesc, Attributes)
        Next
    End Sub

    Private Sub ResetText()
        Me.Control.Text = String.Empty
    End Sub
    Private Function ShouldSerializeText() As Boolean
        With ComponentModel.TypeDescriptor.GetProperties(GetType(SearchTextBox.SearchTextBox))
            Dim t As ComponentModel.PropertyDescriptor = .Item("Text")
            Return t.ShouldSerializeValue(Me.Component)
        End With
    End Function

    Public Overrides ReadOnly Property SelectionRules() As System.Windows.Forms.Design.SelectionRules
        Get
            Dim selRules As System.Windows.Forms.Design.SelectionRules = MyBase.SelectionRules
            selRules = selRules And Not (System.Windows.Forms.Design.SelectionRules.TopSizeable Or System.Windows.Forms.Design.SelectionRules.BottomSizeable)
            Return selRules
        End Get
    End Property

    Private Property Text() As String
        Get
            Return Me.Control.Text
        End Get
        Set(ByVal value As String)
            Me.Control.Text = value
            CType(Me.Control, SearchTextBox.SearchTextBox).Select()
        End Set
    End Property
End Class
