' Helper handlers for the main race form, grouped in one partial class file. Two functions split a
' "name (number)" entry into its name and number. Menu and button handlers toggle a value read
' from a file, open a modal window for the selected meet-up, and fill a meet-up with every driver
' in the driver combo box. WndProc turns the global hotkeys with ids 100 and 200 into calls on two
' other objects.
Imports System.IO
Imports clCarreraSlot.logica

Partial Public Class fCarreraSlot
    Inherits System.Windows.Forms.Form


#Region "Auxiliar"

    ''' <summary>
    ''' Text before the parenthesis minus one character, so "Ana (12)" gives "Ana"; text with no
    ''' parenthesis comes back unchanged.
    ''' </summary>
    Public Function extraerPilotoDePilotoYDorsal(ByVal piloto As String) As String
        If (piloto.IndexOf("(") < 0) Then
            Return piloto
        Else
            Return piloto.Substring(0, piloto.IndexOf("(") - 1)
        End If
    End Function

    ''' <summary>
    ''' Text between the parentheses, so "Ana (12)" has "(" at 4 and ")" at 7 and gives Substring(5,
    ''' 2) = "12"; with no parenthesis it returns 0, converted to "0".
    ''' </summary>
    Private Function extraerDorsalDePilotoYDorsal(ByVal piloto As String) As String
        If (piloto.IndexOf("(") < 0) Then
            Return 0
        Else
            Return piloto.Substring(piloto.IndexOf("(") + 1, piloto.IndexOf(")") - piloto.IndexOf("(") - 1)
        End If
    End Function

    Private Sub PruebasToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PruebasToolStripMenuItem.Click

        Dim log As String = ""

        ' Toggle: when empty, it loads the first line of log_P, or stays empty if the file is
        ' missing or unreadable; otherwise it is cleared.
        If (remotePenFree = "") Then
            If (My.Computer.FileSystem.FileExists(log_P)) Then
                Try
                    Using re As StreamReader = New StreamReader(log_P)
                        log = re.ReadLine()
                        re.Close()
                    End Using
                Catch ex As System.Exception
                    'si no lo habemos leido no pasa nada
                End Try

                remotePenFree = log
            End If
        Else
            remotePenFree = ""
        End If

        ' Flashes "-" or "." to show the new state; DoEvents repaints the label before Sleep
        ' blocks the UI thread.
        status.Text = IIf(remotePenFree = "", "-", ".")
        Application.DoEvents()
        System.Threading.Thread.Sleep(200)
        status.Text = ""

    End Sub

    Private Sub bSimpleIGU_Click(sender As Object, e As EventArgs) Handles bSimpleIGU.Click
        Try
            If (IsNothing(competición)) Then Throw New Exception("Todavía no hay una competición creada.")
            ' Only allowed when no special competition mode is active.
            If (competición.modoBomilcar Or competición.modoCampeonato Or competición.modofinales Or competición.modoResitenciaDiscont) Then Throw New Exception("Sólo funciona en el modo normal.")

            Dim kedada As Integer = lbKedadas.SelectedIndex

            If (kedada < 0) Then Throw New Exception("Deben de haber kedadas.")

            ' While the window is open, sIGU is set, so a second click does nothing; once the
            ' modal dialog closes, the reference is cleared and the screen is refreshed.
            If (IsNothing(sIGU)) Then
                sIGU = New SimpleIGU(Me, kedada)
                sIGU.ShowDialog()
                sIGU.Close()
                sIGU = Nothing

                actualizarDatosPantalla()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)


        If (m.Msg = WM_HOTKEY) Then
            ' WParam holds the id of the hotkey that fired.
            Dim parametro As String = m.WParam.ToString()

            '' ¿Es un fichero ya modificado?
            If (parametro.Equals("100")) Then
                fPCLAP.testIni()
            ElseIf parametro.Equals("200") Then
                fExportPCLAP.testIni()
            End If
            
        End If

        ' The base call must always run so that all other messages keep their normal handling.
        MyBase.WndProc(m)

    End Sub

    Private Sub CargartodaLaListaDePilotosToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CargartodaLaListaDePilotosToolStripMenuItem.Click
        Try
            Dim index As Integer = lbKedadas.SelectedIndex
            If (index < 0) Then Throw New Exception("Todavía no hay kedadas.")
            ' Refuses to load drivers into a meet-up that already has some.
            If (competición.dias(index).corredores.Count > 0) Then Throw New Exception("Ya has introducido corredores.")

            ' Only meet-ups after the first have a previous one to pass on.
            If (index > 0) Then
                cargarTodosLosPilotosDeLaLista(competición.dias(index), competición.dias(index - 1))
                
            Else
                cargarTodosLosPilotosDeLaLista(competición.dias(index), Nothing)
                
            End If
            actualizaDatosKedada(competición.dias(index))
            
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub cargarTodosLosPilotosDeLaLista(kedadaDestino As Kedada, Optional ByVal kedadaAnterior As Kedada = Nothing)
        Dim lista As New List(Of String)

        ' Every combo item must be a String, or the loop cast fails.
        For Each piloto As String In cbPiloto.Items
            lista.Add(piloto)
        Next

        kedadaDestino.cargarTodosLosPilotosDeLaLista(lista, kedadaAnterior)

    End Sub

#End Region

End Class
