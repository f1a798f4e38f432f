''' <summary>
''' Edits three per-user planning preferences: jumping to today when a planning opens, automatic
''' refresh of a planning opened for viewing, and jumping to today after such a refresh. The values
''' are read from and written to a claUser under the GENERAL chapter and sub-chapter, and saving
''' also persists that user through the planning's dsSysUser. The refresh-positioning box depends on
''' the auto-refresh box, which enables it and, when unchecked, disables and clears it. A dirty
''' flag, exposed as EstModifier, records whether any box changed since the last load.
''' </summary>
Public Class ctlConfigOptionsPlanning
    Inherits ctlConfigBase

#Region "Events ----------------------------------------------------------------------------"
    Public Sub New(ByRef p_obag As claBag)
        ' Cet appel est requis par le concepteur Windows Form.
        MyBase.New(p_obag)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Set by every CheckedChanged handler below and cleared only at the end of Controle_Charger;
    ''' saving does not clear it.
    ''' </summary>
    Private _blnModifier As Boolean = False

    Public ReadOnly Property EstModifier As Boolean
        Get
            EstModifier = _blnModifier
        End Get
    End Property

    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()

        _strCode_Localisation = "_#0000"
        _STRTitre = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#2659", "Options utilisateur")

    End Sub

    Protected Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()

        chk_Actualisation_Automatique.LabelText = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#3267", "Actualisation automatique d’un planning ouvert en consultation (si utilisateur inactif depuis quelques instants).")
        chk_Position_Jour_Actualisation.LabelText = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#3268", "Lors de l’actualisation automatique d’un planning, se repositionner automatiquement à la date et heure du jour.")
        chk_Position_Jour_Chargement.LabelText = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#3269", "A l’ouverture du planning se positionner automatiquement à la date et heure du jour (plutôt que de se repositionner à la dernière date consultée).")

    End Sub

    Public Overrides Function Controle_Valider(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Valider(_oPlanning)

        Return True

    End Function

    ''' <summary>
    ''' Declared Overloads, not Overrides, so a call to the one-argument Controle_Charger reaches
    ''' the base version and loads no preferences; callers must pass the claUser explicitly.
    ''' </summary>
    Public Overloads Function Controle_Charger(ByRef _oPlanning As AppLayer.ClaAppPlanning, ByRef p_claUSer As claUser) As Boolean
        MyBase.Controle_Charger(_oPlanning)

        chk_Position_Jour_Chargement.Checked = p_claUSer.GetPreference(eChapitreSysRegistreUtilisateur.GENERAL, eSousChapitreSysRegistreUtilisateur.GENERAL, eCleSysRegistreUtilisateur_Preferences.AUTOMATIQUE_POSITIONNER_A_LOUVERTURE_AUJOURDHUI)
        chk_Actualisation_Automatique.Checked = p_claUSer.GetPreference(eChapitreSysRegistreUtilisateur.GENERAL, eSousChapitreSysRegistreUtilisateur.GENERAL, eCleSysRegistreUtilisateur_Preferences.AUTOMATIQUE_ACTUALISER_ECRAN_EN_CONSULTATION)
        chk_Position_Jour_Actualisation.Checked = p_claUSer.GetPreference(eChapitreSysRegistreUtilisateur.GENERAL, eSousChapitreSysRegistreUtilisateur.GENERAL, eCleSysRegistreUtilisateur_Preferences.AUTOMATIQUE_POSITIONNER_A_LACTUALISATION_AUJOURDHUI)

        ' Applies the same dependency rule as chk_Actualisation_Automatique_CheckedChanged, so the
        ' loaded state is consistent even if no change event fires. For example, stored
        ' auto-refresh False with reposition True shows the reposition box unchecked and disabled,
        ' and the next save writes False for it.
        If chk_Actualisation_Automatique.Checked = True Then
            chk_Position_Jour_Actualisation.Enabled = True

        Else
            chk_Position_Jour_Actualisation.Enabled = False
            chk_Position_Jour_Actualisation.Checked = False
        End If

        ' Cleared only after all boxes are set, so any change events raised by the assignments
        ' above are not counted as user edits.
        _blnModifier = False

        Return True

    End Function

    ''' <summary>
    ''' Also Overloads: it needs both the claUser and a planning whose dsSysUser is used to persist
    ''' that user.
    ''' </summary>
    Public Overloads Function Controle_Sauvegarder(ByRef _oPlanning As AppLayer.ClaAppPlanning, ByRef p_claUSer As claUser) As Boolean
        MyBase.Controle_Sauvegarder(_oPlanning)

        ' The three preferences are set on the user before the Sauvegarder call below persists it.
        p_claUSer.SetPreference(eChapitreSysRegistreUtilisateur.GENERAL, eSousChapitreSysRegistreUtilisateur.GENERAL, eCleSysRegistreUtilisateur_Preferences.AUTOMATIQUE_POSITIONNER_A_LOUVERTURE_AUJOURDHUI, chk_Position_Jour_Chargement.Checked)
        p_claUSer.SetPreference(eChapitreSysRegistreUtilisateur.GENERAL, eSousChapitreSysRegistreUtilisateur.GENERAL, eCleSysRegistreUtilisateur_Preferences.AUTOMATIQUE_ACTUALISER_ECRAN_EN_CONSULTATION, chk_Actualisation_Automatique.Checked)
        p_claUSer.SetPreference(eChapitreSysRegistreUtilisateur.GENERAL, eSousChapitreSysRegistreUtilisateur.GENERAL, eCleSysRegistreUtilisateur_Preferences.AUTOMATIQUE_POSITIONNER_A_LACTUALISATION_AUJOURDHUI, chk_Position_Jour_Actualisation.Checked)

        ' Sauvegarde
        p_claUSer.Sauvegarder(p_claUSer.ClasseGestion.Enregistrement, _oPlanning.dsSysUser)

        Return True

    End Function

#End Region

    ''' <summary>
    ''' Any change to a box, whether made by the user or by code, marks the control as modified.
    ''' </summary>
    Private Sub chk_Position_Jour_Chargement_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Position_Jour_Chargement.CheckedChanged
        _blnModifier = True
    End Sub

    Private Sub chk_Actualisation_Automatique_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Actualisation_Automatique.CheckedChanged
        ' Unchecking auto-refresh also disables and unchecks the reposition box, which can raise
        ' that box's own handler; that handler only sets the flag again.
        If chk_Actualisation_Automatique.Checked = True Then
            chk_Position_Jour_Actualisation.Enabled = True

        Else
            chk_Position_Jour_Actualisation.Enabled = False
            chk_Position_Jour_Actualisation.Checked = False

        End If
        _blnModifier = True
    End Sub

    Private Sub chk_Position_Jour_Actualisation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Position_Jour_Actualisation.CheckedChanged
        _blnModifier = True
    End Sub

End Class
