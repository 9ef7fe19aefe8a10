' Compiles VB.NET script source in memory, finds and creates the script class, and hands each
' input file to its Main. Init must succeed before ProcessFromFile is called. Init creates a
' LanguageExtender as the script's host and passes that host's ItemAdded and Error events outward
' as CallAdded and ScriptError. Cancel is passed by reference, so a listener's choice reaches the
' host.
Imports System.CodeDom.Compiler
Imports System.IO
Imports System.Reflection
Imports Microsoft.VisualBasic
Imports System.Text

Public Class VbNetScripting

    Public CurrentScript As IScript
    Private LanguageExtender As LanguageExtender
    Private IsRunning As Boolean

    Public Event CallAdded(ByRef Cancel As Boolean)
    Public Event ScriptError(ByVal Number As Integer, ByVal Description As String)

    Public Sub New()
    End Sub


    ''' <summary>
    ''' Throws ScriptCompileException when compilation fails; its summary counts the errors and its
    ''' detail gives each error's text and line, one error per line.
    ''' </summary>
    Function Init(ByVal ScriptSource As String, ByVal ConnectionString As String, ByVal PBXID As Integer) As CompilerResults
        LanguageExtender = New LanguageExtender(ConnectionString, PBXID)
        AddHandler LanguageExtender.ItemAdded, New QuataRo.ServicesImport.IScriptHost.ItemAddedEventHandler(AddressOf OnCallAdded)
        AddHandler LanguageExtender.[Error], AddressOf OnScriptError

        Dim sPath As String = IO.Path.GetDirectoryName(Application.ExecutablePath)
        If (Not sPath.EndsWith("\")) Then sPath = sPath & "\"
        Dim sInterfaces As String = sPath & "interfaces.dll"

        Dim dcr As CompilerResults = CompileScript(ScriptSource, Nothing)

        ' if compilation failed, throw a detailed exception
        If dcr.Errors.HasErrors Then
            Dim sb As StringBuilder = New StringBuilder
            For Each error_Renamed As CompilerError In dcr.Errors
                sb.AppendFormat("{0} in line: {1}", error_Renamed.ErrorText, error_Renamed.Line)
                sb.AppendLine()
            Next

            Throw New ScriptCompileException(String.Format("Error compiling script: {0} errors found.", dcr.Errors.Count), sb.ToString)
        Else
            ' get the IScript-Object from the Module
            CurrentScript = CType(FindInterface(dcr.CompiledAssembly, "IScript"), IScript)
            ' The script receives its host here, before any file is processed.
            CurrentScript.Init(LanguageExtender)
        End If

        Return dcr
    End Function

    Public Shared Function CompileScript(ByVal Source As String, ByVal Reference As String) As CompilerResults
        ' create a VB.Net compiler instance
        Dim Provider As New VBCodeProvider
        ' create input for the compiler
        Dim Parameters As New CompilerParameters

        With Parameters
            .GenerateExecutable = False
            ' Compiled in memory, so no assembly file is written for the script.
            .GenerateInMemory = True
            .IncludeDebugInformation = True

            If Reference IsNot Nothing AndAlso Reference.Length <> 0 Then
                .ReferencedAssemblies.Add(Reference)
            End If

            .ReferencedAssemblies.Add("System.Windows.Forms.dll")
            .ReferencedAssemblies.Add("System.dll")
            .ReferencedAssemblies.Add("Microsoft.VisualBasic.dll")
            ' Referencing the running executable lets scripts compile against IScript and
            ' IScriptHost.
            .ReferencedAssemblies.Add(System.Windows.Forms.Application.ExecutablePath)
        End With

        ' compile the script
        With Provider
            Return .CompileAssemblyFromSource(Parameters, Source)
        End With
    End Function

    ''' <summary>
    ''' Returns a new instance of the first type, in GetTypes order, that implements an interface
    ''' with this name, matched by name without regard to case; returns Nothing when no type
    ''' matches.
    ''' </summary>
    Public Shared Function FindInterface(ByVal DLL As Assembly, ByVal InterfaceName As String) As Object
        ' get all the types in the assembly, until we find one 
        ' that exports the interface we are looking for
        For Each t As Type In DLL.GetTypes()
            If t.GetInterface(InterfaceName, True) IsNot Nothing Then
                ' create an instance it
                Return DLL.CreateInstance(t.FullName)
            End If
        Next

        ' interface not found, simply return nothing 
        Return Nothing
    End Function

    Public Function Terminate() As Boolean
        On Error Resume Next

        Terminate = True
    End Function

    ''' <summary>
    ''' Needs Init to have set CurrentScript; the file path is passed to the script as the parameter
    ''' of Main.
    ''' </summary>
    Public Sub ProcessFromFile(ByVal FileName As String)
        CurrentScript.Main(FileName)
    End Sub

    ''' <summary>
    ''' Cancel is passed on by reference, so a value set by a CallAdded listener flows back to
    ''' LanguageExtender.
    ''' </summary>
    Private Sub OnCallAdded(ByRef Cancel As Boolean)
        RaiseEvent CallAdded(Cancel)
    End Sub

    Private Sub OnScriptError(ByVal Number As Integer, ByVal Description As String)
        RaiseEvent ScriptError(Number, Description)
    End Sub
End Class
