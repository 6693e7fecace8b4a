''' <summary>
''' Reads a tab-separated export file and groups its lines into races. The races and their drivers
''' are shown in two linked grids, and the shown laps and times can then be copied onto the given
''' race. Load builds a DataSet with tables Carreras and Detalles, linked on RaceID. The detail grid
''' is bound through that relation, so it lists only the drivers of the race selected in the upper
''' grid. The transfer button copies exactly those rows.
''' </summary>
Public Class fMAARDS
    Dim rutaMAARDS As String
    Dim ds As DataSet

    Dim carreraAImportar As clCarreraSlot.logica.Carrera

    Public Sub New(ByVal rutaExport As String, ByVal c As clCarreraSlot.logica.Carrera)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        rutaMAARDS = rutaExport
        Me.carreraAImportar = c

    End Sub


    ''' <summary>
    ''' Any read or parse error is shown in a message box, and the grids are then left partly bound
    ''' or not bound at all.
    ''' </summary>
    Private Sub fMAARDS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim registro As String()

            ds = New DataSet
            Dim dvCarreras As New DataTable("Carreras")
            dvCarreras.Columns.Add("RaceID", Type.GetType("System.Int32"))
            dvCarreras.Columns.Add("RaceName", Type.GetType("System.String"))
            dvCarreras.Columns.Add("RaceDate", Type.GetType("System.DateTime"))
            ds.Tables.Add(dvCarreras)

            Dim dvDetalles As New DataTable("Detalles")
            dvDetalles.Columns.Add("RaceID", Type.GetType("System.Int32"))
            dvDetalles.Columns.Add("Piloto", Type.GetType("System.String"))
            dvDetalles.Columns.Add("Vueltas", Type.GetType("System.Double"))
            dvDetalles.Columns.Add("VRC", Type.GetType("System.Double"))
            ds.Tables.Add(dvDetalles)


            Dim fecha0 As String = ""
            Dim fecha As Date
            Dim idRace As Integer = 0

            Dim tiempoVRC As Double
            Dim piloto As String
            Dim vueltasCompletadas As Integer
            Using reader As New IO.StreamReader(rutaMAARDS)
                Dim line As String
                line = reader.ReadLine()
                While Not line Is Nothing
                    ' Fields used: 0 date, 1 time, 2 driver, 6 laps completed, 8 time in
                    ' hundredths. The time is divided by 100, so 1234 becomes 12.34.
                    registro = line.Split(vbTab)
                    fecha = CDate(registro(0) + " " + registro(1))
                    piloto = registro(2)
                    vueltasCompletadas = CInt(registro(6))
                    tiempoVRC = CDbl(registro(8)) / 100.0

                    ' A new race ID starts whenever the date and time differ from the previous
                    ' line. The same stamp appearing again later, after a different one, therefore
                    ' becomes a separate race.
                    If Not fecha0.CompareTo(registro(0) + " " + registro(1)) = 0 Then
                        idRace = idRace + 1
                        fecha0 = registro(0) + " " + registro(1)
                        Dim row As DataRow = dvCarreras.NewRow()
                        row("RaceID") = idRace
                        row("RaceName") = registro(0)
                        row("RaceDate") = fecha
                        ' Inserting at position 0 lists the most recently read race first.
                        dvCarreras.Rows.InsertAt(row, 0)
                    End If
                    dvDetalles.Rows.Add(idRace, piloto, vueltasCompletadas, tiempoVRC)
                    line = reader.ReadLine()
                End While
            End Using

            dbgCarreras.DataSource = ds
            dbgCarreras.DataMember = "Carreras"
            dbgCarreras.Columns(0).Width = 40

            Dim rel As DataRelation
            rel = New DataRelation("CarreraDetallesRel", ds.Tables("Carreras").Columns("RaceID"), ds.Tables("Detalles").Columns("RaceID"))
            ds.Relations.Add(rel)

            dbgDetalles.DataSource = ds
            ' The "table.relation" member path makes this grid follow the current row of the
            ' Carreras grid.
            dbgDetalles.DataMember = "Carreras.CarreraDetallesRel"
            dbgDetalles.Columns(0).Visible = False

            Me.Text = "Extracción de datos del MAARDS para la " + Me.carreraAImportar.nombre

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Columns 1, 2 and 3 are driver, laps and time; column 0, the hidden RaceID, is skipped. Only
    ''' the rows currently shown, those of the selected race, are passed.
    ''' </summary>
    Private Sub bPasarDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPasarDatos.Click
        For Each row As DataGridViewRow In dbgDetalles.Rows
            carreraAImportar.cambiaVueltasEnCarrera(row.Cells(1).Value, row.Cells(2).Value)
            carreraAImportar.cambiaTiempoEnCarrera(row.Cells(1).Value, row.Cells(3).Value)
        Next

    End Sub
End Class
