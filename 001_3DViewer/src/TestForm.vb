''' <summary>
''' Handles its own Load event with an empty handler, so loading runs no extra code.
''' </summary>
Class TestForm

    Private Sub TestForm_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
