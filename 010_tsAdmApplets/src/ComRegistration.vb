Imports Microsoft.Win32
Imports System.Reflection
Imports System.Runtime.InteropServices
Module ComRegistration

    ' Registry names used below. The class key is opened from HKEY_CLASSES_ROOT itself, so it has
    ' no prefix of its own; GUIDs are written in braces and versions as major.minor.
    Private Const REG_KEY_NAME_SUBKEY_FOR_CLASSES_ROOT As String = ""
    Private Const REG_KEY_NAME_SUBKEY_FOR_COM_CLSID As String = "CLSID\"
    Private Const REG_KEY_NAME_SUBKEY_FOR_CONTROL As String = "Control"
    Private Const REG_KEY_NAME_SUBKEY_FOR_PROG_ID As String = "ToolboxBitmap32"
    Private Const REG_VALUE_NAME_SUBKEY_FOR_PROG_ID As String = ", 101"
    Private Const REG_KEY_NAME_SUBKEY_FOR_TYPELIB As String = "TypeLib"
    Private Const REG_KEY_NAME_SUBKEY_FOR_VERSION As String = "Version"
    Private Const STRING_FORMAT_FOR_GUIDS As String = "B"
    Private Const STRING_FORMAT_FOR_VERSIONS As String = "{0}.{1}"

    ''' <summary>
    ''' Registers a class for use through COM.
    ''' </summary>
    ''' <param name="controlType">The Type to register.
    ''' Must be derived from <see cref="Control"/>.</param>
    Public Sub RegisterControl(ByVal controlType As Type)
        Try
            VerifyTypeIsNotNull(controlType, "controlType")
            VerifyTypeIsControl(controlType)

            ' The class key is built from the control type's GUID.
            Dim keyName As String = REG_KEY_NAME_SUBKEY_FOR_CLASSES_ROOT & _
                                    REG_KEY_NAME_SUBKEY_FOR_COM_CLSID & _
                                    controlType.GUID.ToString(STRING_FORMAT_FOR_GUIDS)

            ' This key must already exist. If it does not, baseKey is Nothing, nothing is written,
            ' and the catch below logs the failure.
            Using baseKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(keyName, True)
                ' This subkey's default value is updated only if the subkey is already there. It
                ' is never created here.
                Using ctrl As RegistryKey = baseKey.OpenSubKey(StringResolver.DecodeString(1237667004), True)
                    If ctrl IsNot Nothing Then
                        ctrl.SetValue(Nothing, Environment.SystemDirectory & "\shdocvw.dll")
                    End If
                End Using

                Using key As RegistryKey = baseKey.CreateSubKey(REG_KEY_NAME_SUBKEY_FOR_CONTROL)
                    ' Nothing to do; just creating the key is enough 
                End Using

                ' The status is stored as decimal text in the default value.
                Using key As RegistryKey = baseKey.CreateSubKey(StringResolver.DecodeString(1237666950))
                    Dim status As Integer = 131473
                    key.SetValue(String.Empty, status.ToString(), RegistryValueKind.String)
                End Using

                Using key As RegistryKey = baseKey.CreateSubKey(REG_KEY_NAME_SUBKEY_FOR_PROG_ID)
                    ' The default value is the running assembly's location followed by a fixed
                    ' suffix.
                    key.SetValue(String.Empty, Assembly.GetExecutingAssembly().Location & REG_VALUE_NAME_SUBKEY_FOR_PROG_ID, RegistryValueKind.String)
                End Using

                Using key As RegistryKey = baseKey.CreateSubKey(REG_KEY_NAME_SUBKEY_FOR_TYPELIB)
                    ' The type library GUID is taken from the control's assembly and written in
                    ' the same GUID format as the class key.
                    Dim typeLibGuid As Guid = Marshal.GetTypeLibGuidForAssembly(controlType.Assembly)
                    key.SetValue(String.Empty, typeLibGuid.ToString(STRING_FORMAT_FOR_GUIDS), RegistryValueKind.String)
                End Using

                Using key As RegistryKey = baseKey.CreateSubKey(REG_KEY_NAME_SUBKEY_FOR_VERSION)
                    Dim major, minor As Integer
                    ' Major and minor come from the assembly's type library version and are
                    ' written through STRING_FORMAT_FOR_VERSIONS.
                    Marshal.GetTypeLibVersionForAssembly(controlType.Assembly, major, minor)
                    key.SetValue(String.Empty, String.Format(STRING_FORMAT_FOR_VERSIONS, major, minor))
                End Using
            End Using
        Catch e As Exception
            ' Argument checks run inside the Try, so a null or non-Control type is logged like any
            ' other failure. RegisterControl never throws to its caller.
            WriteRegistrationException("Failed to register a type for COM:", controlType, e)
        End Try
    End Sub

    ''' <summary>
    ''' Unregisters a class that was previously registered for use through COM.
    ''' </summary>
    ''' <param name="controlType">The Type to register.
    ''' Must be derived from <see cref="Control"/>.</param>
    Public Sub UnregisterControl(ByVal controlType As Type)
        Try
            VerifyTypeIsNotNull(controlType, "controlType")
            VerifyTypeIsControl(controlType)

            ' Remove the standard registry effect
            ' - HKCR\CSLID\{clsid} (the COM class registration)

            Dim keyName As String = REG_KEY_NAME_SUBKEY_FOR_CLASSES_ROOT & _
                                    REG_KEY_NAME_SUBKEY_FOR_COM_CLSID & _
                                    controlType.GUID.ToString(STRING_FORMAT_FOR_GUIDS)

            ' Removes the class key and every subkey RegisterControl wrote. If the key is absent,
            ' the exception is logged below.
            Registry.ClassesRoot.DeleteSubKeyTree(keyName)
        Catch e As Exception
            WriteRegistrationException("Failed to unregister a type for COM:", controlType, e)
        End Try
    End Sub

    ''' <summary>
    ''' Verifies that a specified type is not null.
    ''' </summary>
    ''' <param name="controlType">The type to verify.</param>
    ''' <param name="controlTypeParameterName">Name of the parameter being checked.
    ''' Used to create the <see cref="ArgumentException.ParamName"/> property
    ''' of the exception thrown if the check fails.</param>
    Private Sub VerifyTypeIsNotNull(ByVal controlType As Type, ByVal controlTypeParameterName As String)
        If controlType Is Nothing Then
            Throw New ArgumentException(Obneren.Strings.CannotRegisterNullTypeForCom, _
                                        controlTypeParameterName)
        End If
    End Sub

    ''' <summary>
    ''' Verifies that a specified type derives from <see cref="Control"/>.
    ''' </summary>
    ''' <param name="controlType">The type to verify.</param>
    Private Sub VerifyTypeIsControl(ByVal controlType As Type)
        Dim requiredBaseType As Type = GetType(Windows.Forms.Control)
        ' Any type derived from Control passes, including Control itself.
        If Not requiredBaseType.IsAssignableFrom(controlType) Then
            Throw New ArgumentException(Obneren.Strings.CannotRegisterWithInvalidBaseTypeForCom)
        End If
    End Sub

    ''' <summary>
    ''' Immediately logs a <see cref="ComRegistrationException"/>, then intentionally
    ''' swallows it (does NOT throw) so that one bad class doesn't prevent the registration/
    ''' unregistration of other controls.
    ''' </summary>
    ''' <param name="message">A message about what went wrong.</param>
    ''' <param name="controlType">The type being registered or unregistered.</param>
    ''' <param name="e">The exception thrown during the registration/unregistration
    ''' attempt.</param>
    Private Sub WriteRegistrationException(ByVal message As String, ByVal controlType As Type, ByVal e As Exception)
        Try
            If controlType IsNot Nothing Then
                ' The type name is appended only when a type was given, so a null type still
                ' produces a message.
                message &= Obneren.Strings.Colon & String.Format(Obneren.Strings.RegistrationFailedForRegisterComutils, controlType.FullName)
            End If
            Throw New ComRegistrationException(message, e)
        Catch en As Exception
            My.Application.Log.WriteException(en)
        End Try
    End Sub
End Module
