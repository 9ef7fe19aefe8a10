' A dialog for editing an IP network that is bound through DataItem. Load fills the category and
' zone lists from the database and preselects the network's current entries, and OK writes the
' chosen IDs back. cnString and ProviderID must be set before the form is shown.
Imports System
Imports System.Collections.Generic
Imports QuataRo.Shared.Components
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports tsAdmApplets.Obneren.DAL

Partial Public Class frmIPNetwork
    ''' <summary>
    ''' Load opens its connection with this string, so it must be assigned before the form loads.
    ''' </summary>
    Public cnString As String
    ''' <summary>
    ''' Only zones returned for this provider are offered in cmbZone.
    ''' </summary>
    Public ProviderID As Integer
    Private Loaded As Boolean

    Public Sub New()
        InitializeComponent()
        AddHandler cmdOK.Click, AddressOf cmdOK_Click
    End Sub

    Private Sub frmIPNetwork_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This cast sits outside the Try, so a DataSource that is not an IPNetwork throws here
        ' unhandled.
        Dim Network As IPNetwork = DirectCast(Me.DataItem.DataSource, IPNetwork)

        Using scn As New SqlConnection(cnString)

            Try
                scn.Open()

                Dim daCat As New CategoryAccess(scn)
                Dim cList As List(Of Category) = daCat.GetCategoryTree()

                Me.cmbCategory.DataSource = cList
                Me.cmbCategory.DisplayMember = "Name"

                ' Items are matched by ID because the list holds fresh objects from the database.
                ' With no match, cmbCategory keeps whatever item binding selected.
                For Each Cat As Category In cList
                    If Cat.ID = Network.CategoryID Then
                        Me.cmbCategory.SelectedItem = Cat
                        Exit For
                    End If
                Next
                daCat = Nothing


                Dim daZone As New ZoneRepository(scn)
                Dim zList As List(Of Zone) = daZone.GetZones(ProviderID)

                Me.cmbZone.DataSource = zList
                Me.cmbZone.DisplayMember = "Name"

                For Each Zone As Zone In zList
                    If Zone.ID = Network.ZoneID Then
                        Me.cmbZone.SelectedItem = Zone
                        Exit For
                    End If
                Next
                daZone = Nothing
            Catch ex As Exception
                ' A load error is reported and the dialog closes without saving.
                MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.DialogResult = DialogResult.Cancel
                Me.Close()
                ' Returning inside the Using still disposes the connection.
                Return
            End Try
        End Using

    End Sub

    Private Sub ValidateInput(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNetwork.TextChanged, txtDescription.TextChanged, txtMask.TextChanged
        ' For example, a valid network and mask with an empty description keeps OK disabled.
        Me.cmdOK.Enabled = (Me.txtNetwork.IsValid() AndAlso Me.txtMask.IsValid() AndAlso Me.txtDescription.TextLength > 0)
    End Sub

    ' Accessors the applets use to reach this form's data and controls.
    Friend Function GetDataItem() As BindingSource
        Return DataItem
    End Function

    ''' <summary>
    ''' The chosen category and zone go into the network, as the lists were filled from it.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Network As IPNetwork = DirectCast(Me.DataItem.DataSource, IPNetwork)
        ' With no selection, the network keeps its existing ID.
        If Me.cmbCategory.SelectedItem IsNot Nothing Then Network.CategoryID = DirectCast(Me.cmbCategory.SelectedItem, Category).ID
        If Me.cmbZone.SelectedItem IsNot Nothing Then Network.ZoneID = DirectCast(Me.cmbZone.SelectedItem, Zone).ID
    End Sub

End Class
