''' <summary>
''' Handles the base class's Load event with an empty handler, so loading runs no extra setup.
''' </summary>
Public Class ImageSource
    Private Sub ImageSource_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
