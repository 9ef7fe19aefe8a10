' Lets the user edit a PlaneService held in DataItem.DataSource. On load, Init fills the service
' combo and two optional date pickers from it. On OK, the chosen values are written back. The
' dates 1/1/1900 and 1/1/3000 mark a missing start and end.
Imports QuataRo.Shared.Components
Imports System.Linq
Imports tsAdmApplets.Obneren.DAL

Public Class frmPlaneService

    ''' <summary>
    ''' Must be set before the form loads, because Init opens its connection with it.
    ''' </summary>
    Public ConnectionString As String

    Sub Init()
        Dim service As PlaneService = Me.DataItem.DataSource
        Try
            Using c As New SqlClient.SqlConnection(ConnectionString)
                c.Open()
                Dim manager As New ServiceRepository(c)
                Dim _servicePeriods() As EnumServicePeriod = {EnumServicePeriod.Manual, EnumServicePeriod.Application}
                ' Leaves out services whose period is Manual or Application.
                Dim q = From s As Service In manager.GetServices() Where Not _servicePeriods.Contains(s.Period)
                Me.cmbService.DataSource = q.ToList
                Me.cmbService.DisplayMember = "Name"
                manager = Nothing
            End Using
            ' The stored service is found by comparing IDs.
            For Each i As Service In Me.cmbService.Items
                If i.ID = service.ServiceID Then
                    Me.cmbService.SelectedItem = i
                    Exit For
                End If
            Next

            ' A null start, or one on or before 1/1/1900, shows as an unchecked picker set to
            ' today.
            Me.dtaFrom.Value = If(service.FromDate, #1/1/1900#)
            If Me.dtaFrom.Value <= #1/1/1900# Then
                Me.dtaFrom.Value = DateTime.Now
                Me.dtaFrom.Checked = False
            End If

            ' The end date follows the same rule, with 1/1/3000 as the limit.
            Me.dtaTo.Value = If(service.ToDate, #1/1/3000#)
            If Me.dtaTo.Value >= #1/1/3000# Then
                Me.dtaTo.Value = DateTime.Now
                Me.dtaTo.Checked = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' After any load error, OK stays disabled so partly loaded values cannot be written
            ' back.
            Me.cmdOK.Enabled = False
        End Try
    End Sub

    Private Sub frmService_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Init()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim service As PlaneService = Me.DataItem.DataSource
        With service
            ' An unchecked picker stores its marker date rather than null.
            .FromDate = If(Me.dtaFrom.Checked = False, #1/1/1900#, Me.dtaFrom.Value)
            .ToDate = If(Me.dtaTo.Checked = False, #1/1/3000#, Me.dtaTo.Value)
            .ServiceID = CType(Me.cmbService.SelectedItem, Service).ID
        End With
    End Sub

End Class
