''' <summary>
''' Edits a list in the text box tbLista in one of two modes: loaded from a file and written back on
''' Ok, or filled from a string array with no file behind it. The file constructor sets ruta before
''' cargarArchivo reads it. In array mode ruta stays Nothing. Callers take the edited lines back
''' through dameLaLista.
''' </summary>
Public Class fEditarListas

    Private ruta As String

    Public Sub New(ByVal archivo As String)
        InitializeComponent()
        ruta = archivo
        Me.Text = "Editando " & archivo
        cargarArchivo()
        tbLista.Focus()
    End Sub

    Public Sub New(ByVal texto() As String)
        InitializeComponent()
        Me.Text = "Carreras a juntar"
        tbLista.Lines = texto
        tbLista.Focus()
    End Sub

    Private Sub cargarArchivo()
        tbLista.Text = ""
        ' A missing file just leaves the box empty, and a later Ok creates the file from what was
        ' typed.
        If My.Computer.FileSystem.FileExists(ruta) Then
            Dim linea As String
            Try
                Using sr As New System.IO.StreamReader(ruta)
                    linea = sr.ReadLine
                    Do While Not linea Is Nothing
                        tbLista.Text &= linea & vbCrLf
                        linea = sr.ReadLine
                    Loop
                    sr.Close()
                End Using
            Catch ex As Exception
                ' The box keeps whatever lines were appended before the read failed.
                MessageBox.Show("Problemas al leer el archivo " & ruta & ". " & ex.Message, "ERROR", MessageBoxButtons.OK)
            End Try
        End If
    End Sub

    Private Sub bOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOk.Click
        ' Without a path, as in array mode, Ok writes nothing.
        If ruta Is Nothing Then Return
        salvarArchivo()
    End Sub

    Private Sub salvarArchivo()
        Dim sw As System.IO.StreamWriter
        Try
            ' Overwrites the whole file with the box contents. The box already ends each loaded
            ' line with a line break, so nothing is added, or every Ok would add a blank line.
            sw = New System.IO.StreamWriter(ruta)
            sw.Write(tbLista.Text)
            sw.Close()
        Catch ex As Exception
            MessageBox.Show("Problemas al salvar el archivo " & ruta & ". " & ex.Message, "ERROR", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the box split into lines, including edits made since loading.
    ''' </summary>
    Function dameLaLista() As String()

        Return tbLista.Lines

    End Function

End Class
