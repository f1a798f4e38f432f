' Edits ten numbered configurable zones stored on one CONFIG_MARQUEUR row. Formulaire_Configurer
' keeps a reference to the caller's row, localizes the captions and initializes each zone control
' with the shared bag. Formulaire_Saisie_Charger then copies the row's label and type for zones 1
' to 10 into the controls named Zp_1 to Zp_10. Formulaire_Saisie_Enregistrer writes the controls
' back into the same row by the same index, so the row must be set through Formulaire_Configurer
' before either loop runs.
Imports CalreVo.Controls

Public Class frmConfigMarqueurControles

#Region "Déclarations"

    ''' <summary>
    ''' The load and save loops both read and write this row through indexes 1 to 10 of LABEL_PARAM
    ''' and TYPE_PARAM. Only Formulaire_Configurer assigns it.
    ''' </summary>
    Private _RowAnnexe As dsConfigMarqueur0.CONFIG_MARQUEURRow
    Private _tab_txt_Controle(9) As VSTextBox

#End Region

#Region "Initialisations"

    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub
    Sub New(ByVal p_oBag As claBag)

        MyBase.New(p_oBag, Nothing, Nothing)
        InitializeComponent()

        Formulaire_Grouper_Controles()

    End Sub

    Private Sub Formulaire_Grouper_Controles()
    End Sub

    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1558", "Configuration des zones configurables")
        Me.btn_OK.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1026", "OK")
        Me.btn_Annuler.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")

        ' The %1 placeholder takes each control's own Numero_Zone, so a caption follows the number
        ' set on the control, not its name.
        Me.Zp_1.LabelNomZone = _oBag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_1.Numero_Zone)
        Me.Zp_2.LabelNomZone = _oBag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_2.Numero_Zone)
        Me.Zp_3.LabelNomZone = _oBag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_3.Numero_Zone)
        Me.Zp_4.LabelNomZone = _oBag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_4.Numero_Zone)
        Me.Zp_5.LabelNomZone = _oBag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_5.Numero_Zone)
        Me.Zp_6.LabelNomZone = _oBag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_6.Numero_Zone)
        Me.Zp_7.LabelNomZone = _oBag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_7.Numero_Zone)
        Me.Zp_8.LabelNomZone = _oBag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_8.Numero_Zone)
        Me.Zp_9.LabelNomZone = _oBag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_9.Numero_Zone)
        Me.Zp_10.LabelNomZone = _oBag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_10.Numero_Zone)

    End Sub

#End Region

#Region "Configuration"

    Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, _
                                ByRef p_RowAnnexe As dsConfigMarqueur0.CONFIG_MARQUEURRow) As Boolean

        ' This must be assigned before Formulaire_Saisie_Charger below, which reads it on every
        ' iteration.
        _RowAnnexe = p_RowAnnexe

        Formulaire_Localiser()

        Zp_1.Controle_Initialiser(_oBag)
        Zp_2.Controle_Initialiser(_oBag)
        Zp_3.Controle_Initialiser(_oBag)
        Zp_4.Controle_Initialiser(_oBag)
        Zp_5.Controle_Initialiser(_oBag)
        Zp_6.Controle_Initialiser(_oBag)
        Zp_7.Controle_Initialiser(_oBag)
        Zp_8.Controle_Initialiser(_oBag)
        Zp_9.Controle_Initialiser(_oBag)
        Zp_10.Controle_Initialiser(_oBag)

        Zp_1.Focus()

        Formulaire_Saisie_Charger()

        ' The flag is raised only after the row values are already in the controls.
        _FormulaireCharge = True

        btn_Suivant.Visible = False

        Formulaire_Configurer = True

    End Function

#End Region

#Region "Charger"

    Public Sub Formulaire_Saisie_Charger()

        Dim oZoneParametrable As ctlZoneParametrable

        For nIterZone As Integer = 1 To 10

            ' The lookup is by name in the form's own Controls collection. Each zone must keep the
            ' name Zp_n and sit directly on the form, or this loop fails when it reaches that
            ' zone.
            oZoneParametrable = Me.Controls("Zp_" & CStr(nIterZone))

            oZoneParametrable.Text = _RowAnnexe.LABEL_PARAM(nIterZone)
            ' The row holds the zone type as an integer. It is converted to eNumTypeZone here and
            ' back with CInt when saving.
            oZoneParametrable.TypeDeZone = CType(_RowAnnexe.TYPE_PARAM(nIterZone), _
                                                                eNumTypeZone)

        Next

    End Sub

#End Region

#Region "Enregistrement"

    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        ' When p_Confirmer is True, the method reports success without writing anything to the
        ' row.
        If p_Confirmer Then
            Return True
        End If

        Dim oZoneParametrable As ctlZoneParametrable

        For nIterZone As Integer = 1 To 10

            oZoneParametrable = Me.Controls("Zp_" & CStr(nIterZone))

            ' Emptiness is tested on the trimmed text, but the untrimmed text is stored. For
            ' example, " Lot " is saved as " Lot ", while "   " clears the zone to a null label
            ' and type 0.
            If oZoneParametrable.Text.Trim <> String.Empty Then
                _RowAnnexe.LABEL_PARAM(nIterZone) = oZoneParametrable.Text
                _RowAnnexe.TYPE_PARAM(nIterZone) = CInt(oZoneParametrable.TypeDeZone)
            Else
                _RowAnnexe.LABEL_PARAM(nIterZone) = vbNullString
                _RowAnnexe.TYPE_PARAM(nIterZone) = 0
            End If

        Next

        Return True

    End Function

#End Region

End Class
