' Shows a chart in its own window, lets callers fill it through dameElChart, and saves or copies
' it as an image. On load, each series gets a custom legend entry whose Tag holds that series, and
' clicking that entry shows or hides the series. salvarGráfico calls the save handler with both
' arguments Nothing, which the handler treats as a silent PNG save to the stored folder, named
' after the form title. A real click on the save button opens a save dialog instead. Tooltips over
' data points show their Y values.
Imports System.Windows.Forms.DataVisualization.Charting

Public Class fGraficos
    Private directorioASalvar As String

    ''' <summary>
    ''' Tit becomes the window title and also the base file name for saved images; directorio is the
    ''' folder for silent saves and the dialog's starting folder.
    ''' </summary>
    Public Sub New(ByVal Tit As String, Optional ByVal directorio As String = Nothing)
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Me.Text = Tit
        directorioASalvar = directorio

    End Sub


    Public Function dameElChart() As DataVisualization.Charting.Chart
        Return Chart1
    End Function

    ''' <summary>
    ''' Returns the title because it is the base name of the PNG just written. With no folder given,
    ''' the Nothing concatenates as an empty string, so the path starts with a backslash.
    ''' </summary>
    Public Function salvarGráfico() As String
        bSalvarGrafico_Click(Nothing, Nothing)
        Return Me.Text
    End Function

    Private Sub bSalvarGrafico_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bSalvar.Click
        ' A sender and event args that are both Nothing mark a programmatic call; a click on
        ' bSalvar supplies a sender.
        If sender Is Nothing And e Is Nothing Then
            Chart1.SaveImage(directorioASalvar + "\" + Me.Text + ".png", ChartImageFormat.Png)
        Else
            'ofrecer diálogo de guardar imagen
            Dim grabaFichero As New SaveFileDialog
            grabaFichero.Filter = "Bitmap (*.bmp)|*.bmp|JPEG (*.jpg)|*.jpg|EMF (*.emf)|*.emf|PNG (*.png)|*.png|GIF (*.gif)|*.gif|TIFF (*.tif)|*.tif"
            ' FilterIndex counts from 1, so 4 preselects the PNG entry.
            grabaFichero.FilterIndex = 4
            grabaFichero.RestoreDirectory = True
            If Not directorioASalvar Is Nothing Then
                grabaFichero.InitialDirectory = directorioASalvar
            End If
            grabaFichero.FileName = Me.Text
            If grabaFichero.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The format comes from the chosen name's ending, so "vueltas.jpg" is saved as
                ' Jpeg. A name that matches none of the endings keeps the Bmp default.
                Dim ext As ChartImageFormat = ChartImageFormat.Bmp
                If grabaFichero.FileName.EndsWith("bmp") Then
                    ext = ChartImageFormat.Bmp
                ElseIf grabaFichero.FileName.EndsWith("jpg") Then
                    ext = ChartImageFormat.Jpeg
                ElseIf grabaFichero.FileName.EndsWith("emf") Then
                    ext = ChartImageFormat.Emf
                ElseIf grabaFichero.FileName.EndsWith("gif") Then
                    ext = ChartImageFormat.Gif
                ElseIf grabaFichero.FileName.EndsWith("png") Then
                    ext = ChartImageFormat.Png
                ElseIf grabaFichero.FileName.EndsWith("tif") Then
                    ext = ChartImageFormat.Tiff
                End If
                Chart1.SaveImage(grabaFichero.FileName, ext)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each series' automatic legend entry is hidden and replaced by a custom item in the first
    ''' legend only. Series added after Load get no clickable entry.
    ''' </summary>
    Private Sub fGraficos_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim serieI As Series
        For i As Integer = 0 To Me.Chart1.Series.Count - 1
            serieI = Me.Chart1.Series(i)
            serieI.IsVisibleInLegend = False
            Dim Item As New LegendItem
            Item.Name = serieI.Name
            Item.MarkerStyle = MarkerStyle.Circle
            Item.Color = serieI.Color
            Item.Tag = serieI
            Me.Chart1.Legends(0).CustomItems.Add(Item)
        Next i
    End Sub

    Private Sub Chart1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Chart1.MouseDown
        Dim hti As HitTestResult = Chart1.HitTest(e.X, e.Y)

        ' The hit test finds the element under the cursor, and only legend items react. Disabling
        ' a series removes it from the plot, but its custom legend item stays, so a second click
        ' brings it back.
        If (hti IsNot Nothing) And (hti.Object IsNot Nothing) AndAlso (TypeOf hti.Object Is LegendItem) Then
            Dim Item As LegendItem = CType(hti.Object, LegendItem)
            Dim serieI As Series = CType(Item.Tag, Series)
            If (serieI IsNot Nothing) Then
                If serieI.Enabled Then
                    serieI.Enabled = False
                Else
                    serieI.Enabled = True
                End If
            End If
        End If

    End Sub


    Private Sub bCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bCopy.Click

        ' save chart as an image to a memory stream
        Dim stream As New System.IO.MemoryStream()
        ' The chart is rendered to memory and reloaded as a Bitmap so the clipboard receives an
        ' image object rather than a file.
        Chart1.SaveImage(stream, System.Drawing.Imaging.ImageFormat.Bmp)

        ' create a bitmap using the memory stream
        Dim bitmap As New System.Drawing.Bitmap(stream)

        ' set the bitmap as the data to be set to the clip board
        Clipboard.SetDataObject(bitmap)
    End Sub

    Private Sub Chart1_GetToolTipText(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataVisualization.Charting.ToolTipEventArgs) Handles Chart1.GetToolTipText
        Select Case e.HitTestResult.ChartElementType

            Case ChartElementType.DataPoint
                Dim Value As Object = e.HitTestResult.Object
                If TypeOf Value Is DataPoint Then
                    Dim DataPoint As DataPoint = Value
                    ' A single Y value shows as "Y = 7". With more values, only the first two are
                    ' shown as a pair, for example "Y = (3, 5)".
                    If DataPoint.YValues.Count() = 1 Then
                        e.Text = "Y = " & DataPoint.YValues(0)
                    Else
                        e.Text = "Y = (" & DataPoint.YValues(0) & ", " & DataPoint.YValues(1) & ")"
                    End If

                End If

        End Select

    End Sub
End Class
