' Replays a slot-car race in a grid with one row per driver, kept in race order, from a DataTable
' of per-lap records. A timer moves a replay clock forward by a chosen step on each tick. cadaVez
' applies each record whose DriverRaceTime falls before the next tick: it moves the driver's grid
' row to the reported position and sets an icon for finish, empty fuel, pit stops or stop-and-go
' penalties. After each batch it stores a snapshot of the whole grid keyed by the clock, and those
' snapshots serve both the time bar and any tick that lands at or before already computed time.
' setDatosCarrera must run before Play, records are read in table order, and the last row is taken
' as the latest race time.
Imports clCarreraSlot
Public Class RepPCLAP

    ''' <summary>
    ''' Seconds of pit time above which a stop with no penalty flag is shown by ponImagen as a
    ''' served stop-and-go.
    ''' </summary>
    Const duraciónSAG As Integer = 10
    Dim datos As DataTable
    Dim carpetaImágenes As String = Nothing
    ''' <summary>
    ''' Elapsed is raised on the form's thread (SynchronizingObject, set in New), as cadaVez
    ''' changes the grid cells directly; the Invoke helpers below then act at once.
    ''' </summary>
    Dim t As New System.Timers.Timer
    ''' <summary>
    ''' Rows of datos, walked in table order. cadaVez stops at the first row past the current
    ''' window, so rows must come in ascending DriverRaceTime.
    ''' </summary>
    Dim filas As DataRowCollection
    ''' <summary>
    ''' The record about to be applied. cadaVez keeps it equal to filas(fIndex), and Play sets it to
    ''' the first row when starting from zero.
    ''' </summary>
    Dim r As DataRow
    ''' <summary>
    ''' Index of the next record to apply. A value of 0 also tells bPlay_Click to rebuild the grid
    ''' before playing.
    ''' </summary>
    Dim fIndex As Integer = 0
    ''' <summary>
    ''' Replay clock in seconds. Steps are whole powers of two and scrolling sets whole seconds, so
    ''' it stays whole.
    ''' </summary>
    Dim tiempo As Double = 0.0
    ''' <summary>
    ''' Seconds added per tick. The x2 and /2 buttons keep it within 1..256.
    ''' </summary>
    Dim incrementoTiempo As Double = 4.0
    ''' <summary>
    ''' Set on closing so that a tick already running does not re-enable the timer.
    ''' </summary>
    Dim saliendo As Boolean = False
    ''' <summary>
    ''' One {back colour, fore colour} pair per lane, indexed by LaneID - 1, so lanes 1 to 19 have
    ''' colours.
    ''' </summary>
    Dim coloresCarriles As Generic.List(Of Object) = New Generic.List(Of Object)

    ''' <summary>
    ''' Snapshots stored as {time, copy of grid rows} and appended in increasing time. Index 0 is
    ''' the empty grid at time 0.
    ''' </summary>
    Dim pantallazos As Generic.List(Of Object)

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        t.SynchronizingObject = Me
        coloresCarriles.Add(New Color() {Color.Black, Color.White})
        coloresCarriles.Add(New Color() {Color.Red, Color.Black})
        coloresCarriles.Add(New Color() {Color.Orange, Color.Black})
        coloresCarriles.Add(New Color() {Color.Yellow, Color.Black})
        coloresCarriles.Add(New Color() {Color.LightGreen, Color.Black})
        coloresCarriles.Add(New Color() {Color.DarkGreen, Color.White})
        coloresCarriles.Add(New Color() {Color.Blue, Color.White})
        coloresCarriles.Add(New Color() {Color.LightBlue, Color.Black})
        coloresCarriles.Add(New Color() {Color.Gray, Color.Black})
        coloresCarriles.Add(New Color() {Color.Magenta, Color.White})
        coloresCarriles.Add(New Color() {Color.DarkRed, Color.White})
        coloresCarriles.Add(New Color() {Color.LimeGreen, Color.White})
        coloresCarriles.Add(New Color() {Color.DarkGray, Color.White})
        coloresCarriles.Add(New Color() {Color.DarkBlue, Color.White})
        coloresCarriles.Add(New Color() {Color.Wheat, Color.Black})
        coloresCarriles.Add(New Color() {Color.Green, Color.Black})
        coloresCarriles.Add(New Color() {Color.Aquamarine, Color.Black})
        coloresCarriles.Add(New Color() {Color.Cyan, Color.White})
        coloresCarriles.Add(New Color() {Color.DeepPink, Color.Black})


    End Sub

    ''' <summary>
    ''' Must be called before Play. It attaches cadaVez to the timer, builds the empty grid and
    ''' sizes the time bar.
    ''' </summary>
    Public Sub setDatosCarrera(ByVal d As DataTable)
        datos = d
        filas = datos.Rows
        AddHandler t.Elapsed, AddressOf cadaVez

        limpiarPantalla()
        ' The last row is taken as the latest race time; e.g. 312.6 rounds to 313, giving a
        ' maximum of 314.
        BarraTiempo.Maximum = Math.Round(filas(filas.Count - 1)("DriverRaceTime")) + 1

    End Sub

    ''' <summary>
    ''' Rebuilds the grid with one row per distinct DriverID, in first-seen order and numbered from
    ''' 1, then resets the snapshots and fIndex. The resulting row count is the number of positions
    ''' cadaVez can address.
    ''' </summary>
    Private Sub limpiarPantalla()
        dbgRep.Rows.Clear()
        pantallazos = New Generic.List(Of Object)



        For Each r As DataRow In datos.Rows
            Dim piloto As String = r("DriverID")
            Dim carril As Integer = r("LaneID")

            Dim i As Integer = 1
            Dim yaEsta As Boolean = False
            For Each fila As DataGridViewRow In dbgRep.Rows
                If fila.Cells("cPiloto").Value = piloto Then
                    yaEsta = True
                    Exit For
                Else
                    i += 1
                End If
            Next

            If Not yaEsta Then
                dbgRep.Rows.Add(dbgRep.Rows.Count + 1, My.Resources.negro, piloto, "0", "", "", "", "0", "100", carril)
                ' LaneID is 1-based, hence carril - 1.
                dbgRep.Rows(dbgRep.Rows.Count - 1).Cells("cCarril").Style.BackColor = coloresCarriles(carril - 1)(0)
                dbgRep.Rows(dbgRep.Rows.Count - 1).Cells("cCarril").Style.ForeColor = coloresCarriles(carril - 1)(1)
            End If
        Next

        ' Time-0 snapshot. buscaPantallazoAtras and the scroll handler read the last snapshot, so
        ' the list must not be empty.
        pantallazos.Add(New Object() {0, copiarFilasDeLaPantalla(dbgRep.Rows)})
        fIndex = 0
    End Sub

    ''' <summary>
    ''' Serialises each grid row as its cell values in column order, then four extras: the driver
    ''' cell's selection, the fast-lap fore colour, and the lane cell's back and fore colours.
    ''' ponerFilasEnLaPantalla reads exactly this layout.
    ''' </summary>
    Private Function copiarFilasDeLaPantalla(ByVal rows As DataGridViewRowCollection) As Generic.List(Of Object)

        Dim res As New Generic.List(Of Object)()

        For Each f As DataGridViewRow In rows

            Dim fila As New Generic.List(Of Object)()

            For Each celda As DataGridViewCell In f.Cells
                fila.Add(celda.Value)
            Next
            fila.Add(f.Cells("cPiloto").Selected)
            fila.Add(f.Cells("cVr").Style.ForeColor)
            fila.Add(f.Cells("cCarril").Style.BackColor)
            fila.Add(f.Cells("cCarril").Style.ForeColor)

            res.Add(fila)
        Next

        Return res

    End Function

    ''' <summary>
    ''' Writes a snapshot back by index, so the grid must have the same rows and columns as when it
    ''' was copied. After the cell loop, j equals the cell count, so the four extras sit at j..j+3.
    ''' </summary>
    Private Sub ponerFilasEnLaPantalla(ByVal filas As Generic.List(Of Object))

        Dim i As Integer = 0
        For Each f As DataGridViewRow In dbgRep.Rows
            Dim j As Integer = 0
            For Each celda As DataGridViewCell In f.Cells
                celda.Value = filas(i)(j)
                j += 1
            Next

            SetSelected(f.Cells("cPiloto"), filas(i)(j))
            f.Cells("cVr").Style.ForeColor = filas(i)(j + 1)
            f.Cells("cCarril").Style.BackColor = filas(i)(j + 2)
            f.Cells("cCarril").Style.ForeColor = filas(i)(j + 3)

            i += 1
        Next

    End Sub

    ''' <summary>
    ''' Formats seconds as h:mm:ss and adds milliseconds only when a fraction remains. E.g. 3725.25
    ''' gives mil 250, 1 hour, 2 minutes and 5 seconds, so "1:02:05.250"; 3725 gives "1:02:05".
    ''' </summary>
    Private Function transformarSegundos(ByVal totalSegundos As Double)

        Dim mil As Integer = (totalSegundos - Math.Truncate(totalSegundos)) * 1000
        totalSegundos = Math.Truncate(totalSegundos)

        Dim horas As Integer = Math.Floor(totalSegundos / 3600)
        Dim minutos As Integer = Math.Floor((totalSegundos - (horas * 3600)) / 60)
        Dim segundos As Integer = totalSegundos - ((horas * 3600) + (minutos * 60))

        Return Trim(horas) & ":" & Format(minutos, "00") & ":" & Format(segundos, "00") & IIf(mil > 0, "." & Format(mil, "000"), "")
    End Function


    Public Delegate Sub SetTiempoCallback(ByVal [text] As String)
    Private Sub SetTiempo(ByVal textiempo As String)
        Try
            If Me.lTiempo.InvokeRequired Then
                Dim d As New SetTiempoCallback(AddressOf SetTiempo)

                Me.Invoke(d, New Object() {textiempo})
            Else
                Me.lTiempo.Text = textiempo

            End If
        Catch ex As Exception
            'se sale por haber cerrado la ventana
        End Try
    End Sub
    ''' <summary>
    ''' The string is converted to an Integer for Value. A value outside the bar's range throws, the
    ''' catch swallows it, and the bar stays where it was.
    ''' </summary>
    Private Sub SetBarraTiempo(ByVal textiempo As String)
        Try
            If Me.BarraTiempo.InvokeRequired Then
                Dim d As New SetTiempoCallback(AddressOf SetBarraTiempo)

                Me.Invoke(d, New Object() {textiempo})
            Else
                Me.BarraTiempo.Value = textiempo

            End If
        Catch ex As Exception
            'se sale por haber cerrado la ventana
        End Try
    End Sub
    ''' <summary>
    ''' One tick: it advances the clock and either redisplays a stored snapshot or applies the next
    ''' batch of records and stores a new snapshot, then decides whether to keep running.
    ''' </summary>
    Private Sub cadaVez()

        Try
            ' Disabled while the tick runs and re-enabled only at the end, so the next interval
            ' counts from the end of this tick.
            t.Enabled = False
            tiempo += Me.incrementoTiempo

            SetTiempo(transformarSegundos(tiempo))
            SetBarraTiempo(tiempo)

            ' At or before computed time, the stored grid is shown and no record is applied.
            ' fIndex is unchanged, so no record is applied twice.
            Dim pantallazo As Object = buscaPantallazoAtras(tiempo)
            If pantallazo IsNot Nothing Then

                ponerFilasEnLaPantalla(pantallazo(1))

            Else

                Dim tiempoVuelta As Double = r("DriverRaceTime")

                ' Applies each record before the next tick's time; e.g. tiempo 8 with step 4 takes
                ' records with DriverRaceTime below 12.
                While fIndex < filas.Count And tiempoVuelta < tiempo + Me.incrementoTiempo

                    Dim posicion As Integer = r("Position")
                    Dim piloto As String = r("DriverID")
                    Dim vuelta As Integer = r("Lap")
                    Dim tiempoLap As Double = r("LapTime")
                    Dim fuelLeft As Double = r("FuelLeft")
                    Dim carril As Integer = r("LaneID")
                    Dim nParada As Integer = r("PitStopNo")
                    ' Average lap taken from cumulative race time; e.g. 62.5 s at lap 5 gives
                    ' 12.5.
                    Dim prom As Double = tiempoVuelta / vuelta
                    Dim tiParada As Double = r("PitStopTime")
                    Dim SAG As Integer
                    ' A DBNull and a missing StopAndGo column both count as 0.
                    Try
                        If IsDBNull(r("StopAndGo")) Then
                            SAG = 0
                        Else
                            SAG = r("StopAndGo")
                        End If
                    Catch ex As Exception
                        SAG = 0
                    End Try

                    ' 1-based grid row holding the driver. It ends at Count + 1 when the driver is
                    ' not found.
                    Dim fila As Integer = 1
                    For Each f As DataGridViewRow In dbgRep.Rows
                        If f.Cells("cPiloto").Value = piloto Then
                            Exit For
                        Else
                            fila += 1
                        End If
                    Next

                    If fila > dbgRep.Rows.Count Then
                        Throw New Exception("Los datos de la carrera están mal. ¡No encuentro a " & piloto & " y está corriendo!")
                    End If

                    ' These previous values must be read before the row shift below overwrites the
                    ' driver's old row. An empty fast-lap cell becomes 9999.99, so a first lap
                    ' under that time sets it.
                    Dim vrapida As Double = IIf(dbgRep.Rows(fila - 1).Cells("cVR").Value = "", 9999.99, dbgRep.Rows(fila - 1).Cells("cVR").Value)
                    Dim combustible As Double = dbgRep.Rows(fila - 1).Cells("cCombustible").Value
                    Dim paradas As Integer = dbgRep.Rows(fila - 1).Cells("cParadas").Value
                    Dim tiempoParada As Double = dbgRep.Rows(fila - 1).Cells("cPitStopTime").Value
                    Dim vueltasConSAGSinEntrar As Integer

                    ' SAG 1 starts a five-lap countdown, and each SAG 2 record lowers the driver's
                    ' previous count by one. Any other value clears it.
                    If SAG = 2 Then
                        vueltasConSAGSinEntrar = dbgRep.Rows(fila - 1).Cells("cVueltasConSAGSinEntrar").Value - 1
                    ElseIf SAG = 1 Then
                        vueltasConSAGSinEntrar = 5
                    Else
                        vueltasConSAGSinEntrar = 0
                    End If
                    ' Kept so the user's selection follows the driver to the new row.
                    Dim piloto_seleccionado As Boolean = dbgRep.Rows(fila - 1).Cells("cPiloto").Selected

                    ' Moving up: rows at indexes posicion-1 .. fila-2 shift down by one, bottom
                    ' first, so nothing is overwritten before it is copied. E.g. fila 5 and
                    ' posicion 2 copy index 3→4, 2→3 and 1→2, which frees index 1. Cell 0, the
                    ' position number, is never copied, so the numbers stay with their rows.
                    If fila > posicion Then
                        For FF As Integer = fila - 1 To posicion Step -1
                            For j As Integer = 1 To 11

                                dbgRep.Rows(FF).Cells(j).Value = dbgRep.Rows(FF - 1).Cells(j).Value
                            Next


                            dbgRep.Rows(FF).Cells("cVr").Style.ForeColor = dbgRep.Rows(FF - 1).Cells("cVR").Style.ForeColor
                            dbgRep.Rows(FF).Cells("cCarril").Style.ForeColor = dbgRep.Rows(FF - 1).Cells("cCarril").Style.ForeColor
                            dbgRep.Rows(FF).Cells("cCarril").Style.BackColor = dbgRep.Rows(FF - 1).Cells("cCarril").Style.BackColor
                            SetSelected(dbgRep.Rows(FF).Cells("cPiloto"), dbgRep.Rows(FF - 1).Cells("cPiloto").Selected)
                        Next

                    ElseIf fila <> posicion Then
                        ' Moving down: rows at indexes fila .. posicion-1 shift up by one, top
                        ' first; e.g. fila 2 and posicion 4 copy index 2→1 and 3→2, which frees
                        ' index 3.
                        For FF As Integer = fila - 1 To posicion - 2

                            For j As Integer = 1 To 11

                                dbgRep.Rows(FF).Cells(j).Value = dbgRep.Rows(FF + 1).Cells(j).Value
                            Next
                            dbgRep.Rows(FF).Cells("cVR").Style.ForeColor = dbgRep.Rows(FF + 1).Cells("cVR").Style.ForeColor
                            dbgRep.Rows(FF).Cells("cCarril").Style.ForeColor = dbgRep.Rows(FF + 1).Cells("cCarril").Style.ForeColor
                            dbgRep.Rows(FF).Cells("cCarril").Style.BackColor = dbgRep.Rows(FF + 1).Cells("cCarril").Style.BackColor
                            SetSelected(dbgRep.Rows(FF).Cells("cPiloto"), dbgRep.Rows(FF + 1).Cells("cPiloto").Selected)
                        Next
                    End If

                    Dim nuevaVueltaRápida As Boolean
                    ' Compared with the driver's best lap so far. A new best is shown in pink,
                    ' otherwise in red.
                    If tiempoLap < vrapida Then
                        vrapida = tiempoLap
                        nuevaVueltaRápida = True
                    Else
                        nuevaVueltaRápida = False
                    End If


                    dbgRep.Rows(posicion - 1).Cells("cPosicion").Value = posicion

                    ' Must run before fIndex advances, because noHayMasRegistros searches the
                    ' records after fIndex. The pit-time argument is the rise in PitStopTime since
                    ' the driver's previous record.
                    ponImagen(posicion, piloto, fuelLeft, combustible, nParada, paradas, tiParada - tiempoParada, SAG, vueltasConSAGSinEntrar)

                    SetSelected(dbgRep.Rows(posicion - 1).Cells("cPiloto"), piloto_seleccionado)
                    dbgRep.Rows(posicion - 1).Cells("cPiloto").Value = piloto
                    dbgRep.Rows(posicion - 1).Cells("cVuelta").Value = vuelta
                    dbgRep.Rows(posicion - 1).Cells("cTiempoVuelta").Value = Format(tiempoLap, "00.00")
                    dbgRep.Rows(posicion - 1).Cells("cVR").Value = Format(vrapida, "00.00")
                    If nuevaVueltaRápida Then
                        dbgRep.Rows(posicion - 1).Cells("cVR").Style.ForeColor = Color.Pink
                    Else
                        dbgRep.Rows(posicion - 1).Cells("cVR").Style.ForeColor = Color.Red
                    End If


                    dbgRep.Rows(posicion - 1).Cells("cPromedio").Value = Format(prom, "00.000")


                    dbgRep.Rows(posicion - 1).Cells("cParadas").Value = nParada

                    dbgRep.Rows(posicion - 1).Cells("cCombustible").Value = Format(fuelLeft, "00.0")
                    dbgRep.Rows(posicion - 1).Cells("cCarril").Value = carril

                    dbgRep.Rows(posicion - 1).Cells("cCarril").Style.BackColor = coloresCarriles(carril - 1)(0)
                    dbgRep.Rows(posicion - 1).Cells("cCarril").Style.ForeColor = coloresCarriles(carril - 1)(1)

                    dbgRep.Rows(posicion - 1).Cells("cPitStopTime").Value = tiParada
                    dbgRep.Rows(posicion - 1).Cells("cVueltasConSAGSinEntrar").Value = vueltasConSAGSinEntrar

                    ' r is only moved while records remain, so once the race is used up it keeps
                    ' the last record.
                    fIndex += 1
                    If fIndex >= filas.Count Then
                        'me he terminado la carrera
                        Exit While
                    Else
                        r = filas(fIndex)
                        tiempoVuelta = r("DriverRaceTime")
                    End If
                End While

                'guardo el pantallazo
                pantallazos.Add(New Object() {tiempo, copiarFilasDeLaPantalla(dbgRep.Rows)})
            End If

            ' Stops once every record has been applied and the next tick would fall more than one
            ' step past the newest snapshot.
            If fIndex >= filas.Count And buscaPantallazoAtras(tiempo + Me.incrementoTiempo) Is Nothing Then
                t.Enabled = False
                Exit Sub
            End If

            ' Re-arms only while the button shows pause and the form is not closing.
            If bPlay.Text = "||" And Not saliendo Then
                t.Enabled = True
            End If


        Catch ex As Exception
            ' Any failure here, such as a driver missing from the grid or a position beyond the
            ' last grid row, stops play and sets fIndex to 0, so the next Play rebuilds from the
            ' start.
            fIndex = 0
            t.Enabled = False
            SetPlay(">")
            MessageBox.Show(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Sets the driver's icon. The checks run in order and a later match replaces an earlier one:
    ''' finish flag, empty fuel, pit stop, stop-and-go (a countdown image for counts 4..0 when SAG
    ''' is 2), then served stop-and-go. With no match the plain black image is set.
    ''' </summary>
    Private Sub ponImagen( _
        ByVal pos As Integer, _
        ByVal piloto As String, _
        ByVal gasolina As Double, _
        ByVal gasolinaAntes As Double, _
        ByVal paradas As Integer, _
        ByVal paradasAntes As Integer, _
        ByVal duraciónParada As Double, _
        ByVal SAG As Integer, _
        ByVal vueltasConSAGSinEntrar As Integer)

        Dim celdaimagen As DataGridViewCell = dbgRep.Rows(pos - 1).Cells("cImagen")
        Dim KO As Boolean = False

        If noHayMasRegistros(piloto) Then
            celdaimagen.Value = My.Resources.end_flag.GetThumbnailImage(celdaimagen.Size.Width, celdaimagen.Size.Height, Nothing, IntPtr.Zero)
            KO = True
        End If

        If gasolina = 0.0 Then
            celdaimagen.Value = My.Resources.fuelempty.GetThumbnailImage(celdaimagen.Size.Width, celdaimagen.Size.Height, Nothing, IntPtr.Zero)
            KO = True
        End If

        If paradas > paradasAntes Then
            celdaimagen.Value = My.Resources.pitstop.GetThumbnailImage(celdaimagen.Size.Width, celdaimagen.Size.Height, Nothing, IntPtr.Zero)
            KO = True
        End If

        If SAG = 1 Then
            celdaimagen.Value = My.Resources.StopandGo.GetThumbnailImage(celdaimagen.Size.Width, celdaimagen.Size.Height, Nothing, IntPtr.Zero)
            KO = True
        ElseIf SAG = 2 Then

            If vueltasConSAGSinEntrar = 4 Then
                celdaimagen.Value = My.Resources.stopandgo3.GetThumbnailImage(celdaimagen.Size.Width, celdaimagen.Size.Height, Nothing, IntPtr.Zero)
            ElseIf vueltasConSAGSinEntrar = 3 Then
                celdaimagen.Value = My.Resources.stopandgo2.GetThumbnailImage(celdaimagen.Size.Width, celdaimagen.Size.Height, Nothing, IntPtr.Zero)
            ElseIf vueltasConSAGSinEntrar = 2 Then
                celdaimagen.Value = My.Resources.stopandgo1.GetThumbnailImage(celdaimagen.Size.Width, celdaimagen.Size.Height, Nothing, IntPtr.Zero)
            ElseIf vueltasConSAGSinEntrar = 1 Then
                celdaimagen.Value = My.Resources.stopandgo0.GetThumbnailImage(celdaimagen.Size.Width, celdaimagen.Size.Height, Nothing, IntPtr.Zero)
            ElseIf vueltasConSAGSinEntrar = 0 Then
                celdaimagen.Value = My.Resources.stopandgofailed.GetThumbnailImage(celdaimagen.Size.Width, celdaimagen.Size.Height, Nothing, IntPtr.Zero)
            End If
            KO = True
        ElseIf SAG = 3 Then

        End If

        ' Served penalty: no flag, fuel went down, the stop count rose and the stop lasted more
        ' than duraciónSAG; e.g. PitStopTime 35.0 after 22.5 gives 12.5 > 10.
        If SAG = 0 And gasolina < gasolinaAntes And paradas > paradasAntes And duraciónParada > duraciónSAG Then
            celdaimagen.Value = My.Resources.stopandgoEnd.GetThumbnailImage(celdaimagen.Size.Width, celdaimagen.Size.Height, Nothing, IntPtr.Zero)
            KO = True
        End If

        If Not KO Then
            celdaimagen.Value = My.Resources.negro
        End If

    End Sub


    ''' <summary>
    ''' True when DriverID appears in no record after fIndex, that is, the current record is the
    ''' driver's last. Each call scans the remaining records.
    ''' </summary>
    Private Function noHayMasRegistros(ByVal piloto As String) As Boolean
        For i As Integer = fIndex + 1 To filas.Count - 1
            If filas(i)("DriverID") = piloto Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Delegate Sub SetPlayCallback(ByVal [text] As String)
    Private Sub SetPlay(ByVal texto As String)
        Try
            If Me.bPlay.InvokeRequired Then
                Dim d As New SetPlayCallback(AddressOf SetPlay)

                Me.Invoke(d, New Object() {texto})
            Else
                Me.bPlay.Text = texto

            End If
        Catch ex As Exception
            'se sale por haber cerrado la ventana
        End Try
    End Sub

    Public Delegate Sub SetSelectedCallback(ByVal celda As DataGridViewCell, ByVal selected As String)
    ''' <summary>
    ''' selected travels as a String, with True and False converted both ways. The thread check uses
    ''' bPlay, which lives on the form's thread.
    ''' </summary>
    Private Sub SetSelected(ByVal celda As DataGridViewCell, ByVal selected As String)
        Try
            If Me.bPlay.InvokeRequired Then
                Dim d As New SetSelectedCallback(AddressOf SetSelected)

                Me.Invoke(d, New Object() {celda, selected})
            Else
                celda.Selected = selected

            End If
        Catch ex As Exception
            'se sale por haber cerrado la ventana
        End Try
    End Sub


    Private Sub bSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSalir.Click
        ' The timer is stopped and released before the form closes.
        t.Enabled = False
        t.Close()
        Me.Close()
    End Sub

    Private Sub bpor2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bpor2.Click
        ' Doubling cycles 1, 2, ..., 256 and then wraps back to 1.
        Me.incrementoTiempo = IIf(Me.incrementoTiempo = 256, 1, Me.incrementoTiempo * 2)
        Me.lIncremento.Text = "x" & Me.incrementoTiempo
    End Sub

    Private Sub bentre2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bentre2.Click
        ' Halving mirrors it, with 1 wrapping to 256.
        Me.incrementoTiempo = IIf(Me.incrementoTiempo = 1, 256, Me.incrementoTiempo / 2)
        Me.lIncremento.Text = "x" & Me.incrementoTiempo

    End Sub

    Private Sub bPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPlay.Click

        Try

            ' The button text is the play state: ">" means stopped or paused and "||" means
            ' playing.
            If bPlay.Text = ">" Then
                bPlay.Text = "||"
                ' fIndex 0 means a fresh start or a reset after an error, so the grid is rebuilt
                ' and the clock rewound. Otherwise play resumes from the current record and clock.
                If Me.fIndex = 0 Then
                    limpiarPantalla()
                    t.Interval = tbIntervalo.Text
                    fIndex = 0
                    r = filas(fIndex)
                    tiempo = 0.0
                    t.Enabled = True
                Else
                    t.Enabled = True

                End If
            Else
                ' Pauses only while records or stored snapshots remain ahead.
                If fIndex < filas.Count Or buscaPantallazoAtras(tiempo + incrementoTiempo) IsNot Nothing Then

                    bPlay.Text = ">"
                    t.Enabled = False
                End If
            End If

        Catch ex As Exception
            ' An interval the timer refuses (non-numeric or 0) leaves it stopped, so the button
            ' goes back to play and says why.
            bPlay.Text = ">"
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts 1..1000 ms. Non-numeric text throws on conversion and is ignored, leaving the
    ''' interval as it was.
    ''' </summary>
    Private Sub tbIntervalo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbIntervalo.TextChanged
        Dim i As Integer = 50
        Try
            i = tbIntervalo.Text
            If i >= 1 And i <= 1000 Then
                t.Interval = i
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RepPCLAP_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        saliendo = True
        If t.Enabled Then t.Enabled = False
    End Sub

    ''' <summary>
    ''' Pauses playback, then shows the snapshot for the bar's second. Positions past the newest
    ''' snapshot are ignored, because records are only applied going forward.
    ''' </summary>
    Private Sub BarraTiempo_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles BarraTiempo.Scroll
        If bPlay.Text = "||" Then
            bPlay_Click(Me, Nothing)
        End If

        Dim valor As Integer = BarraTiempo.Value
        Dim tiempoÚltimoPantallazo As Integer = pantallazos(pantallazos.Count - 1)(0)

        If valor > tiempoÚltimoPantallazo Then
            Exit Sub
        End If

        cambiarLaPantallaPorScroll(valor)
    End Sub

    Private Sub cambiarLaPantallaPorScroll(ByVal segundo As Integer)
        ' tiempo moves with the bar, so resuming play continues from here. Ticks replay snapshots
        ' until they pass the newest one, then apply records from fIndex, which scrolling never
        ' changes.
        tiempo = segundo
        SetTiempo(transformarSegundos(segundo))

        Dim pantallazo As Object = buscaPantallazo(segundo)
        If pantallazo IsNot Nothing Then
            ponerFilasEnLaPantalla(pantallazo(1))
        End If
    End Sub

    ''' <summary>
    ''' Returns the newest snapshot at or before tiempo, or Nothing once tiempo is more than one
    ''' step past the newest snapshot. E.g. with snapshots at 0 and 8 and step 4, 12 gives snapshot
    ''' 8 and 13 gives Nothing. The Integer parameter rounds a Double argument.
    ''' </summary>
    Private Function buscaPantallazoAtras(ByVal tiempo As Integer)
        If tiempo > pantallazos(pantallazos.Count - 1)(0) + Me.incrementoTiempo Then
            Return Nothing
        End If

        For i As Integer = pantallazos.Count - 1 To 0 Step -1
            Dim pantallazo As Object = pantallazos(i)
            If pantallazo(0) <= tiempo Then

                Return pantallazos(i)

            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the oldest snapshot no earlier than one step before tiempo. E.g. with snapshots at
    ''' 0, 8 and 16 and step 4, 10 gives threshold 6 and snapshot 8, while 3 gives snapshot 0.
    ''' </summary>
    Private Function buscaPantallazo(ByVal tiempo As Integer)
        For Each pantallazo As Object In pantallazos
            If pantallazo(0) >= tiempo - Me.incrementoTiempo Then
                Return pantallazo
            End If
        Next

        Return Nothing
    End Function
End Class
