''' <summary>
''' Shows the text passed to the constructor in the rich text box rtb.
''' </summary>
Public Class fDescargar

    Public Sub New(ByVal Texto As String)
        InitializeComponent()
        rtb.Text = Texto
    End Sub

End Class
