' Stand-in for the enumerations of the framework chart control
' (System.Windows.Forms.DataVisualization.Charting) that the program names, with their real values.
Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Point = 0
        FastPoint = 1
        Bubble = 2
        Line = 3
        Spline = 4
        StepLine = 5
        FastLine = 6
        Bar = 7
        StackedBar = 8
        StackedBar100 = 9
        Column = 10
        StackedColumn = 11
        StackedColumn100 = 12
        Area = 13
        SplineArea = 14
        StackedArea = 15
        StackedArea100 = 16
        Pie = 17
        Doughnut = 18
        Funnel = 33
        Pyramid = 34
    End Enum

    Public Enum ChartValueType
        Auto = 0
        [Double] = 1
        [Single] = 2
        Int32 = 3
        Int64 = 4
        UInt32 = 5
        UInt64 = 6
        [String] = 7
        DateTime = 8
        [Date] = 9
        Time = 10
        DateTimeOffset = 11
    End Enum

    Public Enum AxisType
        Primary = 0
        Secondary = 1
    End Enum

    Public Enum ChartElementType
        [Nothing] = 0
        Title = 1
        PlottingArea = 2
        Axis = 3
        DataPoint = 16
        LegendArea = 18
    End Enum

    Public Enum ChartColorPalette
        None = 0
        Bright = 1
        Grayscale = 2
        Excel = 3
        Light = 4
        Pastel = 5
        EarthTones = 6
        SemiTransparent = 7
        Berry = 8
        Chocolate = 9
        Fire = 10
        SeaGreen = 11
        BrightPastel = 12
    End Enum

    Public Enum Docking
        Top = 0
        Right = 1
        Bottom = 2
        Left = 3
    End Enum

    Public Enum ChartDashStyle
        NotSet = 0
        Dash = 1
        DashDot = 2
        DashDotDot = 3
        Dot = 4
        Solid = 5
    End Enum

    Public Enum GradientStyle
        None = 0
        LeftRight = 1
        TopBottom = 2
        Center = 3
        DiagonalLeft = 4
        DiagonalRight = 5
        HorizontalCenter = 6
        VerticalCenter = 7
    End Enum

    Public Enum LightStyle
        None = 0
        Simplistic = 1
        Realistic = 2
    End Enum

    Public Enum TextOrientation
        Auto = 0
        Horizontal = 1
        Rotated90 = 2
        Rotated270 = 3
        Stacked = 4
    End Enum

    Public Enum TickMarkStyle
        None = 0
        OutsideArea = 1
        InsideArea = 2
        AcrossAxis = 3
    End Enum

    Public Enum MarkerStyle
        None = 0
        Square = 1
        Circle = 2
        Diamond = 3
        Triangle = 4
        Cross = 5
        Star4 = 6
        Star5 = 7
        Star6 = 8
        Star10 = 9
    End Enum

    Public Enum PointSortOrder
        Ascending = 0
        Descending = 1
    End Enum

End Namespace
