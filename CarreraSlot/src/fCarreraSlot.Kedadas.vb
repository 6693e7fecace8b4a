Partial Public Class fCarreraSlot
    Inherits System.Windows.Forms.Form

#Region "Crear el menú de Notas"
#End Region

#Region "Crear y gestionar el menu select de Kedadas."
    Private Sub borrarKedada()
        Try
            Dim indKedada As Integer = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            ' The day is named in the question because the context menu does not move the list
            ' selection to the row under the mouse.
            If MessageBox.Show("¿Borrar la kedada " & CStr(competición.dias(indKedada).nKedada) & " del " & CStr(competición.dias(indKedada).fecha) & "?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                competición.dias.RemoveAt(indKedada)
                actualizarDatosPantalla()
                ' With no day left the refresh empties the grids but not these labels.
                If competición.dias.Count = 0 Then
                    lNombreKedada.Text = ""
                    lPilotos.Text = ""
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Annulling is a toggle; the captions of both menu items and the red label follow anulada in
    ''' actualizaDatosKedada.
    ''' </summary>
    Private Sub anularKedada()
        Try
            Dim indKedada As Integer = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            competición.dias(indKedada).anulada = Not competición.dias(indKedada).anulada
            actualizaDatosKedada(competición.dias(indKedada))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub lbKedadas_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lbKedadas.KeyUp
        If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Then
            borrarKedada()
        End If
    End Sub

    ''' <summary>
    ''' A whole number typed in the box becomes the number of the selected day. Anything else,
    ''' including the box being cleared by a refresh, is ignored.
    ''' </summary>
    Private Sub tbKedada_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbKedada.TextChanged
        Dim n As Integer
        Dim indKedada As Integer = lbKedadas.SelectedIndex

        If indKedada >= 0 And Integer.TryParse(tbKedada.Text, n) Then
            competición.dias(indKedada).nKedada = n
        End If
    End Sub
#End Region


#Region "Crear las tablas de Pilotos con Coche de cada kedada"
    ''' <summary>
    ''' Adds the driver in cbPiloto with the car in cbCoche ("." when empty) to the selected day. "RAYO,8" gives the
    ''' driver RAYO with dorsal 8. The button is the form's AcceptButton, so Enter does the same.
    ''' </summary>
    Private Sub bAñadirCorreCon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bAñadirCorreCon.Click
        Try
            Dim indKedada As Integer = lbKedadas.SelectedIndex
            Dim piloto As String = cbPiloto.Text.Trim()
            Dim dorsal As Integer = 0
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            If competición.dias(indKedada).poles.Count > 0 Then Throw New Exception("Ya se han preparado las poles.")
            If competición.dias(indKedada).semis.Count > 0 Then Throw New Exception("Ya se han preparado las semifinales.")
            If piloto = "" Then Throw New Exception("Escribe el nombre del piloto.")
            If piloto.IndexOf(",") >= 0 Then
                dorsal = CInt(piloto.Substring(piloto.IndexOf(",") + 1))
                piloto = piloto.Substring(0, piloto.IndexOf(","))
            End If
            competición.dias(indKedada).añadirCorreCon(piloto, IIf(cbCoche.Text.Trim() = "", ".", cbCoche.Text), dorsal)
            actualizaDatosKedada(competición.dias(indKedada))
            cbPiloto.Text = ""
            cbPiloto.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The Del key on a selected row, while the list can still be edited, removes the driver from
    ''' the day and the grid is rebuilt from it, so grid rows and corredores keep the same indexes.
    ''' The deletion is done here rather than in UserDeletingRow, which Mono's grid never raises.
    ''' </summary>
    Private Sub gCorreCon_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles gCorreCon.KeyDown
        If e.KeyCode = Keys.Delete And gCorreCon.AllowUserToDeleteRows And gCorreCon.SelectedRows.Count > 0 Then
            Try
                Dim indKedada As Integer = lbKedadas.SelectedIndex
                competición.dias(indKedada).corredores.RemoveAt(gCorreCon.SelectedRows(0).Index)
                e.Handled = True
                actualizaDatosKedada(competición.dias(indKedada))
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub
#End Region

End Class
