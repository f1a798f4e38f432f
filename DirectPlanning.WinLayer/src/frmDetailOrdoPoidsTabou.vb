' Edits one set of four scheduling weight coefficients (Cmax, Lmax, sum of Ti, sum of Ui) and
' stores it in the coefficient collection kept by the planning's SysRegistre.
' Formulaire_Configurer_Coeff sets the entry mode and record id, then
' Formulaire_Saisie_Initialiser fills the boxes with zero text or with the stored record.
' Formulaire_Saisie_Enregistrer parses the four boxes, then reads, changes and writes back the
' whole collection. It appends in create or duplicate mode and replaces one element in update
' mode. A shared Validated handler turns blank boxes back into zero text so they can still be
' parsed.
Option Strict Off
Option Explicit On

Imports DirectPlanning.AppLayer
Imports CalreVo.Controls
Imports System.Windows.Forms
Imports System.Globalization

Public Class frmDetailOrdoPoidsTabou

#Region "déclarations"
    Private _frmOrdo As frmOrdonnancementV3

    ''' <summary>
    ''' Zero text built with the current culture's currency decimal separator, for example "0,00"
    ''' when that separator is a comma; both constructors set it before any box is filled from it.
    ''' </summary>
    Private _valNulle As String



#End Region

#Region "propriétés"
    Private _oCoeff As New COEFF_ORDO_V3
    ''' <summary>
    ''' Each read copies the four box values into the same _oCoeff instance, so every caller gets
    ''' one object overwritten with the latest values rather than a fresh copy.
    ''' </summary>
    Public ReadOnly Property Coeff() As COEFF_ORDO_V3
        Get
            _oCoeff.COEFF_CMAX = CType(Me.txt_Cmax.BoxText, Decimal)
            _oCoeff.COEFF_LMAX = CType(Me.txt_Lmax.BoxText, Decimal)
            _oCoeff.COEFF_ETI = CType(Me.txt_ETi.BoxText, Decimal)
            _oCoeff.COEFF_EUI = CType(Me.txt_EUi.BoxText, Decimal)
            Return _oCoeff
        End Get
    End Property
#End Region

#Region "constructeur(s)"
    'constructeur par défaut
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Formulaire_Grouper_Controles()
        Formulaire_Localiser()
        _valNulle = "0" & CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator & "00"
    End Sub

    'constructeur
    Public Sub New(ByVal p_oBag As claBag, _
                   ByVal p_oPlanning As ClaAppPlanning, _
                   ByVal p_frmOrdov3 As frmOrdonnancementV3)
        MyBase.New(p_oBag, p_oPlanning, Nothing)
        ' Kept from the caller; the base receives the bag and planning but no third argument.
        _frmOrdo = p_frmOrdov3
        InitializeComponent()
        Formulaire_Localiser()
        _valNulle = "0" & CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator & "00"

    End Sub
#End Region


    ' regroupe tous les contrôles par onglet ou groupe fonctionnel
    '--------------------------------------------------------------
    Private Sub Formulaire_Grouper_Controles()
    End Sub

    ' localise les labels et l'interface graphique
    '---------------------------------------------
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        Me.txt_Lmax.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#1774", "Plus grand retard (Lmax)")
        Me.txt_Cmax.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#1775", "Date de fin de la dernière tâche (Cmax)")
        Me.txt_ETi.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#1776", "Somme des retards (∑Ti)")
        Me.txt_EUi.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#1777", "Nombre d'OF en retards (∑Ui)")
    End Sub

    ''' <summary>
    ''' Must run before the form is used, because it sets _ModeSaisie and _IdModif, which both
    ''' initialisation and saving branch on; the Next button shows only in create mode.
    ''' </summary>
    Public Function Formulaire_Configurer_Coeff(ByVal p_Mode As eModeSaisie, _
                                          Optional ByVal p_id As Integer = 0) As Boolean

        MyBase.Formulaire_Configurer(p_Mode)

        Me.btn_Suivant.Visible = (_ModeSaisie = eModeSaisie.Creating)
        _IdModif = p_id
        Formulaire_Saisie_Initialiser()
        Return True
    End Function
    Protected Overrides Sub Formulaire_Saisie_Initialiser()
        Dim oCol As COEFF_ORDO_V3
        MyBase.Formulaire_Saisie_Initialiser()

        ' Create mode starts from zero text; update and duplicate modes load the record found by
        ' _IdModif and show each value through ToString.
        If _ModeSaisie = eModeSaisie.Creating Then
            Me.txt_Cmax.BoxText = _valNulle
            Me.txt_Lmax.BoxText = _valNulle
            Me.txt_ETi.BoxText = _valNulle
            Me.txt_EUi.BoxText = _valNulle
        ElseIf _ModeSaisie = eModeSaisie.Updating OrElse _ModeSaisie = eModeSaisie.Duplicating Then

            oCol = _oPlanning.SysRegistre.Get_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE, _IdModif)
            Me.txt_Cmax.Text = oCol.COEFF_CMAX.ToString
            Me.txt_Lmax.Text = oCol.COEFF_LMAX.ToString
            Me.txt_ETi.Text = oCol.COEFF_ETI.ToString
            Me.txt_EUi.Text = oCol.COEFF_EUI.ToString
        End If


    End Sub

    Protected Overrides Sub Formulaire_Saisie_Dupliquer(ByVal p_Code As Object)
        MyBase.Formulaire_Saisie_Dupliquer(p_Code)

    End Sub
    Protected Overrides Sub Formulaire_Saisie_Charger(ByVal p_Code As Object)
        MyBase.Formulaire_Saisie_Charger(p_Code)

    End Sub
    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        Dim oColCoeff As COL_COEFF_ORDO_V3

        Dim oCoeff As COEFF_ORDO_V3 = Nothing
        MyBase.Formulaire_Saisie_Enregistrer(p_Confirmer)



        ' Saving goes ahead unless the form was left with Escape and without OK; otherwise nothing
        ' is written and False is returned.
        If _Btn_OK_clic OrElse Not _Btn_Escape_clic Then


            ' Duplicating builds a new object, so the copy is appended and the source record stays
            ' unchanged.
            If _ModeSaisie = eModeSaisie.Creating OrElse _ModeSaisie = eModeSaisie.Duplicating Then
                oCoeff = New COEFF_ORDO_V3
            ElseIf _ModeSaisie = eModeSaisie.Updating Then
                oCoeff = _oPlanning.SysRegistre.Get_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE, _IdModif)
            End If


            ' Decimal.Parse follows the current culture, the same one whose separator _valNulle
            ' uses, so the zero text parses back as 0.
            oCoeff.COEFF_LMAX = Decimal.Parse(Me.txt_Lmax.Text)
            oCoeff.COEFF_CMAX = Decimal.Parse(Me.txt_Cmax.Text)
            oCoeff.COEFF_ETI = Decimal.Parse(Me.txt_ETi.Text)
            oCoeff.COEFF_EUI = Decimal.Parse(Me.txt_EUi.Text)
            If _ModeSaisie = eModeSaisie.Creating OrElse _ModeSaisie = eModeSaisie.Duplicating Then
                ' The full collection is fetched, changed in memory and written back as a whole.
                oColCoeff = _oPlanning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE)
                oColCoeff.Add(oCoeff)
                _oPlanning.SysRegistre.Set_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE, oColCoeff)
            ElseIf _ModeSaisie = eModeSaisie.Updating Then
                oColCoeff = _oPlanning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE)
                ' _IdModif is used here as a one-based position: with _IdModif = 3, element 2 of
                ' the collection is replaced.
                oColCoeff(_IdModif - 1) = oCoeff
                _oPlanning.SysRegistre.Set_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE, oColCoeff)
            End If
            ' Records that a save happened, for the base form's logic.
            _SaisieEnregistree = True
            Return True
        Else

            Return False
        End If
    End Function

    Protected Overrides Sub Formulaire_Saisie_Abandonner()
        MyBase.Formulaire_Saisie_Abandonner()
    End Sub


    ''' <summary>
    ''' One handler serves all four boxes; only spaces are trimmed, and an empty result is reset to
    ''' the zero text so the later Decimal.Parse gets a number.
    ''' </summary>
    Private Sub txt_Cmax_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cmax.Validated, txt_ETi.Validated, txt_EUi.Validated, txt_Lmax.Validated
        Dim oTxt As VSTextBox = CType(sender, VSTextBox)
        If oTxt.BoxText.Trim(" "c) = "" Then
            oTxt.BoxText = _valNulle
        End If
    End Sub

End Class
