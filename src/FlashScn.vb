''' <summary>
''' Class whose Load event handler is empty, so loading runs nothing extra.
''' </summary>
Public Class FlashScn

    Private Sub FlashScn_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

End Class
