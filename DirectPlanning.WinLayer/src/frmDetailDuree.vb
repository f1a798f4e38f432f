Option Explicit On 

Imports VSDataStream.Memory.ClaMemory.Debogage
Imports DirectPlanning.Tools
Imports DirectPlanning.AppLayer

''' <summary>
''' Dialog for a single duration. The caller sets Duree and Libelle before Formulaire_Configurer and
''' reads Duree after it closes.
''' </summary>
Public Class frmDetailDuree
    Inherits frmDetailRoot

#Region "Déclarations "
    Private _Duree As Integer = 0 ' durée jours
    Private _Libelle As String = ""
    Private _FormulaireModifie As Boolean
#End Region

#Region "Propriétés "
    Public Property Duree() As Integer
        Get
            Return _Duree
        End Get
        Set(ByVal Value As Integer)
            _Duree = Value
        End Set
    End Property
    ''' <summary>
    ''' Read by Formulaire_Agencer, so it must be set before Formulaire_Configurer.
    ''' </summary>
    Public Property Libelle() As String
        Get
            Return _Libelle
        End Get
        Set(ByVal Value As String)
            _Libelle = Value
        End Set
    End Property
#End Region

#Region "Constructeur"
    Public Sub New()
        MyBase.New()

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub
    Public Sub New(ByVal p_oBag As claBag, _
                   ByVal p_oPlanning As ClaAppPlanning, _
                   ByVal p_frmListeParent As frmListeRoot)

        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        '-- titre --
        Me.Text = ""

    End Sub
#End Region

#Region "Localisation"
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()
    End Sub
#End Region

#Region "Initialisation "
    ''' <summary>
    ''' The base call comes first because Formulaire_Agencer relies on _ModeSaisie being set.
    ''' </summary>
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean

        ' initialisation du mode
        Call MyBase.Formulaire_Configurer(p_Mode)

        ' mise en forme du formulaire
        Call Me.Formulaire_Agencer()

        ' libellés dynamiques
        Call Me.Formulaire_Localiser()

        'saisie
        If p_Mode = eModeSaisie.Creation Then
            ' Creation starts at 0 and ignores any Duree already set.
            Call Me.Formulaire_Saisie_Initialiser()
        Else
            Call Me.Formulaire_Saisie_Charger_Duree()
        End If

        Me._FormulaireCharge = True

        Return True

    End Function

    Protected Overrides Sub Formulaire_Agencer()
        ' Récup le libellé du parent. 
        Me.dur_Duree.LabelText = _Libelle

        ' si mode consultation
        If Me._ModeSaisie = eModeSaisie.Consultation Then
            Me.dur_Duree.ReadOnly = True
        End If

    End Sub
#End Region

#Region "Chargement et RAZ "
    Protected Overrides Sub Formulaire_Saisie_Initialiser()
        ' remise à blanc de la zone de saisie
        Me.dur_Duree.BoxDuration = 0
        Me.dur_Duree.Focus()

    End Sub
    Private Sub Formulaire_Saisie_Charger_Duree()
        ' chargement de la durée dans la zone de saisie
        Me.dur_Duree.BoxDuration = _Duree
        Me.dur_Duree.Focus()
    End Sub
#End Region

#Region "Enregistrement "
    ''' <summary>
    ''' With p_Confirmer, creation always prompts and modification prompts only when the value
    ''' differs from _Duree. Answering No returns True with _Duree and _SaisieEnregistree left
    ''' unchanged. Without p_Confirmer, the value is saved with no prompt.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        ' Enregistrement en sortie : Maj du rowdetail
        Dim Msg As String
        Dim bolRet As Boolean = False

        If p_Confirmer Then

            ' déterminer s'il y a modification (concerne uniquement la modif, pas la saisie initiale)
            If Me._ModeSaisie = eModeSaisie.Creation Then
                bolRet = True
            Else
                bolRet = (Me.dur_Duree.BoxDuration <> _Duree)
            End If

            ' Si saisie modifiée (ou à l'initial) confirmation utilisateur 
            If bolRet Then
                'Confirmation Utilisateur: 
                Msg = _
                    _oLocal.GetText(My.Resources.ID_RES, "_#1560", "Voulez-vous enregistrer les modifications apportées ?")

                If MessageBox.Show(Msg, Me.Text, _
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No _
                            Then
                    'retour formulaire saisie
                    Return True
                End If
            End If

        End If

        ' Reached both when the user answered Yes and when there was no prompt, including an
        ' unchanged value.
        _Duree = Me.dur_Duree.BoxDuration
        Me._SaisieEnregistree = True

        ' raffraichissement du parent
        Me._frmListeParent.Formulaire_Raffraichir_Liste()

        ' terminé
        Return True

    End Function
#End Region

End Class
