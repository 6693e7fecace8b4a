' Stand-in for the Chart control of System.Windows.Forms.DataVisualization.Charting, used because
' Mono ships that assembly as a shell whose ChartAreas.Add, Points.AddXY, DataBind, SaveImage and
' HitTest throw, and no served package replaces it. Plain: the control keeps its areas, series,
' points, legends and axis settings; it paints its Text as the title and each enabled series as
' lines (Line), dots (Point) or a vertical stroke between its Y values (Stock), scaled to the axes
' of the first area; SaveImage writes that drawing. Legends, grids, labels and gradients are kept,
' not drawn, and HitTest finds nothing.

Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.IO

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Private _dataSource As Object
        Private enlazado As Boolean

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
        End Sub

        Public ReadOnly Property ChartAreas As New ChartAreaCollection
        Public ReadOnly Property Legends As New LegendCollection
        Public ReadOnly Property Series As New SeriesCollection
        Public Property BackSecondaryColor As Color
        Public Property BackGradientStyle As GradientStyle

        ''' <summary>Not raised: HitTest never finds a data point to describe.</summary>
        Public Event GetToolTipText As EventHandler(Of ToolTipEventArgs)

        ''' <summary>A DataTable; bound by DataBind, or before the next drawing if DataBind is not called.</summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(ByVal value As Object)
                _dataSource = value
                enlazado = False
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Refills every series that names YValueMembers with one point per row of the DataSource
        ''' table; series without members keep the points added to them.
        ''' </summary>
        Public Sub DataBind()
            enlazado = True
            If _dataSource Is Nothing Then Return
            Dim tabla As DataTable = DirectCast(_dataSource, DataTable)
            For Each serie As Series In Series
                If serie.YValueMembers <> "" Then
                    Dim miembros() As String = serie.YValueMembers.Split(","c).Select(Function(m) m.Trim()).ToArray()
                    serie.Points.Clear()
                    For Each fila As DataRow In tabla.Rows
                        Dim x As Object = If(serie.XValueMember = "", Nothing, fila(serie.XValueMember))
                        serie.Points.AddXY(x, miembros.Select(Function(m) fila(m)).ToArray())
                    Next
                End If
            Next
        End Sub

        Public Function HitTest(ByVal x As Integer, ByVal y As Integer) As HitTestResult
            Return New HitTestResult
        End Function

        Public Sub SaveImage(ByVal imageFileName As String, ByVal format As ChartImageFormat)
            If format = ChartImageFormat.Emf Then
                GuardarEmf(imageFileName)
                Return
            End If
            Dim formatos As ImageFormat() = {ImageFormat.Jpeg, ImageFormat.Png, ImageFormat.Bmp, ImageFormat.Tiff, ImageFormat.Gif}
            ' Through a FileStream, so the program's backslash paths are mapped as for any other file.
            Using imagen As Bitmap = Dibujo(), archivo As New FileStream(imageFileName, FileMode.Create)
                imagen.Save(archivo, formatos(format))
            End Using
        End Sub

        Public Sub SaveImage(ByVal imageStream As Stream, ByVal format As ImageFormat)
            Using imagen As Bitmap = Dibujo()
                imagen.Save(imageStream, format)
            End Using
        End Sub

        ''' <summary>
        ''' Writes the drawing as an enhanced metafile of three records: the header, one
        ''' EMR_STRETCHDIBITS holding the bitmap (32 bits, rows bottom-up) and EMR_EOF. GDI+ here
        ''' records no metafiles, so the vector commands are not kept.
        ''' </summary>
        Private Sub GuardarEmf(ByVal archivo As String)
            Using imagen As Bitmap = Dibujo()
                Dim ancho As Integer = imagen.Width, alto As Integer = imagen.Height
                Dim bits(ancho * alto * 4 - 1) As Byte
                Dim datos As BitmapData = imagen.LockBits(New Rectangle(0, 0, ancho, alto), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                For fila As Integer = 0 To alto - 1
                    Runtime.InteropServices.Marshal.Copy(datos.Scan0 + fila * datos.Stride, bits, (alto - 1 - fila) * ancho * 4, ancho * 4)
                Next
                imagen.UnlockBits(datos)
                Dim tamDib As Integer = 80 + 40 + bits.Length
                Using w As New BinaryWriter(File.Create(archivo))
                    ' EMR_HEADER: bounds in pixels, frame in 0.01 mm at 96 dpi, reference device 1920x1080 px = 508x286 mm.
                    For Each v As Integer In {1, 88, 0, 0, ancho - 1, alto - 1, 0, 0, ancho * 2540 \ 96 - 1, alto * 2540 \ 96 - 1,
                                              &H464D4520, &H10000, 88 + tamDib + 20, 3}
                        w.Write(v)
                    Next
                    w.Write(CUShort(1)) : w.Write(CUShort(0))
                    For Each v As Integer In {0, 0, 0, 1920, 1080, 508, 286}
                        w.Write(v)
                    Next
                    ' EMR_STRETCHDIBITS with SRCCOPY, then its BITMAPINFOHEADER and the pixels.
                    For Each v As Integer In {81, tamDib, 0, 0, ancho - 1, alto - 1, 0, 0, 0, 0, ancho, alto,
                                              80, 40, 120, bits.Length, 0, &HCC0020, ancho, alto, 40, ancho, alto}
                        w.Write(v)
                    Next
                    w.Write(CUShort(1)) : w.Write(CUShort(32))
                    For Each v As Integer In {0, bits.Length, 3780, 3780, 0, 0}
                        w.Write(v)
                    Next
                    w.Write(bits)
                    ' EMR_EOF
                    For Each v As Integer In {14, 20, 0, 16, 20}
                        w.Write(v)
                    Next
                End Using
            End Using
        End Sub

        Private Function Dibujo() As Bitmap
            Dim bmp As New Bitmap(Math.Max(Width, 1), Math.Max(Height, 1))
            Using g As Graphics = Graphics.FromImage(bmp)
                Dibujar(g, New Rectangle(0, 0, bmp.Width, bmp.Height))
            End Using
            Return bmp
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dibujar(e.Graphics, ClientRectangle)
            MyBase.OnPaint(e)
        End Sub

        Private Sub Dibujar(ByVal g As Graphics, ByVal marco As Rectangle)
            If Not enlazado Then DataBind()
            g.Clear(BackColor)
            Dim arriba As Integer = marco.Top + 8
            If Text <> "" Then
                Using fuente As New Font(Font.FontFamily, 11, FontStyle.Bold)
                    Dim tam As SizeF = g.MeasureString(Text, fuente)
                    g.DrawString(Text, fuente, Brushes.Black, marco.Left + (marco.Width - tam.Width) / 2, arriba)
                    arriba += CInt(tam.Height) + 4
                End Using
            End If
            If ChartAreas.Count = 0 Then Return

            Dim visibles = Series.Where(Function(s) s.Enabled).ToList()
            Dim area As ChartArea = ChartAreas(0)
            Dim conY2 As Boolean = visibles.Any(Function(s) s.YAxisType = AxisType.Secondary)
            Dim zona As New Rectangle(marco.Left + 45, arriba, marco.Width - 45 - If(conY2, 45, 15), marco.Bottom - 22 - arriba)
            If zona.Width < 10 OrElse zona.Height < 10 Then Return
            g.DrawRectangle(Pens.Gray, zona)

            Dim puntos = Function(s As Series) s.Points.Where(Function(p) Not p.IsEmpty)
            Dim minX, maxX, minY, maxY, minY2, maxY2 As Double
            Rango(area.AxisX, visibles.SelectMany(Function(s) puntos(s).Select(Function(p) p.XValue)), minX, maxX)
            Rango(area.AxisY, visibles.Where(Function(s) s.YAxisType = AxisType.Primary).SelectMany(Function(s) puntos(s).SelectMany(Function(p) p.YValues)), minY, maxY)
            Rango(area.AxisY2, visibles.Where(Function(s) s.YAxisType = AxisType.Secondary).SelectMany(Function(s) puntos(s).SelectMany(Function(p) p.YValues)), minY2, maxY2)

            Using fuente As New Font(Font.FontFamily, 7)
                Dim numero = Function(v As Double) v.ToString("0.##")
                Dim izq As New StringFormat With {.Alignment = StringAlignment.Far}
                g.DrawString(numero(minX), fuente, Brushes.Black, zona.Left, zona.Bottom + 3)
                g.DrawString(numero(maxX), fuente, Brushes.Black, zona.Right, zona.Bottom + 3, izq)
                g.DrawString(numero(If(area.AxisY.IsReversed, minY, maxY)), fuente, Brushes.Black, zona.Left - 2, zona.Top, izq)
                g.DrawString(numero(If(area.AxisY.IsReversed, maxY, minY)), fuente, Brushes.Black, zona.Left - 2, zona.Bottom - 10, izq)
                If conY2 Then
                    g.DrawString(numero(If(area.AxisY2.IsReversed, minY2, maxY2)), fuente, Brushes.Black, zona.Right + 2, zona.Top)
                    g.DrawString(numero(If(area.AxisY2.IsReversed, maxY2, minY2)), fuente, Brushes.Black, zona.Right + 2, zona.Bottom - 10)
                End If
            End Using

            Dim estado = g.Save()
            g.SetClip(zona)
            For Each serie As Series In visibles
                Dim ejeY As Axis = If(serie.YAxisType = AxisType.Secondary, area.AxisY2, area.AxisY)
                Dim y0 As Double = If(serie.YAxisType = AxisType.Secondary, minY2, minY)
                Dim y1 As Double = If(serie.YAxisType = AxisType.Secondary, maxY2, maxY)
                Dim px = Function(x As Double) CSng(zona.Left + (x - minX) / (maxX - minX) * zona.Width)
                Dim py = Function(y As Double) As Single
                             Dim f As Double = (y - y0) / (y1 - y0)
                             Return CSng(If(ejeY.IsReversed, zona.Top + f * zona.Height, zona.Bottom - f * zona.Height))
                         End Function
                Dim color As Color = If(serie.Color.IsEmpty, Color.Black, serie.Color)
                Using lapiz As New Pen(color, serie.BorderWidth), brocha As New SolidBrush(color)
                    Dim anterior As DataPoint = Nothing
                    For Each p As DataPoint In serie.Points
                        If p.IsEmpty Then
                            anterior = Nothing
                            Continue For
                        End If
                        Select Case serie.ChartType
                            Case SeriesChartType.Line
                                If anterior IsNot Nothing Then
                                    g.DrawLine(lapiz, px(anterior.XValue), py(anterior.YValues(0)), px(p.XValue), py(p.YValues(0)))
                                End If
                            Case SeriesChartType.Point
                                g.FillEllipse(brocha, px(p.XValue) - 3, py(p.YValues(0)) - 3, 6, 6)
                            Case SeriesChartType.Stock
                                g.DrawLine(lapiz, px(p.XValue), py(p.YValues.Min()), px(p.XValue), py(p.YValues.Max()))
                        End Select
                        anterior = p
                    Next
                End Using
            Next
            g.Restore(estado)
        End Sub

        ''' <summary>The axis Minimum/Maximum where set, otherwise the range of the values.</summary>
        Private Shared Sub Rango(ByVal eje As Axis, ByVal valores As IEnumerable(Of Double), ByRef min As Double, ByRef max As Double)
            Dim lista = valores.ToList()
            min = If(Not Double.IsNaN(eje.Minimum), eje.Minimum, If(lista.Count > 0, lista.Min(), 0))
            max = If(Not Double.IsNaN(eje.Maximum), eje.Maximum, If(lista.Count > 0, lista.Max(), 1))
            If max <= min Then max = min + 1
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
