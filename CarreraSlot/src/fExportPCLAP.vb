' Exports the drivers of a Carrera heat to a tab-separated file and then brings the lap counter
' window to the front. The constructor lists each driver not named NOPILOTO in lbPiloto and puts
' one lane per such driver in tbCarril. It then removes the NOPILOTO details from manga.detalles,
' so the lanes and the remaining details line up by index. bExportar_Click relies on that match
' when it pairs them.
Imports clCarreraSlot.logica

Public Class fExportPCLAP

    Private manga As Carrera
    Private ruta As String
    Private combinaciónPulsada As String

    Public Sub New(ByVal rutaArchivo As String, _
                   ByVal c As Carrera, _
                   Optional ByVal combinaciónPulsada As String = "")

        Dim i As Integer
        Dim dorsalesUsados As New List(Of String)
        Dim d As Detalle

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        ruta = rutaArchivo
        manga = c
        Me.combinaciónPulsada = combinaciónPulsada
        i = 1
        lbPiloto.Items.Clear()
        tbCarril.Text = ""
        bExportar.Text = ""
        For Each d In manga.detalles
            If d.corredor.piloto.CompareTo("NOPILOTO") <> 0 Then
                lbPiloto.Items.Add(d.corredor.piloto)
                If d.corredor.dorsal <> 0 Then
                    ' A repeated dorsal disables export and shows the dorsal on the button:
                    ' dorsales 3, 5, 3 leave it disabled and reading "3 ".
                    If dorsalesUsados.Contains(d.corredor.dorsal) Then
                        bExportar.Enabled = False
                        bExportar.Text &= d.corredor.dorsal & " "
                    End If
                    Me.tbCarril.Text &= d.corredor.dorsal.ToString() & vbCrLf
                    dorsalesUsados.Add(d.corredor.dorsal)
                Else
                    ' i counts NOPILOTO details too, so a driver with no dorsal gets its original
                    ' 1-based position: for details NOPILOTO, A, the lane for A is 2.
                    Me.tbCarril.Text &= i.ToString() & vbCrLf
                End If
            End If
            i += 1
        Next

        ' Walking backwards keeps the lower indexes valid while items are removed.
        For i = manga.detalles.Count - 1 To 0 Step -1
            If manga.detalles(i).corredor.piloto.CompareTo("NOPILOTO") = 0 Then
                manga.detalles.RemoveAt(i)
            End If
        Next

        ' Enabled is still true here only if no dorsal repeated.
        If bExportar.Enabled Then
            bExportar.Text = "Exportar"
        End If
    End Sub

    Private Sub bExportar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bExportar.Click
        Dim sw As System.IO.StreamWriter = Nothing
        Dim i, hWnd As Integer
        Dim dato As String
        Dim d As Detalle
        Dim pares As New List(Of Object)
        Dim paresOrdenados As IEnumerable(Of Object)
        Dim carriles() As String

        ' Lanes are read when the button is clicked, one line per remaining detail in the same
        ' order.
        carriles = Me.tbCarril.Lines

        Try
            i = 0
            For Each d In manga.detalles
                ' A non-numeric or missing line throws and is caught before the file is opened.
                pares.Add({d, Convert.ToInt32(carriles(i))})
                i += 1
            Next
            ' Rows come out by ascending lane, not by list order.
            paresOrdenados = From p In pares Order By p(1)

            sw = New System.IO.StreamWriter(ruta)

            ' Every row has segment 1, the lane, the driver, team "(none)", the car, endlap 0,
            ' fuel from gasolina and fuelmax 100.
            sw.WriteLine("Segment" & vbTab & "Piste" & vbTab & "Pilote" & vbTab & "Team" & vbTab & "car" & vbTab & "endlap" & vbTab & "fuel" & vbTab & "fuelmax")
            For Each x In paresOrdenados
                d = x(0)
                i = x(1)
                dato = "1" & vbTab
                dato &= CStr(i) & vbTab
                dato &= d.corredor.piloto & vbTab
                dato &= "(none)" & vbTab
                dato &= d.corredor.coche & vbTab
                dato &= "0" & vbTab
                dato &= d.gasolina.ToString() & vbTab & "100"
                sw.WriteLine(dato)
            Next
        Catch ex As Exception
            MessageBox.Show("Problemas al escribir el archivo: " & ex.Message)
        Finally
            If Not sw Is Nothing Then
                sw.Close()
            End If
        End Try
        ' Runs even when writing failed, and raises the window only if a positive handle comes
        ' back.
        hWnd = CType(LlamadasAPI32.GetWindowHandle("Pc Lap Counter -"), Integer)
        If hWnd > 0 Then
            LlamadasAPI32.SetForegroundWindow(hWnd)
        End If
    End Sub

    Public Shared Sub testIni()


    End Sub

End Class
