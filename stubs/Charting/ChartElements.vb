' Stand-in for the elements of the framework chart control
' (System.Windows.Forms.DataVisualization.Charting): areas and their axes, series and their
' points, titles, legends, annotations, and the named collections that hold them. They keep what
' the program sets; Chart draws them.
Imports System.Collections.ObjectModel

Namespace System.Windows.Forms.DataVisualization.Charting

#Region "Collections"

    ''' <summary>
    ''' Element of a chart known by its name (area, series, title, legend, annotation).
    ''' </summary>
    Public MustInherit Class ChartNamedElement
        Public Property Name As String = String.Empty
    End Class

    ''' <summary>
    ''' Named elements of a chart: an element added without a name gets the first free one of its
    ''' kind ("ChartArea1", "Series1"...), and can be read back by its name.
    ''' </summary>
    Public Class ChartNamedElementCollection(Of T As ChartNamedElement)
        Inherits Collection(Of T)

        Private ReadOnly _strPrefixe As String

        Friend Sub New(ByVal p_strPrefixe As String)
            _strPrefixe = p_strPrefixe
        End Sub

        Default Public Overloads Property Item(ByVal p_strNom As String) As T
            Get
                Dim l_oElement As T = FindByName(p_strNom)
                If l_oElement Is Nothing Then Throw New ArgumentException("Aucun élément nommé '" & p_strNom & "'.")
                Return l_oElement
            End Get
            Set(ByVal value As T)
                Me(IndexOf(Me(p_strNom))) = value
            End Set
        End Property

        Public Function FindByName(ByVal p_strNom As String) As T
            Return Me.FirstOrDefault(Function(e) e.Name = p_strNom)
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            If String.IsNullOrEmpty(item.Name) Then
                Dim l_intNumero As Integer = 1
                While FindByName(_strPrefixe & l_intNumero.ToString) IsNot Nothing
                    l_intNumero += 1
                End While
                item.Name = _strPrefixe & l_intNumero.ToString
            End If
            ' A name that another element of the collection already uses is accepted here without
            ' any check, whereas the framework collection rejects a duplicate name with an
            ' ArgumentException.
            MyBase.InsertItem(index, item)
        End Sub

    End Class

    ''' <summary>
    ''' Custom properties (name=value) of a series or a point, read and written by name.
    ''' </summary>
    Public MustInherit Class DataPointCustomProperties
        Inherits ChartNamedElement

        Private ReadOnly _dicProprietes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Value of a custom property; an empty text when it was never set.</summary>
        Default Public Property Item(ByVal p_strNom As String) As String
            Get
                Dim l_strValeur As String = Nothing
                If _dicProprietes.TryGetValue(p_strNom, l_strValeur) Then Return l_strValeur
                Return String.Empty
            End Get
            Set(ByVal value As String)
                _dicProprietes(p_strNom) = value
            End Set
        End Property

        Public Property Label As String = String.Empty
        Public Property LabelBorderColor As Color = Color.Empty
        Public Property LabelBorderWidth As Integer = 1
        Public Property LabelBorderDashStyle As ChartDashStyle = ChartDashStyle.Solid
        Public Property Color As Color = Color.Empty
        Public Property AxisLabel As String = String.Empty

    End Class

#End Region

#Region "Zones et axes"

    Public Class ChartArea
        Inherits ChartNamedElement

        Public Sub New()
            AxisX = New Axis(True)
            AxisY = New Axis(False)
            AxisY2 = New Axis(False)
        End Sub

        Public ReadOnly Property AxisX As Axis
        Public ReadOnly Property AxisY As Axis
        Public ReadOnly Property AxisY2 As Axis
        Public ReadOnly Property Area3DStyle As New ChartArea3DStyle
        Public Property BackColor As Color = Color.Empty
        Public Property BackSecondaryColor As Color = Color.Empty
        Public Property BackGradientStyle As GradientStyle = GradientStyle.None
    End Class

    Public Class ChartArea3DStyle
        Public Property Enable3D As Boolean
        Public Property IsRightAngleAxes As Boolean = True
        Public Property LightStyle As LightStyle = LightStyle.Simplistic
        Public Property Rotation As Integer = 30
        Public Property Perspective As Integer
        Public Property Inclination As Integer = 30
    End Class

    ''' <summary>
    ''' Axis of an area: title, label format and angle, grid, tick marks, bounds (NaN: computed from
    ''' the points), interval (0 or NaN: computed) and its labels.
    ''' </summary>
    Public Class Axis
        Friend ReadOnly EstHorizontal As Boolean

        Friend Sub New(ByVal p_blnHorizontal As Boolean)
            EstHorizontal = p_blnHorizontal
        End Sub

        Public Property Title As String = String.Empty
        Public Property TitleFont As Font = New Font("Microsoft Sans Serif", 8)
        Public Property TitleForeColor As Color = Color.Black
        Public Property TextOrientation As TextOrientation = TextOrientation.Auto
        Public Property Interval As Double = 0
        Public Property Maximum As Double = Double.NaN
        Public Property Minimum As Double = Double.NaN
        Public ReadOnly Property LabelStyle As New LabelStyle
        Public ReadOnly Property MajorGrid As New Grid
        Public ReadOnly Property MinorTickMark As New TickMark
        Public ReadOnly Property CustomLabels As New ChartNamedElementCollection(Of CustomLabel)("CustomLabel")
    End Class

    Public Class LabelStyle
        Public Property Angle As Integer
        Public Property Format As String = String.Empty
        Public Property Enabled As Boolean = True
        Public Property Font As Font = New Font("Microsoft Sans Serif", 8)
        Public Property ForeColor As Color = Color.Black
    End Class

    Public Class Grid
        Public Property Enabled As Boolean = True
        Public Property LineDashStyle As ChartDashStyle = ChartDashStyle.Solid
    End Class

    Public Class TickMark
        Public Property Enabled As Boolean
        Public Property TickMarkStyle As TickMarkStyle = TickMarkStyle.OutsideArea
    End Class

    ''' <summary>
    ''' Label of an axis between two positions. Labels the chart computes itself are refreshed at
    ''' each drawing; those the program adds stay.
    ''' </summary>
    Public Class CustomLabel
        Inherits ChartNamedElement

        Friend Calculee As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The label row and mark style arguments are ignored in this stub, whereas the framework
        ''' constructor stores them in the label's RowIndex and LabelMark.
        ''' </summary>
        Public Sub New(ByVal p_dblDebut As Double, ByVal p_dblFin As Double, ByVal p_strTexte As String, ByVal p_intLigne As Integer, ByVal p_eMarque As Integer)
            FromPosition = p_dblDebut
            ToPosition = p_dblFin
            Text = p_strTexte
        End Sub

        Public Property FromPosition As Double
        Public Property ToPosition As Double
        Public Property Text As String = String.Empty
        Public Property ForeColor As Color = Color.Black
    End Class

#End Region

#Region "Séries et points"

    Public Class Series
        Inherits DataPointCustomProperties

        Public Sub New()
            Points = New DataPointCollection
        End Sub

        Public Sub New(ByVal p_strNom As String)
            Me.New()
            Name = p_strNom
        End Sub

        Public ReadOnly Property Points As DataPointCollection
        Public Property ChartArea As String = String.Empty
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property BorderWidth As Integer = 1
        Public Property BorderColor As Color = Color.Empty
        Public Property MarkerStyle As MarkerStyle = MarkerStyle.None
        Public Property MarkerSize As Integer = 5
        Public Property LegendText As String = String.Empty
        Public Property Enabled As Boolean = True
        Public Property YAxisType As AxisType = AxisType.Primary
        Public Property XValueType As ChartValueType = ChartValueType.Auto
        Public Property YValueType As ChartValueType = ChartValueType.Auto
    End Class

    Public Class DataPoint
        Inherits DataPointCustomProperties

        Public Sub New()
        End Sub

        Public Sub New(ByVal p_dblX As Double, ByVal p_dblY As Double)
            XValue = p_dblX
            YValues = New Double() {p_dblY}
        End Sub

        Public Property XValue As Double
        Public Property YValues As Double() = New Double() {0}
    End Class

    ''' <summary>
    ''' Points of a series. A text X value becomes the point's axis label and its X the point's
    ''' rank (1, 2...); a date becomes its OLE date.
    ''' </summary>
    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)

        Public Function AddXY(ByVal p_oX As Object, ByVal ParamArray p_tabY() As Object) As Integer
            Dim l_oPoint As New DataPoint
            If TypeOf p_oX Is String Then
                l_oPoint.AxisLabel = CStr(p_oX)
                l_oPoint.XValue = Count + 1
            Else
                l_oPoint.XValue = f_Nombre(p_oX)
            End If
            l_oPoint.YValues = p_tabY.Select(Function(y) f_Nombre(y)).ToArray
            Add(l_oPoint)
            Return Count - 1
        End Function

        Public Function AddY(ByVal ParamArray p_tabY() As Object) As Integer
            Dim l_oPoint As New DataPoint
            l_oPoint.XValue = 0
            l_oPoint.YValues = p_tabY.Select(Function(y) f_Nombre(y)).ToArray
            Add(l_oPoint)
            Return Count - 1
        End Function

        Friend Shared Function f_Nombre(ByVal p_oValeur As Object) As Double
            If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return 0
            If TypeOf p_oValeur Is Date Then Return CDate(p_oValeur).ToOADate
            Return Convert.ToDouble(p_oValeur)
        End Function

    End Class

#End Region

#Region "Titres, légendes, annotations"

    Public Class ElementPosition
        Public Sub New()
        End Sub

        Public Sub New(ByVal p_sngX As Single, ByVal p_sngY As Single, ByVal p_sngLargeur As Single, ByVal p_sngHauteur As Single)
            X = p_sngX
            Y = p_sngY
            Width = p_sngLargeur
            Height = p_sngHauteur
        End Sub

        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single
    End Class

    Public Class Title
        Inherits ChartNamedElement

        Public Sub New()
        End Sub

        Public Sub New(ByVal p_strTexte As String)
            Text = p_strTexte
        End Sub

        Public Property Text As String = String.Empty
        Public Property Font As Font = New Font("Microsoft Sans Serif", 8)
        Public Property ForeColor As Color = Color.Black
        Public Property BackColor As Color = Color.Empty
        Public Property BackSecondaryColor As Color = Color.Empty
        Public Property BackGradientStyle As GradientStyle = GradientStyle.None
        Public Property DockedToChartArea As String = String.Empty
        Public Property IsDockedInsideChartArea As Boolean = True
        Public Property Docking As Docking = Docking.Top
    End Class

    Public Class Legend
        Inherits ChartNamedElement

        Public Property DockedToChartArea As String = String.Empty
        Public Property Docking As Docking = Docking.Right
        Public Property IsDockedInsideChartArea As Boolean = True
        Public Property BorderWidth As Integer = 1
        Public Property BorderColor As Color = Color.Empty
        Public Property BorderDashStyle As ChartDashStyle = ChartDashStyle.NotSet
        Public Property Position As New ElementPosition
        Public Property Font As Font = New Font("Microsoft Sans Serif", 8)
        Public Property Enabled As Boolean = True
    End Class

    Public MustInherit Class Annotation
        Inherits ChartNamedElement

        Public Property Text As String = String.Empty
        Public Property BackColor As Color = Color.Empty
        Public Property ForeColor As Color = Color.Black
        Public Property ClipToChartArea As String = String.Empty
        Public Property AnchorDataPoint As DataPoint
        Public Property Y As Double = Double.NaN
        Public Property AnchorOffsetY As Double
        Public Property Font As Font = New Font("Microsoft Sans Serif", 8)
    End Class

    Public Class RectangleAnnotation
        Inherits Annotation
    End Class

#End Region

End Namespace
