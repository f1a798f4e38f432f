' Shows a purge dialog that asks for a number of months, with its label and starting value set by
' Formulaire_Configurer and the entered value read back through NbMois. The OK button sets a flag
' before closing, and OnClosing turns that flag into DialogResult OK. Every other way of closing,
' including Escape, Annuler or the window's close box, yields Abort. The claBag constructor is the
' one that localises the button captions.
Imports System.ComponentModel
Imports CalreVo.Kernel

Public Class frmEpurerMois

    Private _oBag As claBag
    Private _oLocal As ClaLocalisation

    Private _Btn_OK_clic As Boolean = False
    Private _FormulaireCharge As Boolean = False


#Region " Propriétés "

    Public Property NbMois() As Integer
        Get
            NbMois = txt_NbMois.GetIntegerValue()
        End Get
        Set(ByVal p_value As Integer)
            txt_NbMois.SetValue(p_value)
        End Set
    End Property

#End Region

#Region " Constructeurs et destructeurs "

    Public Sub New()
        MyBase.New()

        ' Cet appel est requis par Windows Form Designer.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Call Formulaire_Initialiser()

    End Sub
    Public Sub New(ByVal p_oBag As claBag)
        MyBase.New()

        ' Déclarations
        ' paramètres
        Me._oBag = p_oBag
        ' The localisation object is cached before Formulaire_Localiser, which reads _oLocal.
        Me._oLocal = p_oBag.Local
        ' Cet appel est requis par Windows Form Designer.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Call Formulaire_Initialiser()

        ' Localisation
        Call Formulaire_Localiser()

    End Sub

#End Region

#Region "Evenements"

    ''' <summary>
    ''' Every close path passes through here, so the result depends only on _Btn_OK_clic: OK gives
    ''' OK and anything else gives Abort.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)

        If _Btn_OK_clic Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
        End If

    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Escape closes the form, which OnClosing turns into Abort.
        If (e.KeyCode = Keys.Escape) Then Me.Close()

    End Sub

#End Region

    Private Sub Formulaire_Initialiser()

    End Sub
    Private Sub Formulaire_Localiser()

        btn_OK.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1050", "Lancer l'épuration")
        btn_Annuler.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0681", "Annuler")

    End Sub

    ''' <summary>
    ''' Call before showing the form; the returned value is always True.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Msg As String, ByVal p_NbMois As Integer) As Boolean

        txt_NbMois.LabelText = p_Msg
        txt_NbMois.SetValue(p_NbMois)

        ' Indiquer que la config a été faite
        Me._FormulaireCharge = True

        Return True

    End Function

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click

        ' The flag must be set before Close so that OnClosing sees it and returns OK.
        _Btn_OK_clic = True
        Me.Close()

    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click

        Me.Close()

    End Sub

End Class
