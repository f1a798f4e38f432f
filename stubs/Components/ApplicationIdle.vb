' Stand-in for the outside component Winforms.Components.ApplicationIdle: watches the user's
' input (keyboard and mouse) to the application and tells when it has had none for TickInterval
' (Idle), when input comes back (Activity) and when the watch is stopped (Stopped).
Imports System.ComponentModel

Namespace Winforms.Components.ApplicationIdleData

    ''' <summary>
    ''' Whether the component warns once the user has been inactive for WarnTime.
    ''' </summary>
    Public Enum WarnSettings
        IsDisabled = 0
        IsEnabledAndNotLogged = 1
    End Enum

    ''' <summary>
    ''' Arguments of Activity.
    ''' </summary>
    Public Class ActivityEventArgs
        Inherits EventArgs
    End Class

End Namespace

Namespace Winforms.Components

    Public Class ApplicationIdle
        Inherits Component
        Implements IMessageFilter

#Region "Déclarations"

        Private Const WM_KEYDOWN As Integer = &H100
        Private Const WM_SYSKEYDOWN As Integer = &H104
        Private Const WM_MOUSEMOVE As Integer = &H200
        Private Const WM_LBUTTONDOWN As Integer = &H201
        Private Const WM_RBUTTONDOWN As Integer = &H204
        Private Const WM_MBUTTONDOWN As Integer = &H207
        Private Const WM_MOUSEWHEEL As Integer = &H20A

        Private _oTickInterval As TimeSpan = TimeSpan.FromMinutes(1)
        Private _eWarnSetting As ApplicationIdleData.WarnSettings = ApplicationIdleData.WarnSettings.IsDisabled
        Private _oWarnTime As TimeSpan = TimeSpan.FromSeconds(30)
        Private WithEvents _oTimer As New Timer()
        Private _dteDerniereActivite As DateTime
        Private _oDernierePosition As Point
        Private _blnDemarre As Boolean
        Private _blnIdle As Boolean
        Private _blnAverti As Boolean

#End Region

#Region "Evénements"

        ''' <summary>Raised once the application has had no input for TickInterval.</summary>
        Public Event Idle As EventHandler

        ''' <summary>Raised by the first input after Idle.</summary>
        Public Event Activity(ByVal sender As Object, ByVal e As ApplicationIdleData.ActivityEventArgs)

        ''' <summary>Raised by Stop.</summary>
        Public Event Stopped As EventHandler

        ''' <summary>Raised once the application has had no input for WarnTime, when WarnSetting
        ''' enables the warning.</summary>
        Public Event Warn As EventHandler

#End Region

#Region "Constructeur"

        Public Sub New()
            _oTimer.Interval = 1000
        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>Time without input after which the application is idle.</summary>
        Public Property TickInterval As TimeSpan
            Get
                Return _oTickInterval
            End Get
            Set(ByVal p_value As TimeSpan)
                _oTickInterval = p_value
            End Set
        End Property

        Public Property WarnSetting As ApplicationIdleData.WarnSettings
            Get
                Return _eWarnSetting
            End Get
            Set(ByVal p_value As ApplicationIdleData.WarnSettings)
                _eWarnSetting = p_value
            End Set
        End Property

        ''' <summary>Time without input after which the warning is given.</summary>
        Public Property WarnTime As TimeSpan
            Get
                Return _oWarnTime
            End Get
            Set(ByVal p_value As TimeSpan)
                _oWarnTime = p_value
            End Set
        End Property

#End Region

#Region "Méthodes"

        ''' <summary>Starts watching: the application counts as active from now on.</summary>
        Public Sub Start()
            _dteDerniereActivite = DateTime.Now
            _oDernierePosition = Control.MousePosition
            _blnIdle = False
            _blnAverti = False
            If Not _blnDemarre Then
                Application.AddMessageFilter(Me)
                _blnDemarre = True
            End If
            _oTimer.Start()
        End Sub

        ''' <summary>Stops watching and raises Stopped.</summary>
        Public Sub [Stop]()
            _oTimer.Stop()
            If _blnDemarre Then
                Application.RemoveMessageFilter(Me)
                _blnDemarre = False
            End If
            RaiseEvent Stopped(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Any key or mouse input (a move only when the pointer really moved) is activity.</summary>
        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Select Case m.Msg
                Case WM_KEYDOWN, WM_SYSKEYDOWN, WM_LBUTTONDOWN, WM_RBUTTONDOWN, WM_MBUTTONDOWN, WM_MOUSEWHEEL
                    f_Activite()
                Case WM_MOUSEMOVE
                    If Control.MousePosition <> _oDernierePosition Then
                        _oDernierePosition = Control.MousePosition
                        f_Activite()
                    End If
            End Select
            Return False
        End Function

        Private Sub f_Activite()
            _dteDerniereActivite = DateTime.Now
            _blnAverti = False
            If _blnIdle Then
                _blnIdle = False
                RaiseEvent Activity(Me, New ApplicationIdleData.ActivityEventArgs())
            End If
        End Sub

        Private Sub _oTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _oTimer.Tick
            Dim l_oDuree As TimeSpan = DateTime.Now - _dteDerniereActivite
            If Not _blnAverti AndAlso _eWarnSetting <> ApplicationIdleData.WarnSettings.IsDisabled AndAlso l_oDuree >= _oWarnTime Then
                _blnAverti = True
                RaiseEvent Warn(Me, EventArgs.Empty)
            End If
            If Not _blnIdle AndAlso l_oDuree >= _oTickInterval Then
                _blnIdle = True
                RaiseEvent Idle(Me, EventArgs.Empty)
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal p_blnDisposing As Boolean)
            If p_blnDisposing Then
                _oTimer.Stop()
                If _blnDemarre Then Application.RemoveMessageFilter(Me)
                _blnDemarre = False
                _oTimer.Dispose()
            End If
            MyBase.Dispose(p_blnDisposing)
        End Sub

#End Region

    End Class

End Namespace
