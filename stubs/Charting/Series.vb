' Stand-in for the series and data points of the chart control
' (System.Windows.Forms.DataVisualization.Charting), used because Mono ships that assembly as a
' shell that throws. A series keeps its points, added one by one with AddXY or filled by
' Chart.DataBind from XValueMember/YValueMembers; Chart.vb draws them.

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Point
        Line
        Stock
    End Enum

    Public Enum ChartValueType
        Auto
        [Double]
        Int32
    End Enum

    Public Class DataPoint
        Private ReadOnly propiedades As New Dictionary(Of String, String)

        ''' <summary>The X value, or the point's 1-based position when the X given is not a number.</summary>
        Friend Property XValue As Double
        ''' <summary>True when a Y value given was Nothing or DBNull: the point is not drawn.</summary>
        Friend Property IsEmpty As Boolean

        Public Property YValues As Double()
        Public Property Label As String
        Public Property LabelBackColor As Color
        Public Property Font As Font

        ''' <summary>Custom properties such as "LabelStyle", kept by name.</summary>
        Default Public Property Item(ByVal nombre As String) As String
            Get
                Dim valor As String = Nothing
                propiedades.TryGetValue(nombre, valor)
                Return valor
            End Get
            Set(ByVal value As String)
                propiedades(nombre) = value
            End Set
        End Property
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)

        ''' <summary>Appends one point and returns its index.</summary>
        Public Function AddXY(ByVal xValue As Object, ByVal ParamArray yValue As Object()) As Integer
            Dim punto As New DataPoint
            If xValue IsNot Nothing AndAlso Not TypeOf xValue Is DBNull AndAlso IsNumeric(xValue) Then
                punto.XValue = CDbl(xValue)
            Else
                punto.XValue = Count + 1
            End If
            Dim ys(yValue.Length - 1) As Double
            For i As Integer = 0 To yValue.Length - 1
                If yValue(i) Is Nothing OrElse TypeOf yValue(i) Is DBNull Then
                    punto.IsEmpty = True
                Else
                    ys(i) = CDbl(yValue(i))
                End If
            Next
            punto.YValues = ys
            Add(punto)
            Return Count - 1
        End Function
    End Class

    Public Class Series
        Public Property Name As String
        Public Property ChartArea As String
        Public Property Legend As String
        Public Property XValueMember As String = ""
        ''' <summary>One column name, or several separated by commas for charts with several Y values.</summary>
        Public Property YValueMembers As String = ""
        Public Property YValueType As ChartValueType
        Public Property ChartType As SeriesChartType = SeriesChartType.Line
        Public Property Color As Color
        Public Property BorderWidth As Integer = 1
        Public Property YAxisType As AxisType = AxisType.Primary
        Public Property IsVisibleInLegend As Boolean = True
        Public Property Enabled As Boolean = True
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    Public Class SeriesCollection
        Inherits Collection(Of Series)
    End Class

End Namespace
