Imports System.Data.OleDb
Imports clCarreraSlot

Partial Public Class fAnalizadorDeCarreras
    Inherits System.Windows.Forms.Form

#Region "Variables locales"
    ' La ruta donde está la base de datos.
    ' Si se lanza el formulario de analisis de carreras con datos de una determinada carrera, aquí la carrrea a mostrar

    ' Vars básicas de consultas. 
    'Parámetros estadísticos
    Dim media As Double = 0
    Dim desvEst As Double = 0

    Dim tiempoDemasiadoRápido As Double = 0
    Dim tiempoDemasiadoLento As Double = 0

    ' Para filtrar por las carreras dentro de "kedada mejor de tres" en el resitencias sprints discontinuo
    Dim lsCarreras() As String = {"239,238", "674", "237,236"}
#End Region

#Region "Constructor y propiedades"
    Public Sub New(ByVal rutaAccess As String, Optional ByVal carreraM As logica.Carrera = Nothing, Optional ByVal comp As logica.Competicion = Nothing)
        ' Llamada necesaria al diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Me.rutaPCLC = rutaAccess

        Me.carreraAMostrar = carreraM

        ' When comp is Nothing, the lap-time average and the race grouping both fall back to their
        ' defaults.
        Me.comp = comp

    End Sub


    Public Sub setDirectorio(ByVal dir As String)
        directorioASalvar = dir
    End Sub
#End Region

    ''' <summary>
    ''' Needs conexión to be open. It is only called from Load, between Open and the Close in
    ''' Finally.
    ''' </summary>
    Private Function buscarLaCarrera(ByVal carrera As logica.Carrera) As Integer
        Dim comando As New OleDbCommand
        Dim detalle As logica.Detalle
        Dim lsIDCarreras As List(Of Integer) = Nothing

        comando.Connection = Me.conexión

        ' Busca la lista de carreras candidatur¡as
        If carrera.IDCarreraDelPCLap <> 0 Then
            comando.CommandText = "SELECT RaceID FROM RaceHistory  "
            comando.CommandText &= " WHERE RaceID = " & carrera.IDCarreraDelPCLap & " ;"
        Else
            comando.CommandText = "SELECT S.RaceID, S.DriverID AS Piloto, C.TotalLaps AS Vueltas, S.LapTimeMin AS VRC " & _
               " FROM RaceHistorySum AS S, RaceHistoryClas AS C "
            comando.CommandText &= " WHERE S.RaceID=C.RaceID AND S.DriverID=C.DriverID AND S.DriverID = @Corredor" & _
                        " AND C.TotalLaps = @Vueltas" & _
                        " AND S.LapTimeMin = @TiempoMinimo" & _
                        " ; "
        End If
        ' OLE DB binds these by position, not by name, so they must be added in the order they
        ' appear in the SQL: driver, laps, best lap.
        comando.Parameters.Add("@Corredor", OleDbType.Char, 50)
        comando.Parameters.Add("@Vueltas", OleDbType.Double)
        comando.Parameters.Add("@TiempoMinimo", OleDbType.Double)

        comando.Prepare()

        For i As Integer = 0 To carrera.detalles.Count - 1
            detalle = carrera.detalles(i)

            comando.Parameters("@Corredor").Value = detalle.corredor.piloto
            comando.Parameters("@Vueltas").Value = detalle.vueltas
            comando.Parameters("@TiempoMinimo").Value = detalle.tiempo

            Dim dr As OleDbDataReader = comando.ExecuteReader()

            ' If any driver finds no matching row, the whole search stops with an exception. In
            ' Load that exception ends up in the message box.
            If Not dr.HasRows Then
                Throw New Exception("Carrera " & carrera.nombre & " no encontrada.")
            End If

            ' Si no ha fallado antes, sigue
            lsIDCarreras = New List(Of Integer)

            While dr.Read()
                ' The summary table may hold two rows for one driver in one race; each race is
                ' listed once, so a single race is still recognised below.
                If Not lsIDCarreras.Contains(dr.GetValue(0)) Then lsIDCarreras.Add(dr.GetValue(0))
            End While

            dr.Close()

            ' Si sólo hay una carrera candidata
            If lsIDCarreras.Count = 1 Then
                ' The loop returns as soon as one detail leaves exactly one candidate race.
                ' Otherwise the command is rewritten below, so the next driver is searched only
                ' among the races still in the candidate list.
                Return lsIDCarreras(0)
            End If

            ' Si hay más de uno, filtra también por piloto, vueltas y tiempo mínimo
            comando.CommandText = "SELECT S.RaceID, S.DriverID AS Piloto, C.TotalLaps AS Vueltas, S.LapTimeMin AS VRC " & _
            " FROM RaceHistorySum AS S, RaceHistoryClas AS C " & _
        " WHERE S.RaceID=C.RaceID AND S.DriverID=C.DriverID AND S.DriverID = @Corredor" & _
                " AND C.TotalLaps = @Vueltas" & _
                " AND S.LapTimeMin = @TiempoMinimo" & _
                " AND S.RaceID IN ( " & lsIDCarreras(0)

            For j As Integer = 1 To lsIDCarreras.Count - 1
                comando.CommandText &= ", " & lsIDCarreras(j)
            Next

            comando.CommandText &= " ) ;"

            ' Como la tabla de resumen a veces tiene más de una linea para el mismo piloto en la misma carrera, 
            ' comprueba por si las moscas con otra consulta...

        Next

        ' This is reached when there are no detalles, or when every driver still matched more than
        ' one race. Because the loop is the only way to return, this applies even when
        ' IDCarreraDelPCLap is set.
        Throw New Exception("Carrera " & carrera.nombre & " no encontrada.")

    End Function

#Region "Inicialización del formulario y base de datos"
    ' Abre las bases de datos, 
    Public Sub fAnalizadorDeCarreras_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cadenaDeConexión As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
        Dim adaptador As OleDbDataAdapter
        Dim idCarrera As Integer = 0

        Try
            '---------------------------------------------------------------------
            ' Primero conecta con PCLapCounter qie tenemos más fácil...
            ' Crear la conexión
            conexión = New OleDbConnection()

            cadenaDeConexión = cadenaDeConexión & rutaPCLC

            conexión.ConnectionString = cadenaDeConexión

            ' Abrir la conexión
            conexión.Open()

            If Not carreraAMostrar Is Nothing Then
                ' An idCarrera of 0 means no filter. Any other value restricts both the race query
                ' and the detail query to that one race.
                idCarrera = buscarLaCarrera(carreraAMostrar)
            End If

            ' Comprueba si hay que mostrar la kedada mejor de tres
            ReDim lsCarreras(-1)

            ' lsCarreras has just been emptied, so it stays empty unless the competition is in
            ' discontinuous endurance mode.
            If Not comp Is Nothing Then
                If comp.modoResitenciaDiscont Then
                    ' Calcula las carreras que pertenecen a la supuesta "kedada mejor de tres" del sprints en resistencia
                    lsCarreras = calculaElStringDeUnion()
                End If
            End If

            '-----------------
            ' Crea el comando...
            ' Selecciona los datos de las carreras...
            Dim textoDeComando As String = "SELECT RaceID, RaceName, RaceDate" & _
                        " FROM RaceHistory " & _
                        IIf(idCarrera <> 0, "WHERE RaceID = " & idCarrera, "") & _
                        " ORDER BY RaceID DESC "


            Dim comando As New OleDbCommand
            comando.Connection = conexión
            comando.CommandText = textoDeComando

            ' Crea el adaptador y lo llena con el comando...
            adaptador = New OleDbDataAdapter()
            adaptador.SelectCommand = comando

            ' Crea el dataset y carga los datos en la tabla
            ds = New DataSet()
            adaptador.Fill(ds, "Carreras")

            ' Asocia la vista (datagrid) con los datos.
            dbgCarreras.DataSource = ds
            dbgCarreras.DataMember = "Carreras"
            ' Column 0 is RaceID.
            dbgCarreras.Columns(0).Width = 40

            ' y ahora la tabla de cada carrera
            comando.CommandText = ""

            If Not comp Is Nothing Then
                If comp.getConfig.promedioPCLAP Then
                    ' The stored LapTimeAvg is used here. The join with RaceHistoryLap keeps the
                    ' same rows as the other query, and GROUP BY folds each driver's many lap rows
                    ' into one.
                    comando.CommandText = "SELECT S.RaceID, S.DriverID AS Piloto, C.TotalLaps AS Vueltas, S.LapTimeMin AS VRC, S.LapTimeAvg AS Promedio, S.PenaltyTot AS Penalización " & _
                    " FROM RaceHistorySum AS S, RaceHistoryClas AS C, RaceHistoryLap AS L " & _
                    " WHERE S.RaceID=C.RaceID And S.DriverID=C.DriverID and S.RaceID=L.RaceID and S.DriverID=L.DriverID " & _
                    IIf(idCarrera <> 0, "AND S.RaceID = " & idCarrera, "") & _
                    " GROUP BY S.RaceID, S.DriverID, C.TotalLaps, S.LapTimeMin, S.LapTimeAvg, S.PenaltyTot " & _
                    " ;"
                End If
            End If

            If comando.CommandText = "" Then
                ' The average is the driver's largest cumulative race time divided by total laps.
                ' For example, 300 s over 60 laps gives 5 s.
                comando.CommandText = "SELECT S.RaceID, S.DriverID AS Piloto, C.TotalLaps AS Vueltas, S.LapTimeMin AS VRC, max(L.DriverRaceTime)/C.TotalLaps AS Promedio, S.PenaltyTot AS Penalización " & _
                " FROM RaceHistorySum AS S, RaceHistoryClas AS C, RaceHistoryLap AS L " & _
                " WHERE S.RaceID=C.RaceID And S.DriverID=C.DriverID and S.RaceID=L.RaceID and S.DriverID=L.DriverID " & _
                IIf(idCarrera <> 0, "AND S.RaceID = " & idCarrera, "") & _
                " GROUP BY S.RaceID, S.DriverID, C.TotalLaps, S.LapTimeMin, S.LapTimeAvg, S.PenaltyTot " & _
                " ;"
            End If

            ' El adaptador es el mismo y llena la nueva tabla con el nuevo comando.
            adaptador.SelectCommand = comando
            adaptador.Fill(ds, "Detalles")

            ' Crea la relación entre las dos tablas, de tal modo que una carrera de la leca de la izda se asocie a sus detalles en la tabla de la derecha
            Dim relCarreraDetalles As New DataRelation("CarreraDetallesRel", _
                         ds.Tables("Carreras").Columns("RaceID"), ds.Tables("Detalles").Columns("RaceID"))
            ' Both tables are filtered by the same idCarrera, so every detail row has its parent
            ' race when the relation is added.
            ds.Relations.Add(relCarreraDetalles)

            dbgDetalles.DataSource = ds
            ' Both grids are bound to the same DataSet, so this relation path makes the detail
            ' grid follow the row selected in dbgCarreras.
            dbgDetalles.DataMember = "Carreras.CarreraDetallesRel"
            ' Hides RaceID, which the selected race already shows.
            dbgDetalles.Columns(0).Visible = False

            ' ---------------------------------------------------------
            ' Si se muestra una carrera concreta, no se deja cambiar de carrera
            If Not Me.carreraAMostrar Is Nothing Then
                ' Keeps the selection fixed on the one race that was loaded.
                dbgCarreras.Enabled = False
            End If

        Catch excp As Exception
            MessageBox.Show(excp.Message)
        Finally
            ' The grids keep working after the close because the DataSet holds its own copy of the
            ' rows.
            If Not conexión Is Nothing Then
                conexión.Close()
            End If
        End Try
    End Sub
#End Region

    Private Sub dbgDetalles_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dbgDetalles.CellFormatting
    End Sub


    Private Function calculaElStringDeUnion() As String()
        Dim retorno As New List(Of String)
        Dim cadAux As String
        Dim id As Integer
        Dim cadenita As String

        For Each kedada As logica.Kedada In comp.dias
            ' Each day after the first is preceded by a "600" entry. Two days give {"a,b", "600",
            ' "c,d"}.
            If retorno.Count > 0 Then
                retorno.Add("600")
            End If

            cadenita = ""

            For Each carrera As logica.Carrera In kedada.finales
                id = buscarLaCarrera(carrera)
                ' añadir el id a la lista
                cadAux = id
                ' New ids go in front, so the list ends up in reverse order of finales. For
                ' example, finales with ids 236 then 237 give "237,236".
                cadenita = IIf(cadenita.CompareTo("") = 0, cadAux, cadAux & "," & cadenita)
            Next

            retorno.Add(cadenita)
        Next

        Return retorno.ToArray
    End Function

End Class
