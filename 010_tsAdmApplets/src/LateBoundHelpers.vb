Imports tsSettingsModule

''' <summary>
''' Wraps late-bound CallByName calls on objects whose types are only known at runtime. Every member
''' name comes from StringResolver.DecodeString with a numeric key, so this code does not show which
''' member is accessed. Most helpers pass key to an indexed property get, then read, set or invoke a
''' member of the object that get returns.
''' </summary>
Friend NotInheritable Class LateBoundHelpers

    ''' <summary>
    ''' Gets the keyed item from obj, then assigns value to a property of that item through
    ''' CallType.Let. AssignNamedProperty makes the identical call.
    ''' </summary>
    Public Shared Sub SetNestedProperty(ByVal obj As Object, ByVal key As String, ByVal value As String)
        CallByName(CallByName(obj, StringResolver.DecodeString(1237648007), CallType.Get, key), StringResolver.DecodeString(1237676021), CallType.Let, value)
    End Sub

    ''' <summary>
    ''' Because ToString is called on the result, a member that returns Nothing raises a
    ''' NullReferenceException.
    ''' </summary>
    Public Shared Function GetMemberText(ByVal obj As Object, ByVal key As String) As String
        Return CallByName(obj, StringResolver.DecodeString(1237647987), CallType.Get, key).ToString()
    End Function

    Public Shared Sub InvokeNoArgs(ByVal obj As Object)
        CallByName(obj, StringResolver.DecodeString(1237647971), CallType.Method)
    End Sub

    ''' <summary>
    ''' Reads a keyed value from obj and passes it back as the only argument of a method on the same
    ''' obj.
    ''' </summary>
    Public Shared Sub InvokeAndUpdateArgs(ByVal obj As Object, ByVal key As String)
        Dim value As Object = CallByName(obj, StringResolver.DecodeString(1237647935), CallType.Get, key)
        CallByName(obj, StringResolver.DecodeString(1237647958), CallType.Method, value)
    End Sub

    Public Shared Function GetNestedText(ByVal obj As Object, ByVal key As String) As String
        Return CallByName(CallByName(obj, StringResolver.DecodeString(1237647917), CallType.Get, key), StringResolver.DecodeString(1237678251), CallType.Get).ToString()
    End Function

    ''' <summary>
    ''' This is an instance method, unlike the shared helpers around it, so callers need a
    ''' LateBoundHelpers object to use it.
    ''' </summary>
    Public Function FindModuleObject(ByVal settings As SetupSettings, ByVal name As String) As Object
        Dim result As Object = Nothing
        Dim modules As Object = settings.GetModuleObj(name)
        For Each item As Object In modules
            ' Compares each module member's runtime type name with name, ignoring case through
            ' UCase. The first match wins and a member nested in it is returned, and if nothing
            ' matches the result is Nothing.
            If UCase(TypeName(CallByName(item, StringResolver.DecodeString(1237647900), CallType.Get))) = UCase(name) Then
                result = CallByName(CallByName(item, StringResolver.DecodeString(1237647900), CallType.Get), StringResolver.DecodeString(1237647887), CallType.Get)
                Exit For
            End If
        Next
        Return result
    End Function

    Public Shared Sub InvokeMethodRef(ByVal obj As Object, ByVal key As String)
        CallByName(obj, StringResolver.DecodeString(1237648378), CallType.Method, key)
    End Sub

    Public Shared Sub InvokeWithMixedArgs(ByVal obj As Object, ByVal first As Integer, ByVal second As Integer, ByVal text As String)
        CallByName(obj, StringResolver.DecodeString(1237648361), CallType.Method, first, second, text)
    End Sub

    Public Shared Sub InvokeOnResult(ByVal obj As Object, ByVal key As String)
        ' Reads the member without a key, then invokes a method on that result with key as its
        ' argument.
        CallByName(CallByName(obj, StringResolver.DecodeString(1237648007), CallType.Get), StringResolver.DecodeString(1237648337), CallType.Method, key)
    End Sub

    Public Shared Sub AssignNamedProperty(ByVal obj As Object, ByVal key As String, ByVal value As String)
        CallByName(CallByName(obj, StringResolver.DecodeString(1237648007), CallType.Get, key), StringResolver.DecodeString(1237676021), CallType.Let, value)
    End Sub

    Public Shared Function GetChildText(ByVal obj As Object, ByVal key As String) As String
        Return CallByName(CallByName(obj, StringResolver.DecodeString(1237648007), CallType.Get, key), StringResolver.DecodeString(1237676021), CallType.Get).ToString()
    End Function

    Public Shared Sub AssignChildProperty(ByVal obj As Object, ByVal key As String, ByVal value As String)
        ' Uses the same keyed lookup as AssignNamedProperty but sets a different property of the
        ' item.
        CallByName(CallByName(obj, StringResolver.DecodeString(1237648007), CallType.Get, key), StringResolver.DecodeString(1237678285), CallType.Let, value)
    End Sub

    Public Shared Function GetDeepText(ByVal obj As Object) As String
        Return CallByName(CallByName(obj, StringResolver.DecodeString(1237648332), CallType.Get), StringResolver.DecodeString(1237678285), CallType.Get).ToString()
    End Function

    ''' <summary>
    ''' Removes the children of the keyed tree node one at a time. It reads the first child, removes
    ''' it by a value read from that child, then looks up the first child again.
    ''' </summary>
    Public Shared Sub ClearTreeItems(ByVal settings As SetupSettings, ByVal key As String)
        Dim item As Object = CallByName(CallByName(settings.TreeObject, StringResolver.DecodeString(1237648007), CallType.Get, key), StringResolver.DecodeString(1237648305), CallType.Get)
        ' The loop ends only when the lookup returns Nothing, so each RemoveTreeSubitem call has
        ' to remove the child it was given.
        While item IsNot Nothing
            settings.RemoveTreeSubitem(CStr(CallByName(item, StringResolver.DecodeString(1237648301), CallType.Get)))
            item = CallByName(CallByName(settings.TreeObject, StringResolver.DecodeString(1237648007), CallType.Get, key), StringResolver.DecodeString(1237648305), CallType.Get)
        End While
    End Sub

    ''' <summary>
    ''' Compares a member of each item with value using late-bound equality and selects the first
    ''' match. If nothing matches, SelectedIndex -1 clears the selection. Example: items valued 1, 2
    ''' and 3 with value 5 leave nothing selected.
    ''' </summary>
    Public Shared Sub SelectComboItem(ByVal combo As ComboBox, ByVal value As Integer)
        For Each item As Object In combo.Items
            If CallByName(item, StringResolver.DecodeString(1237664641), CallType.Get) = value Then
                combo.SelectedItem = item
                Return
            End If
        Next
        combo.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Applies the same matching as SelectComboItem to a ToolStripComboBox.
    ''' </summary>
    Public Shared Sub SelectToolStripItem(ByVal combo As ToolStripComboBox, ByVal value As Integer)
        For Each item As Object In combo.Items
            If CallByName(item, StringResolver.DecodeString(1237664641), CallType.Get) = value Then
                combo.SelectedItem = item
                Return
            End If
        Next
        combo.SelectedIndex = -1
    End Sub
End Class
