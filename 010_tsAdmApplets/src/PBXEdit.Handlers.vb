' The handlers the constructor attaches to the type button and the two advice links.
Partial Public Class PBXEdit

    ''' <summary>
    ''' Lets the user pick the equipment type from the list of PBX modules; the chosen module's name
    ''' becomes the PBX type.
    ''' </summary>
    Private Sub cmdChooseType_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using frm As New frmChoosePBXType(frmSettings)
            If frm.ShowDialog(Me) = DialogResult.OK AndAlso frm.lstModules.SelectedObject IsNot Nothing Then
                cmbType.Text = DirectCast(frm.lstModules.SelectedObject, PBXTypesModel).Name
                mDirty = True
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The equipment advice asks for the equipment type.
    ''' </summary>
    Private Sub lnkEquipmentAdvice_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        cmdChooseType_Click(sender, e)
    End Sub

    ''' <summary>
    ''' The advanced settings of the PBX are its routes, which the routes page shows for the keys
    ''' "PBX...&lt;PBX ID&gt;" after an underscore.
    ''' </summary>
    Private Sub lnkAdvancedSettings_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        frmSettings.SelectNode("PBXROUTES_" & mNodeID.ToString())
    End Sub

End Class
