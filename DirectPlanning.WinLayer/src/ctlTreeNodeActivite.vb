Imports System.ComponentModel
Imports VSOrdo3.m_Tools

<Serializable()> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ctlTreeNodeActivite
  Inherits TreeNode
  Implements IDisposable

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    components = New System.ComponentModel.Container
  End Sub

  Private _Cod_Ressource As String
  Public Property Cod_Ressource() As String
    Get
      Return _Cod_Ressource
    End Get
    Set(ByVal value As String)
      _Cod_Ressource = value
    End Set
  End Property
  Private _strCodeUnite_Oeuvre As String
  Public Property Id_Unite_Oeuvre() As String
    Get
      Return _strCodeUnite_Oeuvre
    End Get
    Set(ByVal value As String)
      _strCodeUnite_Oeuvre = value
    End Set
  End Property

  Private _Cadence_Moyenne_Ressource As Int32
  Public Property Cadence_Moyenne_Ressource() As Int32
    Get
      Return _Cadence_Moyenne_Ressource
    End Get
    Set(ByVal value As Int32)
      _Cadence_Moyenne_Ressource = value
    End Set
  End Property

  Private _Duree_Reglage_Ressource As Int32
  Public Property Duree_Reglage_Ressource() As Int32
    Get
      Return _Duree_Reglage_Ressource
    End Get
    Set(ByVal value As Int32)
      _Duree_Reglage_Ressource = value
    End Set
  End Property

  Public Overrides Function Clone() As Object
    ' TreeNode.Clone builds a node of this derived type but copies only TreeNode state, so the
    ' four activity values must be copied here or the clone loses them.
    Dim ctlclone As Object = MyBase.Clone
    ' These assignments are late-bound through Object, so the names are matched at run time
    ' without regard to case; renaming a property compiles but fails only when Clone runs.
    ctlclone.cod_ressource = Cod_Ressource
    ctlclone.id_unite_oeuvre = Id_Unite_Oeuvre
    ctlclone.cadence_moyenne_ressource = Cadence_Moyenne_Ressource
    ctlclone.duree_reglage_ressource = Duree_Reglage_Ressource
    Return ctlclone
  End Function

  Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()
    ' Both codes start empty rather than Nothing, while the rate and setup duration start at 0.
    _strCodeUnite_Oeuvre = String.Empty
    _Cod_Ressource = ""
    ' Add any initialization after the InitializeComponent() call.

  End Sub

  ''' <summary>
  ''' This constructor only restores TreeNode state; the four activity values keep their type
  ''' defaults, so the two codes are Nothing.
  ''' </summary>
  Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
    MyBase.New(info, context)
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

  'IDisposable
  Private disposedValue As Boolean

  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
      End If
    End If
    Me.disposedValue = True
  End Sub

#Region " IDisposable Support "
  ' Do not change or add Overridable to these methods.
  ' Put cleanup code in Dispose(ByVal disposing As Boolean).
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class
