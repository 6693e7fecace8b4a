' Stand-in for the chart areas, axes, legends, hit-test results and enums of the chart control
' (System.Windows.Forms.DataVisualization.Charting), used because Mono ships that assembly as a
' shell that throws. Only what CarreraSlot sets is here; these settings are kept, and Chart.vb
' draws only the axis ranges (Minimum, Maximum, IsReversed) of them.

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum ChartDashStyle
        Dash
        Solid
    End Enum

    Public Enum Docking
        Right
        Bottom
    End Enum

    Public Enum GradientStyle
        None
        LeftRight
    End Enum

    Public Enum AxisType
        Primary
        Secondary
    End Enum

    Public Enum MarkerStyle
        None
        Circle
    End Enum

    Public Enum ChartElementType
        [Nothing]
        DataPoint
    End Enum

    Public Enum ChartImageFormat
        Jpeg
        Png
        Bmp
        Tiff
        Gif
        Emf
    End Enum

    Public Class Grid
        Public Property Enabled As Boolean = True
        Public Property Interval As Double = Double.NaN
        Public Property LineDashStyle As ChartDashStyle = ChartDashStyle.Solid
        Public Property LineColor As Color = Color.Black
    End Class

    Public Class LabelStyle
        Public Property Font As Font
        Public Property Angle As Integer
    End Class

    ''' <summary>Minimum and Maximum are NaN until set; the drawing then takes the data range.</summary>
    Public Class Axis
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public Property Interval As Double
        Public Property IsReversed As Boolean
        Public Property IsInterlaced As Boolean
        Public ReadOnly Property MajorGrid As New Grid
        Public ReadOnly Property LabelStyle As New LabelStyle
    End Class

    Public Class ChartArea
        Public Property Name As String
        Public Property BackColor As Color
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
        Public ReadOnly Property AxisY2 As New Axis
    End Class

    Public Class ChartAreaCollection
        Inherits Collection(Of ChartArea)
    End Class

    Public Class LegendItem
        Public Property Name As String
        Public Property MarkerStyle As MarkerStyle
        Public Property Color As Color
        Public Property Tag As Object
    End Class

    Public Class LegendItemsCollection
        Inherits Collection(Of LegendItem)
    End Class

    Public Class Legend
        Public Property Name As String
        Public Property Docking As Docking = Docking.Right
        Public Property Alignment As StringAlignment
        Public Property BorderColor As Color
        Public Property BorderWidth As Integer = 1
        Public Property BorderDashStyle As ChartDashStyle = ChartDashStyle.Solid
        Public ReadOnly Property CustomItems As New LegendItemsCollection
    End Class

    Public Class LegendCollection
        Inherits Collection(Of Legend)
    End Class

    ''' <summary>What Chart.HitTest found under the mouse: here always nothing.</summary>
    Public Class HitTestResult
        Public Property [Object] As Object
        Public Property ChartElementType As ChartElementType = ChartElementType.Nothing
    End Class

    Public Class ToolTipEventArgs
        Inherits EventArgs

        Public ReadOnly Property HitTestResult As HitTestResult
        Public Property Text As String = ""
    End Class

End Namespace
