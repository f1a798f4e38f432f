Option Explicit On

Imports VSDataStream.Memory.ClaMemory.Debogage
Imports DirectPlanning.AppLayer

''' <summary>
''' Lets the user choose whether a marker change applies only to the current task or to every task
''' of one entity. The choice is written into the CONFIG_MARQUEUR row given to
''' Formulaire_Configurer.
''' </summary>
Public Class frmConfigMarqueurPortee
    Inherits frmConfigRoot

#Region " Déclarations "
    ''' <summary>
    ''' Held by reference. Formulaire_Saisie_Enregistrer writes FLAG_PORTEE_ETENDUE and
    ''' NUM_ENTITE_PORTEE straight into this row.
    ''' </summary>
    Private _RowAnnexe As dsConfigMarqueur.CONFIG_MARQUEURRow       ' conteneur des informations du formulaire
    Private _tab_source_Entite As New ArrayList
#End Region

#Region " Constructeurs "
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()


        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning)

        'Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()


        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub
#End Region

#Region "Localisation"
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        '== MESSAGE ==
        '-- titre --
        Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2859", "Portée du marqueur")

        '-- contenu --
        Me.rad_Locale.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2860", "Portée locale")
        Me.lbl_Locale.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2861", "Seul le marqueur de la tâche courante est modifié")
        Me.rad_Etendue.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2862", "Portée étendue")
        Me.lbl_Etendue.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2863", "La modification de ce marqueur est propagée sur toutes les tâches ayant la même entité :")
        Me.lbl_Etendue2.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2864", "que la tâche courante.")

    End Sub
#End Region

#Region "Initialisation"
    Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, _
            ByRef p_RowAnnexe As dsConfigMarqueur.CONFIG_MARQUEURRow) As Boolean

        ' initialisation des informations du formulaire
        Me._ModeSaisie = p_Mode
        _RowAnnexe = p_RowAnnexe

        Formulaire_Localiser()
        ' The combo must be filled before Formulaire_Saisie_Charger, which checks its item count
        ' and selects an entity key in it.
        Combos_Charger_Donnees()
        Formulaire_Saisie_Charger()
        Formulaire_Agencer()
        ' Set only after the radios are loaded, so the CheckedChanged events raised at that point
        ' do not re-run Formulaire_Agencer.
        _FormulaireCharge = True

        ' initialisation du focus
        Me.rad_Locale.Focus()

        ' terminé
        Return True

    End Function
    Private Sub Formulaire_Agencer()
        ' gestion de l'ergonomie du formulaire suivant le contexte

        ' désactivation des contrôles pour le mode consultation
        If Me._ModeSaisie = eModeSaisie.Consultation Then
            Me.rad_Locale.Enabled = False
            Me.rad_Etendue.Enabled = False
            Me.cbo_Entite.Enabled = False
        Else
            ' The entity can only be picked while extended scope is checked.
            Me.cbo_Entite.Enabled = Me.rad_Etendue.Checked
        End If
    End Sub
#End Region

#Region "Combos"
    Private Sub Combos_Charger_Donnees()
        ' chargement combo ENTITES

        Dim annexeEntite As dsConfigEntite.CONFIG_ENTITERow

        ' The binding is dropped before the list is refilled. Assigning DataSource again makes the
        ' combo reread the ArrayList, which raises no change notifications.
        Me.cbo_Entite.DataSource = Nothing
        _tab_source_Entite.Clear()

        ' parcours des lignes du dataset ENTITE
        For Each annexeEntite In Me._oPlanning.dsConfigEntite.CONFIG_ENTITE.Rows
            ' Reading the columns of a deleted DataRow throws, so deleted entities are skipped.
            If annexeEntite.RowState <> DataRowState.Deleted Then
                _tab_source_Entite.Add(New claStrDonnee("ENTITE", annexeEntite.NUM_ENTITE, annexeEntite.LABEL_ENTITE))
            End If
        Next

        Me.cbo_Entite.DataSource = _tab_source_Entite
        ' With no entities the combo stays empty. Saving with extended scope then gets a Nothing
        ' SelectedValue and shows the message.
        If _tab_source_Entite.Count > 0 Then
            Me.cbo_Entite.DisplayMember = claStrDonnee.DisplayMember
            Me.cbo_Entite.ValueMember = claStrDonnee.ValueMember
        End If
    End Sub
#End Region

#Region "Chargement et RAZ Formulaire"
    Private Sub Formulaire_Saisie_Charger()
        ' initialisation de la saisie
        Me.rad_Locale.Checked = Not _RowAnnexe.FLAG_PORTEE_ETENDUE
        Me.rad_Etendue.Checked = _RowAnnexe.FLAG_PORTEE_ETENDUE
        If Me.cbo_Entite.Items.Count > 0 Then
            If Me.rad_Etendue.Checked Then
                ' The key is built with the same "ENTITE" prefix as the items added in
                ' Combos_Charger_Donnees.
                Me.cbo_Entite.SelectedValue = claStrDonnee.BuildKey("ENTITE", _RowAnnexe.NUM_ENTITE_PORTEE)
            Else
                ' With local scope the first entity is preselected, so switching to extended scope
                ' already has a value.
                Me.cbo_Entite.SelectedIndex = 0
            End If
        End If
    End Sub
#End Region

#Region "Enregistrement"
    ''' <summary>
    ''' The row is written only when p_Confirmer is False. When it is True, the method returns True
    ''' without touching the row.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        ' Sortie : - rowAnnexe

        ' pas d'enregistrement si l'utilisateur ne confirme pas -> terminé
        If p_Confirmer = True Then Return True

        ' rapatriement du paramétrage
        If rad_Etendue.Checked = True Then
            ' FLAG_PORTEE_ETENDUE is written only after this check, so the method returns False
            ' without changing the row.
            If cbo_Entite.SelectedValue Is Nothing Then
                MessageBox.Show(Me, _
                    _oBag.Local.GetText(My.Resources.ID_RES, "_#2865", "Aucune information sélectionnée"), _
                    "DirectPlanning 2")
                Return False
            End If
            ' CShort throws OverflowException if the entity number is outside the Short range.
            _RowAnnexe.NUM_ENTITE_PORTEE = CShort(claStrDonnee.GetNumDonnee(CStr(cbo_Entite.SelectedValue)))
        Else
            ' Local scope always stores entity 0.
            _RowAnnexe.NUM_ENTITE_PORTEE = 0
        End If
        _RowAnnexe.FLAG_PORTEE_ETENDUE = rad_Etendue.Checked

        ' terminé
        Return True

    End Function
#End Region

#Region "Gestion des sous-totaux"
    ''' <summary>
    ''' One handler serves both radios, so a single toggle calls it twice, once for each button.
    ''' </summary>
    Private Sub rad_Locale_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rad_Etendue.CheckedChanged, rad_Locale.CheckedChanged
        If Me._FormulaireCharge = True Then
            ' re-calcul des pré-requis
            Me.Formulaire_Agencer()
        End If
    End Sub
#End Region

End Class
