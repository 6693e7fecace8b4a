' Stand-in for Microsoft Excel and its interop assembly (Microsoft.Office.Interop.Excel and the
' MsoTriState enum of Microsoft.Office.Core), used because neither Excel nor the interop assembly
' can be had on this machine and Mono has no COM. Mono's CreateObject("Excel.Application") makes an
' instance of the class carrying that ProgId, so the reports get this plain workbook: it keeps the
' sheets (names, order) and the values and formula text written to cells and returns them when read;
' formatting, borders, merges, pictures, charts, AutoFit and Sort are accepted and not done (no
' formula evaluation, no sorting, no drawing). Setting UserControl = True prints every sheet's
' non-empty cells to standard output, one "Sheet!A1<TAB>value" line each.
' Only the types, members and enum values the program calls are here.

Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Core

    ''' <summary>
    ''' Models Excel as a tree the reports walk down: Application owns Workbooks, each Workbook owns
    ''' its Worksheets, and a Range holds only a sheet and its corner coordinates, so every write
    ''' lands in that sheet's cell dictionary and every read comes back from it.
    ''' </summary>
    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

End Namespace

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlVAlign
        xlVAlignCenter = -4108
    End Enum

    Public Enum XlHAlign
        xlHAlignRight = -4152
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
    End Enum

    Public Enum XlBorderWeight
        xlThin = 2
        xlThick = 4
    End Enum

    Public Enum XlColorIndex
        xlColorIndexAutomatic = -4105
    End Enum

    Public Enum XlSortOrder
        xlAscending = 1
        xlDescending = 2
    End Enum

    Public Enum XlYesNoGuess
        xlYes = 1
        xlNo = 2
    End Enum

    Public Enum XlSortOrientation
        xlSortColumns = 1
        xlSortRows = 2
    End Enum

    Public Enum XlSortMethod
        xlPinYin = 1
    End Enum

    Public Enum XlSortDataOption
        xlSortNormal = 0
    End Enum

    Public Enum XlChartType
        xlLine = 4
    End Enum

    Public Enum XlRowCol
        xlRows = 1
        xlColumns = 2
    End Enum

    Public Enum XlAxisType
        xlValue = 2
    End Enum

    Public Enum XlAxisGroup
        xlPrimary = 1
    End Enum

    Public Enum XlChartLocation
        xlLocationAsObject = 2
    End Enum

    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks

        Private _userControl As Boolean
        ''' <summary>The reports set this last, handing the workbook to the user: the cells are printed then.</summary>
        Public Property UserControl As Boolean
            Get
                Return _userControl
            End Get
            Set(value As Boolean)
                _userControl = value
                If value Then
                    For Each wb In Workbooks.lista
                        wb.Imprimir(Console.Out)
                    Next
                    Console.Out.Flush()
                End If
            End Set
        End Property
    End Class

    Public Class Workbooks
        Friend ReadOnly lista As New List(Of Workbook)

        Public Function Add(Optional Template As Object = Nothing) As Workbook
            Dim wb As New Workbook()
            lista.Add(wb)
            Return wb
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly hojas As New List(Of Worksheet)
        Friend activa As Worksheet
        Friend hojasCreadas As Integer = 0

        Public ReadOnly Property Worksheets As Sheets
        Public ReadOnly Property Charts As Charts

        Friend Sub New()
            Worksheets = New Sheets(Me)
            Charts = New Charts(Me)
            Worksheets.Add()
        End Sub

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return activa
            End Get
        End Property

        Friend Function Hoja(nombre As String) As Worksheet
            Return hojas.FirstOrDefault(Function(h) String.Equals(h.Name, nombre, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Sub Imprimir(salida As IO.TextWriter)
            For Each h In hojas
                For Each par In h.celdas
                    Dim fila As Integer = CInt(par.Key \ Range.ClaveCol)
                    Dim col As Integer = CInt(par.Key Mod Range.ClaveCol)
                    salida.WriteLine(h.Name & "!" & Range.NombreColumna(col) & fila.ToString() & vbTab &
                                     Convert.ToString(par.Value, CultureInfo.InvariantCulture))
                Next
            Next
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly libro As Workbook

        Friend Sub New(wb As Workbook)
            libro = wb
        End Sub

        ''' <summary>Like Excel with no arguments: the new sheet goes before the active one and becomes active.</summary>
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing,
                            Optional Count As Object = Nothing, Optional Type As Object = Nothing) As Object
            ' Before, After, Count and Type are ignored: each call adds exactly one worksheet,
            ' placed before the active one, where Excel honours those arguments.
            libro.hojasCreadas += 1
            Dim h As New Worksheet(libro, "Sheet" & libro.hojasCreadas.ToString())
            Dim pos As Integer = If(libro.activa Is Nothing, 0, libro.hojas.IndexOf(libro.activa))
            libro.hojas.Insert(pos, h)
            libro.activa = h
            Return h
        End Function
    End Class

    Public Class Worksheet
        Private ReadOnly libro As Workbook
        Private _name As String
        ' Cell contents keyed by row * Range.ClaveCol + column, so they come out in row order.
        Friend ReadOnly celdas As New SortedDictionary(Of Long, Object)
        Public ReadOnly Property Shapes As New Shapes

        Friend Sub New(wb As Workbook, nombre As String)
            libro = wb
            _name = nombre
        End Sub

        ''' <summary>Excel refuses a name another sheet has (ignoring case) or one with : \ / ? * [ ].</summary>
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                Dim otra = libro.Hoja(value)
                If (otra IsNot Nothing AndAlso otra IsNot Me) OrElse value = "" OrElse value.Length > 31 OrElse
                        value.IndexOfAny(":\/?*[]".ToCharArray()) >= 0 Then
                    Throw New COMException("No se puede cambiar el nombre de una hoja por el de otra hoja, un objeto o un nombre no válido: " & value)
                End If
                _name = value
            End Set
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return libro
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, Excel.Range.MaxFila, Excel.Range.MaxCol, Excel.Range.Tipo.Celdas)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, Excel.Range.MaxFila, Excel.Range.MaxCol, Excel.Range.Tipo.Filas)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, Excel.Range.MaxFila, Excel.Range.MaxCol, Excel.Range.Tipo.Columnas)
            End Get
        End Property

        ''' <summary>Cell1 is an address such as "B2" or "B2:L2"; a second address widens the range to cover both.</summary>
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                ' Only A1-style cell addresses parse; whole-column, whole-row and named
                ' references, which Excel accepts, raise COMException here.
                Dim r = Excel.Range.Parse(Me, CStr(Cell1))
                If Not Excel.Range.Falta(Cell2) Then
                    Dim r2 = Excel.Range.Parse(Me, CStr(Cell2))
                    r = New Range(Me, Math.Min(r.f1, r2.f1), Math.Min(r.c1, r2.c1), Math.Max(r.f2, r2.f2), Math.Max(r.c2, r2.c2), Excel.Range.Tipo.Celdas)
                End If
                Return r
            End Get
        End Property
    End Class

    Public Class Range
        Friend Const MaxFila As Integer = 1048576
        Friend Const MaxCol As Integer = 16384
        Friend Const ClaveCol As Long = 16385

        Friend Enum Tipo
            Celdas
            Filas
            Columnas
        End Enum

        Private ReadOnly hoja As Worksheet
        Friend ReadOnly f1, c1, f2, c2 As Integer
        Private ReadOnly modo As Tipo

        Friend Sub New(h As Worksheet, fila1 As Integer, col1 As Integer, fila2 As Integer, col2 As Integer, m As Tipo)
            hoja = h : f1 = fila1 : c1 = col1 : f2 = fila2 : c2 = col2 : modo = m
        End Sub

        ''' <summary>(row, column) is a cell relative to the range's top left, the column a number or letters;
        ''' a single index is the nth row on Rows, the nth column on Columns, else the nth cell.</summary>
        Default Public Property _Default(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                Return Item(RowIndex, ColumnIndex)
            End Get
            Set(value As Object)
                Item(RowIndex, ColumnIndex).Value = value
            End Set
        End Property

        ''' <summary>
        ''' There is no bounds check: an index that lands outside the sheet gives a range past the
        ''' sheet's limits, where Excel raises an error.
        ''' </summary>
        Private Function Item(RowIndex As Object, ColumnIndex As Object) As Range
            Dim n As Integer = CInt(RowIndex)
            If Falta(ColumnIndex) Then
                Select Case modo
                    Case Tipo.Filas
                        Return New Range(hoja, f1 + n - 1, c1, f1 + n - 1, c2, Tipo.Celdas)
                    Case Tipo.Columnas
                        Return New Range(hoja, f1, c1 + n - 1, f2, c1 + n - 1, Tipo.Celdas)
                    Case Else
                        Dim ancho As Integer = c2 - c1 + 1
                        Dim f = f1 + (n - 1) \ ancho, c = c1 + (n - 1) Mod ancho
                        Return New Range(hoja, f, c, f, c, Tipo.Celdas)
                End Select
            End If
            Dim col As Integer = If(TypeOf ColumnIndex Is String, NumeroColumna(CStr(ColumnIndex)), CInt(ColumnIndex))
            Return New Range(hoja, f1 + n - 1, c1 + col - 1, f1 + n - 1, c1 + col - 1, Tipo.Celdas)
        End Function

        ''' <summary>What was written to the top-left cell, or Nothing when it is empty.</summary>
        Public Property Value As Object
            Get
                ' Unlike Excel, a multi-cell range gives only its top-left value, not an array,
                ' and a cell written through Formula gives back the formula text, not its result.
                Dim v As Object = Nothing
                hoja.celdas.TryGetValue(Clave(f1, c1), v)
                Return v
            End Get
            Set(value As Object)
                For f = f1 To f2
                    For c = c1 To c2
                        Guardar(f, c, value)
                    Next
                Next
            End Set
        End Property

        ''' <summary>A formula written to several cells is adjusted for each, like Excel: relative
        ''' references move with the cell's offset from the top left, $ references stay.</summary>
        Public Property Formula As Object
            Get
                Return Value
            End Get
            Set(value As Object)
                For f = f1 To f2
                    For c = c1 To c2
                        Dim v As Object = value
                        If TypeOf value Is String AndAlso CStr(value).StartsWith("=") Then
                            v = Desplazar(CStr(value), f - f1, c - c1)
                        End If
                        Guardar(f, c, v)
                    Next
                Next
            End Set
        End Property

        Private Sub Guardar(f As Integer, c As Integer, v As Object)
            ' Excel keeps text typed after an apostrophe without it, and an empty string clears the cell.
            If TypeOf v Is String AndAlso CStr(v).StartsWith("'") Then v = CStr(v).Substring(1)
            If v Is Nothing OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then
                hoja.celdas.Remove(Clave(f, c))
            Else
                ' Values are stored as given, so a string such as "12" stays text; Excel turns
                ' numeric text assigned to a General cell into a number.
                hoja.celdas(Clave(f, c)) = v
            End If
        End Sub

        Private Shared ReadOnly referencia As New Regex("(?<![A-Za-z0-9_])(\$?)([A-Z]{1,3})(\$?)([0-9]+)(?![0-9A-Za-z_(])")

        ''' <summary>
        ''' Every match of the pattern shifts, including cell-like text inside quoted strings, and
        ''' lower-case references are not matched; Excel leaves quoted text alone and adjusts
        ''' lower-case references too.
        ''' </summary>
        Private Shared Function Desplazar(formula As String, df As Integer, dc As Integer) As String
            Return referencia.Replace(formula,
                Function(m)
                    Dim c = NumeroColumna(m.Groups(2).Value), f = CInt(m.Groups(4).Value)
                    If m.Groups(1).Value = "" Then c += dc
                    If m.Groups(3).Value = "" Then f += df
                    Return m.Groups(1).Value & NombreColumna(c) & m.Groups(3).Value & f.ToString()
                End Function)
        End Function

        Public Function Resize(Optional RowSize As Object = Nothing, Optional ColumnSize As Object = Nothing) As Range
            Dim filas = If(Falta(RowSize), f2 - f1 + 1, CInt(RowSize))
            Dim cols = If(Falta(ColumnSize), c2 - c1 + 1, CInt(ColumnSize))
            Return New Range(hoja, f1, c1, f1 + filas - 1, c1 + cols - 1, Tipo.Celdas)
        End Function

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(hoja, f1, c1, f2, c2, Tipo.Columnas)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(hoja, 1, c1, MaxFila, c2, Tipo.Celdas)
            End Get
        End Property

        ' Positions in points with Excel's standard row height and column width.
        Public ReadOnly Property Left As Object
            Get
                Return (c1 - 1) * 48.0
            End Get
        End Property

        Public ReadOnly Property Top As Object
            Get
                Return (f1 - 1) * 15.0
            End Get
        End Property

        ' Format only: kept on this object, not drawn.
        Public Property NumberFormat As Object
        Public Property HorizontalAlignment As Object
        Public ReadOnly Property Font As New Font
        Public ReadOnly Property Interior As New Interior
        Public ReadOnly Property Borders As New Borders

        Public Function Merge(Optional Across As Object = Nothing) As Object
            Return Nothing
        End Function

        Public Function BorderAround(Optional LineStyle As Object = Nothing,
                                     Optional Weight As XlBorderWeight = XlBorderWeight.xlThin,
                                     Optional ColorIndex As XlColorIndex = XlColorIndex.xlColorIndexAutomatic,
                                     Optional Color As Object = Nothing) As Object
            Return Nothing
        End Function

        Public Function AutoFit() As Object
            Return Nothing
        End Function

        ''' <summary>Accepted and not done: the rows stay as they were written.</summary>
        Public Function Sort(Optional Key1 As Object = Nothing, Optional Order1 As XlSortOrder = XlSortOrder.xlAscending,
                             Optional Key2 As Object = Nothing, Optional Type As Object = Nothing,
                             Optional Order2 As XlSortOrder = XlSortOrder.xlAscending, Optional Key3 As Object = Nothing,
                             Optional Order3 As XlSortOrder = XlSortOrder.xlAscending, Optional Header As XlYesNoGuess = XlYesNoGuess.xlNo,
                             Optional OrderCustom As Object = Nothing, Optional MatchCase As Object = Nothing,
                             Optional Orientation As XlSortOrientation = XlSortOrientation.xlSortRows,
                             Optional SortMethod As XlSortMethod = XlSortMethod.xlPinYin,
                             Optional DataOption1 As XlSortDataOption = XlSortDataOption.xlSortNormal,
                             Optional DataOption2 As XlSortDataOption = XlSortDataOption.xlSortNormal,
                             Optional DataOption3 As XlSortDataOption = XlSortDataOption.xlSortNormal) As Object
            Return Nothing
        End Function

        Friend Shared Function Falta(o As Object) As Boolean
            Return o Is Nothing OrElse TypeOf o Is Global.System.Reflection.Missing
        End Function

        Friend Shared Function Clave(f As Integer, c As Integer) As Long
            Return f * ClaveCol + c
        End Function

        Friend Shared Function NumeroColumna(letras As String) As Integer
            Dim n As Integer = 0
            For Each ch In letras.ToUpperInvariant()
                n = n * 26 + (AscW(ch) - AscW("A"c) + 1)
            Next
            Return n
        End Function

        Friend Shared Function NombreColumna(n As Integer) As String
            Dim s As String = ""
            While n > 0
                s = ChrW(AscW("A"c) + (n - 1) Mod 26) & s
                n = (n - 1) \ 26
            End While
            Return s
        End Function

        Private Shared ReadOnly direccion As New Regex("^\$?([A-Za-z]{1,3})\$?([0-9]+)$")

        ''' <summary>"B2" or "B2:L2" (with or without $).</summary>
        Friend Shared Function Parse(h As Worksheet, texto As String) As Range
            Dim partes = texto.Split(":"c)
            Dim esquinas As New List(Of Integer())
            For Each p In partes
                Dim m = direccion.Match(p.Trim())
                If Not m.Success Then Throw New COMException("Dirección de rango no válida: " & texto)
                esquinas.Add({CInt(m.Groups(2).Value), NumeroColumna(m.Groups(1).Value)})
            Next
            Dim a = esquinas(0), b = esquinas(esquinas.Count - 1)
            Return New Range(h, Math.Min(a(0), b(0)), Math.Min(a(1), b(1)), Math.Max(a(0), b(0)), Math.Max(a(1), b(1)), Tipo.Celdas)
        End Function
    End Class

    Public Class Font
        Public Property Bold As Object
        Public Property Size As Object
    End Class

    Public Class Interior
        Public Property Color As Object
    End Class

    Public Class Borders
        Public Property LineStyle As Object
        Public Property Weight As Object
    End Class

    Public Class Shapes
        Friend ReadOnly lista As New List(Of Shape)

        Public Function AddPicture(Filename As String, LinkToFile As Microsoft.Office.Core.MsoTriState,
                                   SaveWithDocument As Microsoft.Office.Core.MsoTriState,
                                   Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            ' The file is never opened, so a missing picture raises nothing, and a Width or Height
            ' of -1, which Excel reads as the picture's own size, is kept as -1.
            Dim s As New Shape With {.Name = "Picture " & (lista.Count + 1).ToString(), .Left = Left, .Top = Top, .Width = Width, .Height = Height}
            lista.Add(s)
            Return s
        End Function

        ''' <summary>
        ''' Lookup is by name only: a numeric index such as 1 is compared as the text "1" and
        ''' throws, where Excel also accepts a position.
        ''' </summary>
        Public Function Item(Index As Object) As Shape
            Dim s = lista.FirstOrDefault(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
            If s Is Nothing Then Throw New COMException("No se encontró el elemento con el nombre especificado: " & CStr(Index))
            Return s
        End Function
    End Class

    Public Class Shape
        Public Property Name As String
        Public Property Top As Single
        Public Property Left As Single
        Public Property Height As Single
        Public Property Width As Single
    End Class

    Public Class Charts
        Private ReadOnly libro As Workbook

        Friend Sub New(wb As Workbook)
            libro = wb
        End Sub

        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing,
                            Optional Count As Object = Nothing) As Chart
            ' The chart is not added to the workbook, and no chart sheet appears or becomes
            ' active, unlike Excel's Charts.Add.
            Return New Chart(libro)
        End Function
    End Class

    ''' <summary>Nothing is drawn; only the embedded chart's shape name is kept, since the program looks it up.</summary>
    Public Class Chart
        Private ReadOnly libro As Workbook
        Private ReadOnly series As New Dictionary(Of Integer, Series)

        Friend Sub New(wb As Workbook)
            libro = wb
        End Sub

        Public Function ChartWizard(Optional Source As Object = Nothing, Optional Gallery As Object = Nothing,
                                    Optional Format As Object = Nothing, Optional PlotBy As Object = Nothing,
                                    Optional CategoryLabels As Object = Nothing, Optional SeriesLabels As Object = Nothing,
                                    Optional HasLegend As Object = Nothing, Optional Title As Object = Nothing,
                                    Optional CategoryTitle As Object = Nothing, Optional ValueTitle As Object = Nothing,
                                    Optional ExtraTitle As Object = Nothing) As Object
            Return Nothing
        End Function

        Public Function SeriesCollection(Optional Index As Object = Nothing) As Object
            Dim i As Integer = If(Range.Falta(Index), 1, CInt(Index))
            ' A series is made on first request, where Excel raises an error for an index past the
            ' existing series.
            If Not series.ContainsKey(i) Then series(i) = New Series()
            Return series(i)
        End Function

        Public Function Axes(Optional Type As Object = Nothing, Optional AxisGroup As XlAxisGroup = XlAxisGroup.xlPrimary) As Object
            ' Type is ignored and each call returns a new Axis, so settings such as
            ' ReversePlotOrder are not kept between calls.
            Return New Axis()
        End Function

        ''' <summary>As an object in the named sheet the chart becomes the shape "Chart n", n counting that sheet's shapes.</summary>
        Public Function Location(Where As XlChartLocation, Optional Name As Object = Nothing) As Chart
            ' Where is ignored, and a Name that matches no sheet leaves hoja as Nothing, so the
            ' next line throws NullReferenceException instead of Excel's error.
            Dim hoja = libro.Hoja(CStr(Name))
            hoja.Shapes.lista.Add(New Shape With {.Name = "Chart " & (hoja.Shapes.lista.Count + 1).ToString()})
            Return Me
        End Function
    End Class

    Public Class Series
        Public Property Name As String
        Public Property XValues As Object
    End Class

    Public Class Axis
        Public Property ReversePlotOrder As Boolean
    End Class

End Namespace
