' Loads race history from a lap-counter database file into two linked grids, one listing races and
' one showing the per-driver rows of the selected race, and can copy those driver rows into a
' Carrera object. Load opens the connection, fills both tables into one DataSet and relates them
' on RaceID, then closes the connection. In quick mode it also imports at once and closes the form
' with OK on success. ImportarLosDatos reopens the same connection and reuses the shared comando
' for three per-row lookups. An import counts only when the number of rows applied equals the
' race's detail count.
Imports System.Data.OleDb
Imports clCarreraSlot.logica
Imports clCarreraSlot


Public Partial Class fPCLAP
	
    ''' <summary>
    ''' Opened by Load for the grid queries and opened again by ImportarLosDatos for the per-row
    ''' lookups.
    ''' </summary>
    Private conexión As OleDbConnection
    ''' <summary>
    ''' Shared by every query in the form; each lookup overwrites its CommandText and Parameters
    ''' before running.
    ''' </summary>
    Private comando As OleDbCommand
    Private adaptador As OleDbDataAdapter
    Private rutaPCLC As String
    ''' <summary>
    ''' Holds the "Carreras" and "Detalles" tables plus the relation that links them.
    ''' </summary>
    Private ds As DataSet
    Private carreraAImportar As Carrera
    Private piloto As String
    ''' <summary>
    ''' A grid row whose driver ID equals this value is applied to the race under piloto instead.
    ''' </summary>
    Private pilotoenBD As String
    ''' <summary>
    ''' Read only in Load, so modoRapido has an effect only when it is called before the form loads.
    ''' </summary>
    Private modoRapidoImportarPCLAP As Boolean = True
    Private promedioPCLAP As Boolean = True
	
    Public Sub New(ByVal rutaAccess As String, ByVal c As Carrera, Optional ByVal pil As String = "", Optional ByVal pilenBD As String = "", Optional ByVal promPCLAP As Boolean = True)
        InitializeComponent()
        Me.rutaPCLC = rutaAccess
        Me.carreraAImportar = c
        Me.piloto = pil
        Me.pilotoenBD = pilenBD
        Me.promedioPCLAP = promPCLAP
    End Sub
	
    Public Sub modoRapido(ByVal modo As Boolean)
        Me.modoRapidoImportarPCLAP = modo
    End Sub
	
    Private Sub fPCLAP_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The database path from the constructor is appended as is to this string.
        Dim strConn As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
        Try
            conexión = New OleDbConnection()
            strConn = strConn + Me.rutaPCLC
            conexión.ConnectionString = strConn
            conexión.Open()
			
            comando = New OleDbCommand
            comando.Connection = conexión
            ' Newest race first, so the detail grid opens on the most recent race.
            comando.CommandText = "SELECT RaceID, RaceName, RaceDate FROM RaceHistory ORDER BY RaceID DESC"
			
            adaptador = New OleDbDataAdapter
            adaptador.SelectCommand = comando
            ds = New DataSet
            adaptador.Fill(ds, "Carreras")
			
            dbgCarreras.DataSource = ds
            dbgCarreras.DataMember = "Carreras"
            dbgCarreras.Columns(0).Width = 40
			
            If Me.promedioPCLAP Then
                ' The join with RaceHistoryLap yields one row per lap, and GROUP BY folds them
                ' back into one row per driver and race. Column order (RaceID, driver, laps, best
                ' lap, average, penalty) is what ImportarLosDatos reads by index.
                comando.CommandText = "SELECT S.RaceID, S.DriverID AS Piloto, C.TotalLaps AS Vueltas, S.LapTimeMin AS VRC, max(S.LapTimeAvg) AS Promedio, S.PenaltyTot AS Penalización FROM RaceHistorySum AS S, RaceHistoryClas AS C, RaceHistoryLap AS L WHERE S.RaceID=C.RaceID And S.DriverID=C.DriverID and S.RaceID=L.RaceID and S.DriverID=L.DriverID GROUP BY S.RaceID, S.DriverID, C.TotalLaps, S.LapTimeMin, S.PenaltyTot  ;"
            Else
                ' The average is the largest cumulative race time divided by total laps; for
                ' example, 300 s over 20 laps gives 15 s.
                comando.CommandText = "SELECT S.RaceID, S.DriverID AS Piloto, C.TotalLaps AS Vueltas, S.LapTimeMin AS VRC, max(L.DriverRaceTime)/C.TotalLaps AS Promedio, S.PenaltyTot AS Penalización FROM RaceHistorySum AS S, RaceHistoryClas AS C, RaceHistoryLap AS L WHERE S.RaceID=C.RaceID And S.DriverID=C.DriverID and S.RaceID=L.RaceID and S.DriverID=L.DriverID GROUP BY S.RaceID, S.DriverID, C.TotalLaps, S.LapTimeMin, S.PenaltyTot  ;"
            End If
            adaptador.SelectCommand = comando
            adaptador.Fill(ds, "Detalles")
			
            ' Adding the relation also adds constraints, so a Detalles RaceID with no Carreras row
            ' makes Add throw, which the Catch reports.
            Dim relationship As New DataRelation("CarreraDetallesRel", ds.Tables("Carreras").Columns("RaceID"), ds.Tables("Detalles").Columns("RaceID"))
            ds.Relations.Add(relationship)
			
            dbgDetalles.DataSource = ds
            ' Binding through the relation path shows only the detail rows of the race selected in
            ' dbgCarreras.
            dbgDetalles.DataMember = "Carreras.CarreraDetallesRel"
            ' Hidden only on screen; ImportarLosDatos still reads RaceID from cell 0.
            dbgDetalles.Columns(0).Visible = False
			
            Me.Text = "Extracción de datos del PC LAP Counter para la " + Me.carreraAImportar.nombre
			
            ' Closed here because ImportarLosDatos opens the connection itself, and opening an
            ' already open one throws.
            conexión.Close()
			
            If modoRapidoImportarPCLAP Then
                ' Quick mode asks for rollback, so a partial import leaves the race unchanged and
                ' the form stays open for a manual try.
                If ImportarLosDatos(True) Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            End If
			
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' Covers an exception thrown before the Close above.
            If conexión IsNot Nothing Then
                If conexión.State <> ConnectionState.Closed Then
                    conexión.Close()
                End If
            End If
            testIni()
        End Try
    End Sub
	
    Private Sub bPasarDatos_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bPasarDatos.Click
        ' The manual path asks for no rollback, so rows applied before a failure stay in the race.
        ImportarLosDatos(False)
    End Sub
	
    ''' <summary>
    ''' Applies every detail row of the race shown to carreraAImportar and returns True only when
    ''' all of them were applied; deshacer decides whether a partial import is undone.
    ''' </summary>
    Private Function ImportarLosDatos(ByVal deshacer As Boolean) As Boolean
        Dim promedio As Double
        Dim penalizacion, cantidad As Integer
        Dim tmpPil, líderEnBD As String
        Dim importado As Boolean
		
        promedio = 0.0
        cantidad = 0
		
        ' The snapshot is taken before any change so that a rollback can put the original details
        ' and leader back.
        Dim seguro As New List(Of Detalle)
        For Each det As Detalle In carreraAImportar.detalles
            seguro.Add(det.clone)
        Next
        Dim liderSeguro As String = carreraAImportar.lideroTodasLasVueltas
        ' The leader is looked up anew, or a race imported before would keep its old leader.
        carreraAImportar.lideroTodasLasVueltas = ""
		
        ' The queries below reuse comando and this connection, which Load closed. A row that fails
        ' to convert or to be read is reported and ends the loop, leaving cantidad short, and the
        ' connection is closed either way.
        conexión.Open()
        Try
            For Each renglon As DataGridViewRow In dbgDetalles.Rows
                tmpPil = CStr(renglon.Cells(1).Value)
                If pilotoenBD.CompareTo(tmpPil) = 0 Then
                    tmpPil = Me.piloto
                End If
                ' A False here stops the loop, leaving cantidad below the detail count, so the
                ' import fails.
                importado = carreraAImportar.cambiaTiempoEnCarrera(tmpPil, CDbl(renglon.Cells(3).Value))
                If Not importado Then
                    Exit For
                End If
                carreraAImportar.cambiaVueltasEnCarrera(tmpPil, CDbl(renglon.Cells(2).Value))
                promedio = renglon.Cells(4).Value()
                carreraAImportar.cambiaPromedioEnCarrera(tmpPil, promedio)
                penalizacion = renglon.Cells(5).Value()
                carreraAImportar.cambiaPenalizaciónEnCarrera(tmpPil, penalizacion)
                ' Fuel is read at the lap equal to the total laps, the driver's last lap, keyed by
                ' the driver name stored in the database and not by tmpPil.
                carreraAImportar.cambiaGasolinaEnCarrera(tmpPil, Me.obtenerGasolinaDe(CStr(renglon.Cells(0).Value), CStr(renglon.Cells(1).Value), CInt(renglon.Cells(2).Value)))
                ' The moment of the best lap is the cumulative race time on the lap whose LapTime
                ' equals the best-lap value in cell 3.
                Me.carreraAImportar.cambiaInstanteVRCEnCarrera(tmpPil, obtenerInstanteVRCDe(renglon.Cells(0).Value(), CStr(renglon.Cells(1).Value), renglon.Cells(3).Value()))
                ' Once a leader is recorded, later rows skip the lookup. The database is asked by
                ' the driver's name there; the race records the (possibly renamed) tmpPil.
                If Me.carreraAImportar.lideroTodasLasVueltas = "" Then
                    líderEnBD = Me.pilotoQueLideroTodasLasVueltas(renglon.Cells(0).Value(), CStr(renglon.Cells(1).Value))
                    Me.carreraAImportar.lideroTodasLasVueltas = IIf(líderEnBD = "", "", tmpPil)
                End If
                cantidad += 1
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            conexión.Close()
        End Try
        ' For example, a race with four details but only three grid rows returns False.
        If cantidad = Me.carreraAImportar.detalles.Count() Then
            ' All shown rows belong to one race, so the first row's RaceID identifies it.
            Me.carreraAImportar.IDCarreraDelPCLap = dbgDetalles.Rows(0).Cells(0).Value
            Return True
        Else
            If deshacer Then
                Me.carreraAImportar.detalles = seguro
                Me.carreraAImportar.lideroTodasLasVueltas = liderSeguro
            End If
            Return False
        End If
    End Function
	
    Private Function obtenerGasolinaDe(ByVal Race As String, ByVal piloto As String, ByVal vueltas As Integer) As Double
        Dim gasolina As Double
        Dim consulta As String
        consulta = "SELECT FuelLeft FROM RaceHistoryLap WHERE RaceID = ? AND DriverID = ? AND Lap = ? ;"
        comando.CommandText = consulta
        comando.Parameters.Clear()
        comando.Parameters.AddWithValue("@Race", CLng(Race))
        comando.Parameters.AddWithValue("@piloto", piloto)
        comando.Parameters.AddWithValue("@vueltas", vueltas)
        gasolina = comando.ExecuteScalar
        Return gasolina
    End Function
	
    Private Function pilotoQueLideroTodasLasVueltas(ByVal Race As String, ByVal piloto As String) As String
        Dim consulta As String
        Dim pos As Integer
        ' ExecuteScalar returns the first matching position; with no rows it returns Nothing,
        ' which becomes 0.
        consulta = "SELECT [Position] FROM RaceHistoryLap WHERE RaceID = ? AND DriverID = ? AND [Position] > 1 ;"
        comando.CommandText = consulta
        comando.Parameters.Clear()
        comando.Parameters.AddWithValue("@Race", CLng(Race))
        comando.Parameters.AddWithValue("@piloto", piloto)
        pos = comando.ExecuteScalar
        ' Any lap run below first place means the driver did not lead every lap; otherwise the
        ' driver's name is returned.
        If pos > 1 Then
            Return ""
        End If
        Return piloto
    End Function
	
    Private Function obtenerInstanteVRCDe(ByVal Race As String, ByVal piloto As String, ByVal tiempoVRC As Double) As Double
        Dim instante As Double
        Dim consulta As String
        consulta = "SELECT DriverRaceTime FROM RaceHistoryLap WHERE RaceID = ? AND DriverID = ? AND LapTime = ? ;"
        comando.CommandText = consulta
        comando.Parameters.Clear()
        comando.Parameters.AddWithValue("@Race", CLng(Race))
        comando.Parameters.AddWithValue("@piloto", piloto)
        comando.Parameters.AddWithValue("@tiempoVRC", tiempoVRC)
        ' Runs on the connection ImportarLosDatos opened; the result is the race time when the
        ' best lap was completed.
        instante = comando.ExecuteScalar
        Return instante
    End Function
	
    Private Sub dbgDetalles_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dbgDetalles.CellFormatting
        ' Shows a time in seconds as mm:ss.fff; for example, 125.25 gives 2 minutes and 5.25
        ' seconds, shown as "02:05.250".
        If dbgDetalles.Columns(e.ColumnIndex).Name.Equals("TiempoTotal") Then
            Dim minutos As Integer = 0
            Dim segundos As Double = 0
            Dim tiempo As Double = e.Value
            minutos = tiempo \ 60
            segundos = tiempo Mod 60
            e.Value = Format(minutos, "00") + ":" + Format(segundos, "00.000")
        End If
    End Sub
	
    Public Shared Sub testIni()
    End Sub
	
End Class
