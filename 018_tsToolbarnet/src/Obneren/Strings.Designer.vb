'------------------------------------------------------------------------------
' Strongly typed access to the registration messages in Strings.resx (ComRegistration's
' Obneren.Strings). The resource is looked up by this class's own full name, so every part that
' compiles this file with its Strings.resx under Obneren\ finds its copy.
'------------------------------------------------------------------------------
Namespace Obneren

    <Global.System.Diagnostics.DebuggerNonUserCode(), _
     Global.System.Runtime.CompilerServices.CompilerGenerated()> _
    Friend Class Strings

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager(GetType(Strings))
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property CannotRegisterNullTypeForCom() As String
            Get
                Return ResourceManager.GetString("CannotRegisterNullTypeForCom", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property CannotRegisterWithInvalidBaseTypeForCom() As String
            Get
                Return ResourceManager.GetString("CannotRegisterWithInvalidBaseTypeForCom", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Colon() As String
            Get
                Return ResourceManager.GetString("Colon", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property RegistrationFailedForRegisterComutils() As String
            Get
                Return ResourceManager.GetString("RegistrationFailedForRegisterComutils", Culture)
            End Get
        End Property

    End Class

End Namespace
