Imports System.Data.OleDb
Partial Public Class fAnalizadorDeCarreras
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists the laps of the current race in dbgVueltas, limited to the drivers picked in
    ''' dbgDetalles, in race-time order.
    ''' </summary>
    Private Sub bTodo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bTodo.Click
        Dim cmd As New OleDbCommand
        Dim adapter As New OleDbDataAdapter
        Dim raceID As Integer = 0
        Dim pilotoActual As String
        Dim guardarNombreDelFichero As Boolean
        Dim piloto As String
        Dim lsPilotos As New List(Of String)


        cmd.Connection = Me.conexión

        'Sólo para hacer un "volcado" (hay que hacer que se pueda llamar de otra forma).
        If (IsNothing(sender) And IsNothing(e)) Then
            ' Both arguments Nothing means the call came from code rather than the button, and
            ' only then is the XML file written at the end.
            guardarNombreDelFichero = True
        Else
            guardarNombreDelFichero = False
        End If

        ' The race to list comes from carreraActual; the same race feeds the mean and deviation
        ' used for the default threshold below.
        raceID = carreraActual()
        ' Zero means no threshold has been chosen yet, so the question is asked once per form. The
        ' default is the mean minus one standard deviation, rounded to 3 decimals: 8.4 and 0.6
        ' give 7.8. Cancelling, or text that is not a number, puts it back to zero, so a later
        ' click asks again.
        If Me.tiempoDemasiadoRápido = 0 Then
            CalculaLaMediaYLADesvEstDeUnaCarrera(raceID)
            Me.tiempoDemasiadoRápido = Math.Round(Me.media - Me.desvEst, 3)
            Dim tiempoDemasiadoRápidoMod As String = InputBox("¿Qué tiempo es demasiado rápido?", "Duda", Me.tiempoDemasiadoRápido)
            If Not IsNumeric(tiempoDemasiadoRápidoMod) Then
                Me.tiempoDemasiadoRápido = 0
                Exit Sub
            Else
                Me.tiempoDemasiadoRápido = CDbl(tiempoDemasiadoRápidoMod)
            End If
        End If


        ' Selected rows give the driver list; with a current row but no selection only that row's
        ' driver is used; with no current row every row of dbgDetalles contributes its driver.
        If dbgDetalles.CurrentRow IsNot Nothing Then
            pilotoActual = Me.dbgDetalles.CurrentRow.Cells("Piloto").Value
            If dbgDetalles.SelectedRows.Count > 0 Then
                For ii As Integer = 0 To Me.dbgDetalles.SelectedRows.Count - 1
                    lsPilotos.Add(Me.dbgDetalles.SelectedRows(ii).Cells("Piloto").Value)
                Next
            Else
                lsPilotos.Add(pilotoActual)
            End If
        Else
            For ii As Integer = 0 To Me.dbgDetalles.Rows.Count - 1
                lsPilotos.Add(Me.dbgDetalles.Rows(ii).Cells("Piloto").Value)
            Next
        End If


        ' Piloto is built as lane, " - ", then driver, e.g. lane 2 and driver D7 give "2 - D7", so
        ' it differs from the plain DriverID used by construyeSQL.
        cmd.CommandText = "SELECT DriverRaceTime As Tiempo, LaneID & ' - ' & DriverID As Piloto, Lap As Vuelta, LapTime, FuelUsed, FuelLeft, [Position] As Posición, PitStopNo FROM RaceHistoryLap "
        If lsPilotos.Count > 0 Then
            ' One "?" placeholder is added per driver; OleDb binds these by position, so the order
            ' of AddWithValue calls must match the order of the placeholders, and a Nothing driver
            ' is sent as an empty string.
            cmd.CommandText &= " WHERE RaceID = " & raceID & " AND DriverID IN ("
            For ii As Integer = 0 To lsPilotos.Count - 1
                piloto = lsPilotos(ii)
                If ii > 0 Then cmd.CommandText &= ", "
                cmd.CommandText &= "? "
                cmd.Parameters.AddWithValue("@piloto" & ii, If(piloto, ""))
            Next
            cmd.CommandText &= " ) "

        ElseIf Me.dbgDetalles.CurrentRow IsNot Nothing Then
            cmd.CommandText &= " WHERE RaceID = " & raceID & " AND DriverID = ? "
            cmd.Parameters.AddWithValue("@piloto", If(pilotoActual, ""))
        Else
            ' Reached when dbgDetalles has no rows, so the list is empty and only the race filter
            ' applies.
            cmd.CommandText &= " WHERE RaceID = " & raceID
        End If
        cmd.CommandText &= " ORDER BY DriverRaceTime ;"

        adapter.SelectCommand = cmd
        ' Rows are cleared first because Fill adds rows to an existing table, so stale laps from
        ' an earlier query would otherwise remain.
        If Not Me.ds.Tables("Todo") Is Nothing Then Me.ds.Tables("Todo").Rows.Clear()
        adapter.Fill(ds, "Todo")
        ' Unbinding and clearing the columns before rebinding lets the grid regenerate its columns
        ' from the new table's schema.
        Me.dbgVueltas.DataSource = Nothing
        Me.dbgVueltas.Rows.Clear()
        Me.dbgVueltas.Columns.Clear()
        For ii As Integer = 0 To Me.dbgVueltas.Columns.Count - 1
            Me.dbgVueltas.Columns.Remove(0)
        Next
        Me.dbgVueltas.DataSource = ds.Tables("Todo")
        Me.dbgVueltas.Refresh()


        If guardarNombreDelFichero Then
            ' The dump file is named after carreraAMostrar.nombre plus ".xml", and cambiarTags
            ' then rewrites that same file in place.
            Me.nombreArchivoSalvado = carreraAMostrar.nombre
            Me.ds.Tables("Todo").WriteXml(Me.nombreArchivoSalvado & ".xml")
            cambiarTags(Me.nombreArchivoSalvado & ".xml")
        End If


    End Sub

    ''' <summary>
    ''' Reads the written XML as text, renames the DataSet, table and column element names to a
    ''' rows/row/cell layout by plain text replacement, and saves it over the same file.
    ''' </summary>
    Private Sub cambiarTags(ByVal nombre As String)

        Dim cadena As String
        cadena = leerArchivo(nombre)
        cadena = Replace(cadena, "NewDataSet", "rows")
        cadena = Replace(cadena, "Todo", "row")
        cadena = Replace(cadena, "Tiempo", "cell")
        cadena = Replace(cadena, "Piloto", "cell")
        cadena = Replace(cadena, "Vuelta", "cell")
        cadena = Replace(cadena, "LapTime", "cell")
        cadena = Replace(cadena, "FuelUsed", "cell")
        cadena = Replace(cadena, "FuelLeft", "cell")
        cadena = Replace(cadena, "Posición", "cell")
        cadena = Replace(cadena, "PitStopNo", "cell")

        Me.salvarArchivo(nombre, cadena)
    End Sub

    ''' <summary>
    ''' Returns the file's text by reading it line by line and rejoining with vbNewLine, so
    ''' non-empty content always ends with a line break; any read failure is rethrown as a new
    ''' Exception carrying only the path.
    ''' </summary>
    Private Function leerArchivo(ByVal archivo As String) As String
        Dim cadena As String = ""

        Try
            Using fichero As New System.IO.StreamReader(archivo)
                Dim datosFichero As String = fichero.ReadLine
                While (Not datosFichero Is Nothing)
                    cadena &= datosFichero & vbNewLine
                    datosFichero = fichero.ReadLine
                End While
                fichero.Close()
                ' Leaving through Exit Try still runs the Using block's disposal before Return.
                Exit Try
            End Using

        Catch ex As Exception
            Throw New Exception("Problemas al leer el archivo: " & archivo)
        End Try


        Return cadena
    End Function

    ''' <summary>
    ''' Overwrites the file with the given text; any write failure is rethrown as a new Exception
    ''' naming the path.
    ''' </summary>
    Private Sub salvarArchivo(ByVal archivo As String, ByVal datos As String)
        Dim cadena As String = ""

        Try
            Using fichero As New System.IO.StreamWriter(archivo)
                fichero.Write(datos)
                fichero.Close()
                Exit Sub
            End Using

        Catch ex As Exception
            Throw New Exception("Problemas al escribir el archivo: " & archivo)
        End Try

    End Sub

    ''' <summary>
    ''' Only the LapTime column is styled: a value below tiempoDemasiadoRápido turns red, anything
    ''' else white, so while the threshold is still zero no positive lap time is marked.
    ''' </summary>
    Private Sub dbgVueltas_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dbgVueltas.CellFormatting
        If dbgVueltas.Columns(e.ColumnIndex).Name.Equals("LapTime") Then
            If e.Value < Me.tiempoDemasiadoRápido Then
                e.CellStyle.BackColor = Color.Red
            Else
                e.CellStyle.BackColor = Color.White
            End If
        End If

    End Sub


    ''' <summary>
    ''' Joins the listed races into one lap table, recomputes positions across them, and hands the
    ''' rows sorted by lap then driver to segundaParteGraficoPosiciones along with the pit-lane
    ''' choice.
    ''' </summary>
    Private Sub bJuntarCarrerasPosición_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bJuntarCarreras.Click
        Dim cmd As New OleDbCommand
        Dim adapter As New OleDbDataAdapter
        Dim raceID As Integer = 0
        Dim carreras As String
        Dim lsPilotos As New List(Of String)
        Dim guardarNombreDelFichero As Boolean
        Dim mostrarPitLane As Boolean
        Dim formu As fEditarListas


        cmd.Connection = Me.conexión

        ' The dialog starts from the list kept on the form, and its result replaces that list, so
        ' the next click starts from the last edit; Cancel stops without any query.
        formu = New fEditarListas(Me.lsCarreras)
        If Not formu.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Me.lsCarreras = formu.dameLaLista
        Else
            Exit Sub
        End If
        Dim lsCarreras As New List(Of String)
        ' The handler works on a local copy, so the rest of this run reads a fixed list.
        For Each carrera In Me.lsCarreras
            lsCarreras.Add(carrera)
        Next

        'Sólo para hacer un "volcado" (hay que hacer que se pueda llamar de otra forma).
        If (IsNothing(sender) And IsNothing(e)) Then
            guardarNombreDelFichero = True
        Else
            guardarNombreDelFichero = False
        End If

        raceID = 0
        carreras = ""
        lsPilotos = New List(Of String)

        ' An empty list stops before any query is built.
        If lsCarreras.Count < 1 Then Exit Sub

        mostrarPitLane = MessageBox.Show("¿Quieres ver las entradas al pitlane?", "Pitlane", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
        Dim totalTiempo As Integer = 0
        Dim carreraAJuntar As String = lsCarreras(0)

        cmd.CommandText = construyeSQL(totalTiempo, carreras, lsPilotos, carreraAJuntar)
        adapter.SelectCommand = cmd
        If Not Me.ds.Tables("Todo") Is Nothing Then Me.ds.Tables("Todo").Rows.Clear()
        adapter.Fill(ds, "Todo")

        ' Rewrites Posición for the first block and gives the driver names in order of first
        ' appearance.
        lsPilotos = juntarCarreras(ds.Tables("Todo"))

        ' lsCarreras holds the first block of race IDs, then pairs of time offset and race IDs,
        ' e.g. {"3,4", "600", "5"}. A last offset with no race block after it is ignored.
        Dim iCarrera As Integer = 1
        While lsCarreras.Count > iCarrera + 1
            ' Offsets accumulate as text converted to Integer: {"3,4", "600", "5", "300", "6"}
            ' loads race 5 at +600 and race 6 at +900; an offset that is not numeric raises a
            ' conversion error.
            totalTiempo += lsCarreras(iCarrera)
            carreraAJuntar = lsCarreras(iCarrera + 1)
            iCarrera += 2
            cmd.CommandText = construyeSQL(totalTiempo, carreras, lsPilotos, carreraAJuntar)
            ' Clearing the auxiliary table before each Fill keeps only the current block's rows
            ' for merging.
            If Not Me.ds.Tables("AuxiliarParaSumar") Is Nothing Then Me.ds.Tables("AuxiliarParaSumar").Rows.Clear()
            adapter.Fill(ds, "AuxiliarParaSumar")

            lsPilotos = sumarCarreras(ds.Tables("Todo"), ds.Tables("AuxiliarParaSumar"))
        End While

        ' Sorting by lap then driver gives the chart every driver's lap n before any lap n+1.
        Me.segundaParteGraficoPosiciones(ds.Tables("Todo").Select("", "Vuelta ASC, Piloto ASC"), lsPilotos, guardarNombreDelFichero, mostrarPitLane)
    End Sub

    ''' <summary>
    ''' Rebuilds each driver's last lap and pit-stop count from dtTodo, then appends every row of
    ''' dtAux to dtTodo with lap and pit-stop numbers continued from those values, e.g. a driver who
    ''' ended on lap 40 with 2 stops turns an auxiliary row of lap 3, stop 1 into lap 43, stop 3;
    ''' drivers absent from dtTodo get offsets of zero.
    ''' </summary>
    Private Function sumarCarreras(ByVal dtTodo As DataTable, ByVal dtAux As DataTable) As List(Of String)

        'Los pilotos no tienen por qué estar en la misma posición en la carrera.
        'Nos quedamos con una lista de las posiciones actuales para poder hacer pitLane en una... hay que modificar la funcionalidad para poder elegir entradar al PitLane. ModPil
        Dim lsPilotosVueltas As New List(Of Object)
        Dim piloto As String
        Dim vuelta As Integer
        Dim pos As Integer
        Dim pitStops As Integer


        For Each fila As DataRow In dtTodo.Rows
            piloto = fila("Piloto")
            vuelta = fila("Vuelta")
            pitStops = fila("PitStopNo")
            actualizaLista(lsPilotosVueltas, piloto, vuelta, pitStops)
            pos = posicionActual(lsPilotosVueltas, vuelta)
            fila("Posición") = pos
        Next


        'Creo una tabla auxiliar para acordarme de los datos de pilotos/vueltas/pitstops de la tabla auxiliar. Mantendré LsPilotosVueltas "sin modificar" (porque la tabla ya estará concorde).
        'Esta tabla auxiliar contendrá el nombre del piloto, la vuelta y los pitstops que se suman porque están incompletas.
        Dim lsAuxSuma As New List(Of Object)
        For Each fAux As Object In lsPilotosVueltas
            ' New arrays are needed because actualizaLista changes the stored arrays in place;
            ' sharing them would make the offset grow as each auxiliary row is added.
            Dim aux() As Object = {fAux(0), fAux(1), fAux(2)}
            lsAuxSuma.Add(aux)
        Next

        Dim filaAux As DataRow
        Dim filaTodo As DataRow
        For Each filaAux In dtAux.Rows
            filaTodo = dtTodo.NewRow
            ' Columns are copied by index, which relies on both tables coming from the same SELECT
            ' in construyeSQL and so having the same column order.
            For iCol As Integer = 0 To filaAux.ItemArray.Count - 1
                filaTodo(iCol) = filaAux(iCol)
            Next

            piloto = filaTodo("Piloto")
            vuelta = filaTodo("Vuelta") + vueltasDelPiloto(lsAuxSuma, piloto)
            filaTodo("Vuelta") = vuelta
            pitStops = filaTodo("PitStopNo") + pitStopsDelPiloto(lsAuxSuma, piloto)
            filaTodo("PitStopNo") = pitStops


            actualizaLista(lsPilotosVueltas, piloto, vuelta, pitStops)
            pos = posicionActual(lsPilotosVueltas, vuelta)
            filaTodo("Posición") = pos

            dtTodo.Rows.Add(filaTodo)
        Next

        ' Names come back in the order each driver first appeared across all merged rows.
        Return Me.nombresDePilotos(lsPilotosVueltas)
    End Function

    ''' <summary>
    ''' Extracts the driver name, the first element of each state array, keeping list order.
    ''' </summary>
    Private Function nombresDePilotos(ByVal lPV As List(Of Object)) As List(Of String)
        Dim LsPilotos As New List(Of String)

        For Each fila As Object In lPV
            LsPilotos.Add(fila(0))
        Next
        Return LsPilotos
    End Function

    ''' <summary>
    ''' Builds the lap query for a comma-separated list of race IDs, adding totalTiempo to
    ''' DriverRaceTime; each entry is trimmed and kept only if it parses as an Integer, so " 3, x,4"
    ''' yields "IN (3, 4)".
    ''' </summary>
    Private Function construyeSQL(ByVal totalTiempo As Integer, ByVal piloto As String, ByVal pilotos As List(Of String), ByVal carrerasAJuntar As String) As String
        Dim sql As String
        Dim idsCarreras As New List(Of String)
        For Each idCarrera As String In Split(carrerasAJuntar, ",")
            Dim valor As Integer
            If Integer.TryParse(Trim(idCarrera), valor) Then idsCarreras.Add(valor.ToString())
        Next
        sql = "SELECT DriverRaceTime+" & totalTiempo & " As Tiempo, DriverID As Piloto, Lap As Vuelta, LapTime, FuelUsed, FuelLeft, [Position] As Posición, PitStopNo, StopAndGo FROM RaceHistoryLap "
        sql &= " WHERE RaceID IN (" & String.Join(", ", idsCarreras) & ") "
        sql &= " ORDER BY DriverRaceTime ;"
        Return sql
    End Function

    ''' <summary>
    ''' Walks the rows in the order they were filled (race time), updating each driver's state and
    ''' writing the position reached at that moment into Posición.
    ''' </summary>
    Private Function juntarCarreras(ByVal dt As DataTable) As List(Of String)

        'Los pilotos no tienen por qué estar en la misma posición en la carrera.
        'Nos quedamos con una lista de las posiciones actuales para poder hacer pitLane en una... hay que modificar la funcionalidad para poder elegir entradar al PitLane. ModPil
        Dim lsPilotosVueltas As New List(Of Object)
        Dim piloto As String
        Dim vuelta As Integer
        Dim pos As Integer
        Dim pitStops As Integer

        For Each fila As DataRow In dt.Rows
            piloto = fila("Piloto")
            vuelta = fila("Vuelta")
            pitStops = fila("PitStopNo")
            Me.actualizaLista(lsPilotosVueltas, piloto, vuelta, pitStops)
            pos = Me.posicionActual(lsPilotosVueltas, vuelta)
            fila("Posición") = pos
        Next

        Return Me.nombresDePilotos(lsPilotosVueltas)
    End Function

    ''' <summary>
    ''' Counts drivers whose latest lap is at least nVueltas, including the driver just updated,
    ''' e.g. state A:5, B:4, C:5 with nVueltas 5 gives 2, so C is second because A reached lap 5
    ''' earlier.
    ''' </summary>
    Private Function posicionActual(ByVal lPV As List(Of Object), ByVal nVueltas As Integer)
        Dim pos As Integer = 0

        For Each p As Object In lPV
            If p(1) >= nVueltas Then pos += 1
        Next
        Return pos
    End Function

    ''' <summary>
    ''' Overwrites the lap and pit-stop values of the first entry whose name compares equal, or
    ''' appends a new {name, lap, stops} array, keeping one entry per driver in order of first
    ''' appearance.
    ''' </summary>
    Private Sub actualizaLista(ByVal lPV As List(Of Object), ByVal piloto As String, ByVal vuelta As Integer, ByVal pitStopNo As Integer)

        For Each fila As Object In lPV
            If piloto.CompareTo(fila(0)) = 0 Then
                fila(1) = vuelta
                fila(2) = pitStopNo
                Exit Sub
            End If
        Next
        lPV.Add({piloto, vuelta, pitStopNo})
    End Sub

    ''' <summary>
    ''' Returns the stored lap for the driver, or 0 when the driver has no entry yet.
    ''' </summary>
    Private Function vueltasDelPiloto(ByVal lPV As List(Of Object), ByVal piloto As String) As Integer

        For Each fila As Object In lPV
            If piloto.CompareTo(fila(0)) = 0 Then
                Return fila(1)
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Returns the stored pit-stop count for the driver, or 0 when the driver has no entry yet.
    ''' </summary>
    Private Function pitStopsDelPiloto(ByVal lPV As List(Of Object), ByVal piloto As String) As Integer

        For Each fila As Object In lPV
            If piloto.CompareTo(fila(0)) = 0 Then
                Return fila(2)
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Joins the listed races in the same way as bJuntarCarrerasPosición_Click but shows the merged
    ''' table in dbgVueltas, prompting for the threshold and dumping to XML as bTodo_Click does.
    ''' </summary>
    Private Sub bJuntarCarrerasTodo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim cmd As New OleDbCommand
        Dim adapter As New OleDbDataAdapter
        Dim raceID As Integer = 0
        Dim carreras As String
        Dim lsPilotos As New List(Of String)
        Dim guardarNombreDelFichero As Boolean
        Dim formu As fEditarListas


        cmd.Connection = Me.conexión

        formu = New fEditarListas(Me.lsCarreras)
        If Not formu.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Me.lsCarreras = formu.dameLaLista
        Else
            Exit Sub
        End If
        Dim lsCarreras As New List(Of String)
        For Each carrera In Me.lsCarreras
            lsCarreras.Add(carrera)
        Next


        'Sólo para hacer un "volcado" (hay que hacer que se pueda llamar de otra forma).
        If (IsNothing(sender) And IsNothing(e)) Then
            guardarNombreDelFichero = True
        Else
            guardarNombreDelFichero = False
        End If

        raceID = 0
        carreras = ""
        lsPilotos = New List(Of String)

        If lsCarreras.Count < 1 Then Exit Sub

        raceID = carreraActual()
        ' The threshold prompt works as in bTodo_Click, with the default taken from the race
        ' returned by carreraActual rather than from the joined races.
        If Me.tiempoDemasiadoRápido = 0 Then
            CalculaLaMediaYLADesvEstDeUnaCarrera(raceID)
            Me.tiempoDemasiadoRápido = Math.Round(Me.media - Me.desvEst, 3)
            Dim tiempoDemasiadoRápidoMod As String = InputBox("¿Qué tiempo es demasiado rápido?", "Duda", Me.tiempoDemasiadoRápido)
            If Not IsNumeric(tiempoDemasiadoRápidoMod) Then
                Me.tiempoDemasiadoRápido = 0
                Exit Sub
            Else
                Me.tiempoDemasiadoRápido = CDbl(tiempoDemasiadoRápidoMod)
            End If
        End If

        Dim totalTiempo As Integer = 0
        Dim carreraAJuntar As String = lsCarreras(0)
        cmd.CommandText = construyeSQL(totalTiempo, carreras, lsPilotos, carreraAJuntar)

        adapter.SelectCommand = cmd
        If Not Me.ds.Tables("Todo") Is Nothing Then Me.ds.Tables("Todo").Rows.Clear()
        adapter.Fill(ds, "Todo")

        lsPilotos = juntarCarreras(ds.Tables("Todo"))

        Dim iCarrera As Integer = 1
        While lsCarreras.Count > iCarrera + 1
            totalTiempo += lsCarreras(iCarrera)
            carreraAJuntar = lsCarreras(iCarrera + 1)
            iCarrera += 2
            cmd.CommandText = construyeSQL(totalTiempo, carreras, lsPilotos, carreraAJuntar)

            If Not Me.ds.Tables("AuxiliarParaSumar") Is Nothing Then Me.ds.Tables("AuxiliarParaSumar").Rows.Clear()
            adapter.Fill(ds, "AuxiliarParaSumar")
            lsPilotos = sumarCarreras(ds.Tables("Todo"), ds.Tables("AuxiliarParaSumar"))
        End While

        ' Same grid rebinding as in bTodo_Click, so the columns match the merged table.
        Me.dbgVueltas.DataSource = Nothing
        Me.dbgVueltas.Rows.Clear()
        Me.dbgVueltas.Columns.Clear()
        For ii As Integer = 0 To Me.dbgVueltas.Columns.Count - 1
            Me.dbgVueltas.Columns.Remove(0)
        Next
        Me.dbgVueltas.DataSource = ds.Tables("Todo")
        Me.dbgVueltas.Refresh()

        If guardarNombreDelFichero Then
            Me.nombreArchivoSalvado = carreraAMostrar.nombre
            Me.ds.Tables("Todo").WriteXml(Me.nombreArchivoSalvado & ".xml")
            cambiarTags(Me.nombreArchivoSalvado & ".xml")
        End If
    End Sub

    ''' <summary>
    ''' Joins the listed races as the other join handlers do, with no threshold prompt, and passes
    ''' every merged row, in table order, to segundaParteTiempoTotales.
    ''' </summary>
    Private Sub bJuntarTiempoTotal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bJuntarTiempoTotal.Click
        Dim cmd As New OleDbCommand
        Dim adapter As New OleDbDataAdapter
        Dim raceID As Integer = 0
        Dim carreras As String
        Dim lsPilotos As New List(Of String)
        Dim guardarNombreDelFichero As Boolean
        Dim formu As fEditarListas

        cmd.Connection = Me.conexión

        formu = New fEditarListas(Me.lsCarreras)
        If Not formu.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Me.lsCarreras = formu.dameLaLista
        Else
            Exit Sub
        End If
        Dim lsCarreras As New List(Of String)
        For Each carrera In Me.lsCarreras
            lsCarreras.Add(carrera)
        Next


        'Sólo para hacer un "volcado" (hay que hacer que se pueda llamar de otra forma).
        If (IsNothing(sender) And IsNothing(e)) Then
            guardarNombreDelFichero = True
        Else
            guardarNombreDelFichero = False
        End If

        raceID = 0
        carreras = ""
        lsPilotos = New List(Of String)

        If lsCarreras.Count < 1 Then Exit Sub

        raceID = carreraActual()

        Dim totalTiempo As Integer = 0
        Dim carreraAJuntar As String = lsCarreras(0)
        cmd.CommandText = construyeSQL(totalTiempo, carreras, lsPilotos, carreraAJuntar)

        adapter.SelectCommand = cmd
        If Not Me.ds.Tables("Todo") Is Nothing Then Me.ds.Tables("Todo").Rows.Clear()
        adapter.Fill(ds, "Todo")

        lsPilotos = juntarCarreras(ds.Tables("Todo"))

        Dim iCarrera As Integer = 1
        While lsCarreras.Count > iCarrera + 1
            totalTiempo += lsCarreras(iCarrera)
            carreraAJuntar = lsCarreras(iCarrera + 1)
            iCarrera += 2
            cmd.CommandText = construyeSQL(totalTiempo, carreras, lsPilotos, carreraAJuntar)

            If Not Me.ds.Tables("AuxiliarParaSumar") Is Nothing Then Me.ds.Tables("AuxiliarParaSumar").Rows.Clear()
            adapter.Fill(ds, "AuxiliarParaSumar")
            lsPilotos = sumarCarreras(ds.Tables("Todo"), ds.Tables("AuxiliarParaSumar"))
        End While

        Me.segundaParteTiempoTotales(Me.ds.Tables("Todo").Select(), lsPilotos, False)
    End Sub

End Class
