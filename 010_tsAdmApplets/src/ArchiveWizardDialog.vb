' Saves a small view state (scroll position, selected item and an options dictionary) as XML in
' the local folder, and exposes a COM entry point that runs the archive calls wizard modally.
' ToFile and FromFile build the same path, Name plus ".xml" under the local folder, so a state
' saved under one name loads back under that name. InitObnerenLanguage can be called before
' ShowDialog to set the UI culture from the registry.
Imports Microsoft.InteropFormTools
Imports QuataRo.Controls.Tree
Imports QuataRo.Dialogs.Obneren
Imports QuataRo.Shared.Components.Localization
Imports QuataRo.Shared.CSV
Imports tsAdmApplets.frmArchiveCallsWizard
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<Serializable(), ComVisible(False)> _
Public Class AppletState
    Public LeftCol As Integer = 0
    Public TopRow As Integer = 0
    Public SelectedItem As String = String.Empty
    Public Options As QuataRo.Shared.Components.General.SerializableDictionary(Of String, String)

#Region "Implementation"

    Public Sub ToFile(ByVal Name As String)
        Dim FileName As String = IO.Path.Combine(ObnerenCommonPath.GetObnerenLocalFolder, Name & ".xml")
        Dim XmlSerializer = New Xml.Serialization.XmlSerializer(GetType(AppletState))
        ' StreamWriter creates the file or overwrites an existing one, so each save replaces the
        ' earlier state.
        Dim XmlStream = New IO.StreamWriter(FileName)
        XmlSerializer.Serialize(XmlStream, Me)
        XmlStream.Close()
        XmlStream.Dispose()
    End Sub

    Public Shared Function FromFile(ByVal Name As String) As AppletState
        Dim FileName As String = IO.Path.Combine(ObnerenCommonPath.GetObnerenLocalFolder, Name & ".xml")
        Dim XmlSerializer = New Xml.Serialization.XmlSerializer(GetType(AppletState))
        ' FileMode.Open throws when no state file exists for Name, so the caller must handle a
        ' first run with nothing saved yet.
        Using XmlStream = New IO.FileStream(FileName, IO.FileMode.Open)
            ' The Object from Deserialize is converted implicitly to AppletState on return.
            Return XmlSerializer.Deserialize(XmlStream)
        End Using
    End Function

#End Region

End Class

#Region "ArchiveWizardDialog"
<ComClassAttribute("8fd32ac0-945a-489f-b117-54f87831abc1", "1730b9aa-18b2-4d23-9182-a5108c9d91dc", "a5a4112b-a3a9-4116-8768-bf4a8e6d732e")> _
Public Class ArchiveWizardDialog

    Public Const ClassId As String = "8fd32ac0-945a-489f-b117-54f87831abc1"
    Public Const InterfaceId As String = "1730b9aa-18b2-4d23-9182-a5108c9d91dc"
    Public Const EventsId As String = "a5a4112b-a3a9-4116-8768-bf4a8e6d732e"

    Public Sub InitObnerenLanguage()
        Try
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\embedding", False)
                ' Reads the key's default (unnamed) value and falls back to "en-US" when it is
                ' unset. If the key itself is missing, key is Nothing, the call throws, and the
                ' empty Catch leaves the culture unchanged.
                Dim Language As String = key.GetValue(String.Empty, "en-US", RegistryValueOptions.None).ToString
                My.Application.ChangeUICulture(Language)
            End Using
        Catch
        End Try
    End Sub

    Public Function ShowDialog(ByVal ConnectionString As String) As Boolean
        Try
            Using form As New frmArchiveCallsWizard
                form.ConnectionString = ConnectionString
                ' Returns True only when the wizard closes with OK. Any exception, including one
                ' raised while building the form, ends in the Catch and returns False.
                Return form.ShowDialog = Windows.Forms.DialogResult.OK
            End Using
        Catch
            Return False
        End Try
    End Function

End Class
#End Region
