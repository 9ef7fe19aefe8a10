''' <summary>
''' A banner control that shows a message with links beside an image, passes link clicks on to its
''' owner, and on a close click lets handlers cancel the hide. The close button raises CloseClicked
''' with cancelable arguments, and the banner hides unless a handler sets Cancel.
''' </summary>
Public Class MessageBanner

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Dim mArgs As New ClickEventArgs With {.Cancel = False}
        RaiseEvent CloseClicked(Me, mArgs)
        ' Handlers run synchronously inside RaiseEvent, so Cancel already holds their final choice
        ' here.
        If Not mArgs.Cancel Then Hide()
    End Sub

    Public Property Message() As String
        Get
            Return lnkMessage.Text
        End Get
        Set(ByVal value As String)
            LinkLabelHelper.SetLinkText(lnkMessage, value)
        End Set
    End Property

    Public Property Image() As Image
        Get
            Return picImage.Image
        End Get
        Set(ByVal value As Image)
            picImage.Image = value
        End Set
    End Property

    Public Overloads Sub Show(ByVal MessageText As String)
        ' The text is set before showing, so the banner never appears with stale text.
        Message = MessageText
        Show()
    End Sub

    Public Event LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
    Public Event CloseClicked(ByVal sender As Object, ByVal e As ClickEventArgs)

    Public Class ClickEventArgs
        Inherits System.EventArgs
        Public Cancel As Boolean
    End Class

    Private Sub lnkMessage_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkMessage.LinkClicked
        ' The link label itself is passed on as sender, not this banner.
        RaiseEvent LinkClicked(sender, e)
    End Sub
End Class
