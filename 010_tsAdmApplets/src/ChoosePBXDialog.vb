' Wraps a PBX selection form behind a COM-visible class and keeps the user's choices between
' calls. Callers set the prompt text, checkbox and node options, preselected ids and a saved list
' layout through the properties. They then call ShowDialog. Afterwards, GetItems returns the
' chosen ids, and PBXListConfiguration returns the updated layout as Base64, ready to be passed in
' again next time.
Imports System.Windows.Forms
Imports System.Collections.Generic

<Global.Microsoft.VisualBasic.ComClass("29590b74-1f1c-422d-907a-fbdd71b41a75", "e56b1d14-08c8-4b6a-9090-844abf171dcd", "eec176b6-5234-4112-acd1-5e4946547455")> _
Public Class ChoosePBXDialog

#Region "COM GUIDs"

    Public Const ClassId As String = "29590b74-1f1c-422d-907a-fbdd71b41a75"
    Public Const InterfaceId As String = "e56b1d14-08c8-4b6a-9090-844abf171dcd"
    Public Const EventsId As String = "eec176b6-5234-4112-acd1-5e4946547455"

#End Region

#Region "Private Members"

    Private _PBXListConfig As String = String.Empty
    Private _SelectCheckboxes As Boolean = False
    Private _NodesOnly As Boolean = False
    Private _text As String = String.Empty
    Private _Items As Integer()

#End Region

#Region "Ctor"

#End Region

#Region "Public Methods"

    Public Sub InitObnerenLanguage()
        Try
            Dim regkey As Microsoft.Win32.RegistryKey
            Dim Language As String
            regkey = Microsoft.Win32.Registry.LocalMachine
            ' Reads the default value of a machine-wide registry key, with a fallback value if it
            ' has no default. If the key is absent, OpenSubKey yields Nothing, and the resulting
            ' exception is swallowed, leaving the UI culture unchanged.
            Language = regkey.OpenSubKey(StringResolver.DecodeString(1237667335), False).GetValue(String.Empty, StringResolver.DecodeString(1237667804), Microsoft.Win32.RegistryValueOptions.None).ToString()
            My.Application.ChangeUICulture(Language)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Prikaže se kompletna lista PBX-eva.
    ''' Korisnik bira PBX-eve.
    ''' </summary>
    Public Function ShowDialog(ByVal ConnectionString As String) As Boolean

        Dim connection As New System.Data.SqlClient.SqlConnection(ConnectionString)

        Try
            Using frm As New QuataRo.Dialogs.Obneren.frmSelectActivePBX
                Try
                    ' An empty or malformed saved layout throws here and is ignored, so the list
                    ' opens with its default layout.
                    frm.lstEquipment.RestoreState(System.Convert.FromBase64String(_PBXListConfig))
                Catch
                End Try
                frm.SelectCheckboxes = Me._SelectCheckboxes
                frm.NodesOnly = Me._NodesOnly
                If (Me._text <> String.Empty) Then
                    frm.Label1.Text = Me._text
                End If
                If (Not _Items Is Nothing) Then
                    ' Hands the form a new list built from the stored ids, so the form gets a
                    ' separate list rather than the stored array.
                    frm.ItemsList = New List(Of Integer)(_Items)
                End If

                Dim Items As List(Of Integer) = frm.GetItems(ConnectionString, QuataRo.Dialogs.Obneren.frmSelectActivePBX.EnumSQLConnectionType.ADONET)
                ' The ids and the layout are overwritten before the count check. An empty
                ' selection therefore returns False but still clears the previously stored ids.
                _Items = Items.ToArray
                _PBXListConfig = System.Convert.ToBase64String(frm.lstEquipment.SaveState)
                If (Items.Count = 0) Then
                    Return False
                End If
            End Using
        Catch
            ' Any failure while building, filling or reading the form returns False without the
            ' state updates that had not yet run.
            Return False
        End Try

        Return True

    End Function

    Public Sub SetItems(ByVal value As Integer())
        ' Stores the caller's array reference; ShowDialog later replaces it.
        _Items = value
    End Sub

    Public Function GetItems() As Integer()
        Return _Items
    End Function

    Public Property NodesOnly() As Boolean
        Get
            Return _NodesOnly
        End Get
        Set(ByVal value As Boolean)
            _NodesOnly = value
        End Set
    End Property

    Public Property PBXListConfiguration() As String
        Get
            Return _PBXListConfig
        End Get
        Set(ByVal value As String)
            _PBXListConfig = value
        End Set
    End Property

    Public Property SelectCheckBoxes() As Boolean
        Get
            Return _SelectCheckboxes
        End Get
        Set(ByVal value As Boolean)
            _SelectCheckboxes = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

#End Region

End Class
