' Stand-in for the enumerations of the framework chart control
' (System.Windows.Forms.DataVisualization.Charting) that the program names, with their real values.
Namespace System.Windows.Forms.DataVisualization.Charting

    ''' <summary>
    ''' Only the members the program names; the framework's enumeration has more, such as Bar and
    ''' StepLine, and so do the others here.
    ''' </summary>
    Public Enum SeriesChartType
        Point = 0
        Bubble = 2
        Line = 3
        Spline = 4
        Column = 10
        StackedColumn = 11
        StackedColumn100 = 12
        Area = 13
        SplineArea = 14
        StackedArea = 15
        Pie = 17
        Doughnut = 18
        Funnel = 33
        Pyramid = 34
    End Enum

    Public Enum ChartValueType
        Auto = 0
        DateTime = 8
    End Enum

    Public Enum AxisType
        Primary = 0
        Secondary = 1
    End Enum

    Public Enum ChartElementType
        [Nothing] = 0
        PlottingArea = 2
        DataPoint = 16
    End Enum

    Public Enum ChartColorPalette
        None = 0
        BrightPastel = 12
    End Enum

    Public Enum Docking
        Top = 0
        Right = 1
    End Enum

    Public Enum ChartDashStyle
        NotSet = 0
        Dot = 4
        Solid = 5
    End Enum

    Public Enum GradientStyle
        None = 0
        LeftRight = 1
        TopBottom = 2
    End Enum

    Public Enum LightStyle
        Simplistic = 1
        Realistic = 2
    End Enum

    Public Enum TextOrientation
        Auto = 0
        Rotated270 = 3
    End Enum

    Public Enum TickMarkStyle
        OutsideArea = 1
        InsideArea = 2
    End Enum

    Public Enum MarkerStyle
        None = 0
        Square = 1
        Circle = 2
        Cross = 5
    End Enum

    Public Enum PointSortOrder
        Ascending = 0
        Descending = 1
    End Enum

End Namespace
