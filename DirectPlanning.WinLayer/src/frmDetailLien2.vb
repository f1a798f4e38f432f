' Displays and edits one finish-to-start link between a source task and a destination task, and
' stores it through a claAppGestionLien record whose DUREE_LIEN field encodes both kinds of link:
' zero or positive means a minimum offset, and negative means an overlap of at most its absolute
' value. Formulaire_Configurer opens or creates the record, reads the source task's planned
' durations into the form, then calls f_Positionne_Donnees_Formulaire to set the radio buttons and
' duration fields from DUREE_LIEN. The radio and Validated handlers keep the overlap fields
' consistent with the source task's passage duration. On save, f_Positionne_Donnees_Enregistrement
' writes the chosen field back into DUREE_LIEN and Formulaire_Saisie_Valider asks the management
' class to validate it.
Imports System.ComponentModel
Imports CalreVo.Controls
Imports CalreVo.Kernel

Public Class frmDetailLien2

#Region "VARIABLES MEMBRES"

#End Region

#Region "ROUTINES DE CONSTRUCTION"

    ''' <summary>
    '''  Constructeur par défaut
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    '''   Constructeur
    ''' </summary>
    ''' <param name="p_oBag">Objet technique</param>
    ''' <param name="p_oPlanning">Planning actif</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_oBag As DirectPlanning.claBag, ByVal p_oPlanning As AppLayer.ClaAppPlanning, ByVal p_frmListeParent As frmAdvListeRoot)

        ' _oBag and _oPlanning are read right after this call, so the base constructor has to make
        ' them available before the title text and the management class are set up.
        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)

        _strTitreFenetre = _oBag.Local.GetText(My.Resources.ID_RES, _
                                               "_#1574", _
                                               "Lien fin-début")

        InitializeComponent()

        ' The management class is created after InitializeComponent, and every later method
        ' reaches the link record through it via ClasseGestion.
        _oClassGestion = New claAppGestionLien(_oBag, _oPlanning)

    End Sub

#End Region

#Region "PROPRIETES PUBLIQUES"

    ''' <summary>
    ''' Classe de gestion sous-jacente à la classe de la fenetre
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ClasseGestion() As claAppGestionLien
        Get
            Return _oClassGestion
        End Get
    End Property

#End Region

#Region "INITIALISATION DE LA FENETRE"

    ''' <summary>
    ''' Localise les libéllés
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Formulaire_Localiser()

        ' Any language code other than FR, compared without regard to case, gets the English
        ' diagrams. Within each language, the overlap diagram also depends on whether the planning
        ' is of type Planning_Type.
        If _oBag.Local.Language.ToUpper <> "FR" Then

            If _oPlanning.Type_Planning = eTypePlanning.Planning_Type Then
                Me.pic_Chevauchement.BackgroundImage = My.Resources.Images.Lien_Chevauchement_En
            Else
                Me.pic_Chevauchement.BackgroundImage = My.Resources.Images.Lien_Chevauchement_Projet_En
            End If

            Me.pic_Decalage.BackgroundImage = My.Resources.Images.Lien_Decalage_En

        Else

            If _oPlanning.Type_Planning = eTypePlanning.Planning_Type Then
                Me.pic_Chevauchement.BackgroundImage = My.Resources.Images.Lien_Chevauchement_Fr
            Else
                Me.pic_Chevauchement.BackgroundImage = My.Resources.Images.Lien_Chevauchement_Projet_Fr
            End If

            Me.pic_Decalage.BackgroundImage = My.Resources.Images.Lien_Decalage_Fr

        End If

        Me.rdo_Chevauchement.Text = _oBag.Local.GetText(My.Resources.ID_RES, _
                                                        "_#1575", _
                                                        "Lien avec chevauchement d'une durée maximale.")

        Me.rdo_Decalage.Text = _oBag.Local.GetText(My.Resources.ID_RES, _
                                                   "_#1576", _
                                                   "Lien avec décalage d'une durée minimale.")

        Me.lbl_Caracteristique.Text = _oBag.Local.GetText(My.Resources.ID_RES, _
                                                   "_#1577", _
                                                   "Caractéristiques du lien entre une tâche source et une tâche destination :")

        Me.lbl_Decalage.Text = _oLocal.GetText(My.Resources.ID_RES, _
                                                    "_#1578", _
                                                    "Le lien avec décalage impose une durée minimale entre la fin de la tâche source et le début de la tâche destination.")

        ' The offset explanation is built from two resource strings joined by a line break, so the
        ' second sentence starts on its own line in the label.
        Me.lbl_Decalage.Text += Environment.NewLine + _oLocal.GetText(My.Resources.ID_RES, _
                                                                      "_#1579", _
                                                                      "Cette durée peut par exemple correspondre à un temps de transit ou de séchage.")

        Me.lbl_Chevauchement.Text = _oBag.Local.GetText(My.Resources.ID_RES, _
                                                        "_#1580", _
                                                        "Le lien avec chevauchement permet de planifier le début de la tâche destination avant la fin de la tâche source.")

        Me.txt_Duree_Decalage.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, _
                                                              "_#1581", _
                                                              "Durée minimale du décalage")

        Me.txt_Duree_Reglage.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, _
                                                             "_#1582", _
                                                             "Durée de réglage")

        Me.txt_Duree_Passage.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, _
                                                             "_#1583", _
                                                             "Durée de passage")

        Me.txt_Duree_Min_Debut_Chevauchement.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, _
                                                                             "_#1584", _
                                                                             "Durée minimale avant de début du chevauchement")

        Me.txt_Duree_Max_Chevauchement.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, _
                                                                       "_#1585", _
                                                                       "Durée maximale du chevauchement")

    End Sub

    ''' <summary>
    ''' Gestion du titre de la fenetre
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Formulaire_Gestion_Titre()

        Dim _strSource As String

        ' The title is set only once a record is loaded, because the source and destination
        ' identifiers come from the record's fields.
        If Not _oClassGestion Is Nothing Then
            If _oClassGestion.EstCharger Then

                _strSource = _oBag.Local.GetText(My.Resources.ID_RES, _
                                                 "_#2838", _
                                                 "Tâche #%1 vers tâche #%2", _
                                                 _oClassGestion.Enregistrement("ID_TACHE_SOURCE").ToString, _
                                                 _oClassGestion.Enregistrement("ID_TACHE_DESTINATION").ToString)

                ' In creation mode the title shows only the window caption, while the modification
                ' and consultation titles also show the source and destination identifiers in the
                ' %2 slot.
                Select Case _ModeSaisie()
                    Case eModeSaisie.eCREATION
                        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, _
                                                       "_#0105", _
                                                       "Création : %1", _
                                                       _strTitreFenetre)

                    Case eModeSaisie.eMODIFICATION
                        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, _
                                                       "_#1521", _
                                                       "Modification : %1 < %2 >", _
                                                       _strTitreFenetre, _
                                                       _strSource)
                    Case eModeSaisie.eCONSULTATION
                        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, _
                                                       "_#1523", _
                                                       "Consultation : %1 < %2 >", _
                                                       _strTitreFenetre, _
                                                       _strSource)

                End Select
            End If
        End If

    End Sub


#End Region

#Region "SELECTION, AJOUT OU SUPPRESSION d'UN ENREGISTREMENT"

    ''' <summary>
    ''' Configure le formulaire et la classe de gestion
    ''' pour une saisie d'un lien
    ''' </summary>
    ''' <param name="p_Mode">Mode d'accès au formulaire</param>
    ''' <param name="p_id_Tache_Source">Identifiant de la tâche source</param>
    ''' <param name="p_id_Tache_Destination">Identifiant de la tâche destination</param>
    ''' <param name="p_Type_Lien">Type du lien (1 = Tâche source vers tâche destination)</param>
    ''' <remarks></remarks>
    Public Overloads Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, _
                                                    ByVal p_id_Tache_Source As Integer, _
                                                    ByVal p_id_Tache_Destination As Integer, _
                                                    ByVal p_Type_Lien As Int16) As Boolean

        ' The base configuration runs first so that _ModeSaisie() already returns p_Mode when the
        ' loading methods and Formulaire_Agencer check it.
        MyBase.Formulaire_Configurer(p_Mode, Me)

        ' Creation adds a new record and closes the form if that fails, whereas the other modes
        ' load an existing record and hide the form if that fails. Both paths pass the literal
        ' type value 1.
        If p_Mode = eModeSaisie.eCREATION Then
            Formulaire_Saisie_Initialiser(p_id_Tache_Source, p_id_Tache_Destination, 1)
        Else
            Formulaire_Saisie_Charger(p_id_Tache_Source, p_id_Tache_Destination, 1)
        End If

        ' A new record counts as usable without being loaded, but an existing record must report
        ' EstCharger, otherwise configuration fails and returns False.
        If ClasseGestion Is Nothing Then
            Return False
        ElseIf Not DirectCast(ClasseGestion, claAppGestionRoot).EstNouveau Then
            If Not DirectCast(ClasseGestion, claAppGestionRoot).EstCharger Then
                Return False
            End If
        End If

        Formulaire_Localiser()

        ' In consultation every field is read-only, so focus goes to the cancel button. Otherwise
        ' focus goes to the first editable duration of the link kind that
        ' f_Positionne_Donnees_Formulaire selected.
        If _ModeSaisie() = eModeSaisie.eCONSULTATION Then
            Me.ActiveControl = Me.btn_Annuler
        Else
            If Me.rdo_Decalage.Checked Then
                Me.ActiveControl = Me.txt_Duree_Decalage
            Else
                Me.ActiveControl = Me.txt_Duree_Min_Debut_Chevauchement
            End If
        End If

        ' The loaded flag is set only after every check has passed, so a False return leaves it
        ' unset.
        _FormulaireCharge = True

        Return True

    End Function

    ''' <summary>
    ''' Initialise un lien
    ''' </summary>
    ''' <param name="p_id_Tache_Source">Identifiant de la tâche source</param>
    ''' <param name="p_id_Tache_Destination">Identifiant de la tâche destination</param>
    ''' <param name="p_Type_Lien">Type du lien (1 = Tâche source vers tâche destination)</param>
    ''' <remarks></remarks>
    Protected Sub Formulaire_Saisie_Initialiser(ByVal p_id_Tache_Source As Integer, _
                                                ByVal p_id_Tache_Destination As Integer, _
                                                ByVal p_Type_Lien As Int16)

        ' A second, read-only task management object is used only to read the source task's
        ' planned durations. It is unloaded again before the form is filled.
        Dim _oClasseTache As New claAppGestionTache(_oBag, _oPlanning)

        _oClasseTache.Lecture_Seule = True

        ' Any pending change is cancelled and the previous record unloaded before Ajouter, so the
        ' form never carries an earlier link into the new one.
        _oClassGestion.Annuler()
        _oClassGestion.Decharger()


        If Me.ClasseGestion.Ajouter(p_id_Tache_Source, p_id_Tache_Destination, p_Type_Lien) Then

            _rowDetail = _oClassGestion.Enregistrement
            _SaisieEnregistree = False

            ' The passage duration must be in place before f_Positionne_Donnees_Formulaire runs,
            ' because that method and the overlap handlers derive the overlap fields from it. If
            ' the task cannot be loaded, these fields keep their previous values.
            If _oClasseTache.Charger(p_id_Tache_Source) Then
                Me.txt_Duree_Passage.Valeur = _oClasseTache.Duree_Passage_Prevue
                Me.txt_Duree_Reglage.Valeur = _oClasseTache.Duree_Reglage_Prevue
                ' For a new link the minimum delay before the overlap starts defaults to the full
                ' passage duration, which corresponds to no overlap.
                Me.txt_Duree_Min_Debut_Chevauchement.Valeur = Me.txt_Duree_Passage.Valeur
            End If

            _oClasseTache.Decharger()

            f_Positionne_Donnees_Formulaire()

            Formulaire_Agencer()

        Else
            ' Marking the escape flag before closing makes the base form treat the failed creation
            ' as a cancel rather than as an unsaved entry.
            _Btn_Escape_clic = True
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Fonction de chargement d'une information
    ''' </summary>
    ''' <param name="p_id_Tache_Source"></param>
    ''' <param name="p_id_Tache_Destination"></param>
    ''' <param name="p_Type_Lien"></param>
    ''' <remarks></remarks>
    Public Sub Formulaire_Saisie_Charger(ByVal p_id_Tache_Source As Integer, _
                                         ByVal p_id_Tache_Destination As Integer, _
                                         ByVal p_Type_Lien As Int16)


        Dim _Classe_Tache As New claAppGestionTache(_oBag, _oPlanning)

        If Not ClasseGestion.Charger(p_id_Tache_Source, _
                                     p_id_Tache_Destination, _
                                     p_Type_Lien) Then

            _Btn_Escape_clic = True
            ' On a failed load the form is hidden rather than closed. Formulaire_Configurer then
            ' sees the record is not loaded and returns False.
            Me.Hide()

        Else

            If _Classe_Tache.Charger(p_id_Tache_Source) Then
                Me.txt_Duree_Passage.Valeur = _Classe_Tache.Duree_Passage_Prevue
                Me.txt_Duree_Reglage.Valeur = _Classe_Tache.Duree_Reglage_Prevue
                ' When an existing link is opened, the minimum delay before the overlap starts is
                ' capped at the source task's passage duration, since the two overlap fields
                ' together cannot exceed it.
                Me.txt_Duree_Min_Debut_Chevauchement.MaxValue = _Classe_Tache.Duree_Passage_Prevue
            End If

            _Classe_Tache.Decharger()

            f_Positionne_Donnees_Formulaire()

            Formulaire_Agencer()

        End If

    End Sub

    ''' <summary>
    ''' Agencement des contrôles du formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Formulaire_Agencer()

        ' The next button is hidden in every mode, because this form edits a single link.
        Me.btn_Suivant.Visible = False

        If _ModeSaisie() = eModeSaisie.eCONSULTATION Then

            Me.txt_Duree_Decalage.ReadOnly = True
            Me.txt_Duree_Min_Debut_Chevauchement.ReadOnly = True
            Me.txt_Duree_Max_Chevauchement.ReadOnly = True
            Me.rdo_Decalage.Enabled = False
            Me.rdo_Chevauchement.Enabled = False
            Me.btn_OK.Visible = False

        Else
            ' Only the fields of the selected link kind are editable. txt_Duree_Reglage and
            ' txt_Duree_Passage are never unlocked here, as they only show the source task's
            ' planned values.
            If Me.rdo_Decalage.Checked Then
                Me.txt_Duree_Decalage.ReadOnly = False
                Me.txt_Duree_Min_Debut_Chevauchement.ReadOnly = True
                Me.txt_Duree_Max_Chevauchement.ReadOnly = True
            Else
                Me.txt_Duree_Decalage.ReadOnly = True
                Me.txt_Duree_Min_Debut_Chevauchement.ReadOnly = False
                Me.txt_Duree_Max_Chevauchement.ReadOnly = False
            End If
            rdo_Decalage.Enabled = True
            rdo_Chevauchement.Enabled = True
            Me.btn_OK.Visible = True
        End If


        'affectation correcte de l'image de la puce au type de planning
        If Me._oPlanning.Type_Planning <> eTypePlanning.Planning_Type Then

            pic_Che_Puce_P.Image = My.Resources.Images.Puce_D
            pic_Che_Puce_R.Visible = False
            txt_Duree_Reglage.Visible = False
        End If

    End Sub

#End Region

#Region "VALIDATION DES DONNEES DE LA FENETRE"

    ''' <summary>
    ''' Validation des données saisies dans la fenetre
    ''' </summary>
    ''' <param name="p_strMessage">Message d'information sur un 
    ''' enregistrement incomplet ou une erreur de validation</param>
    ''' <returns>Variable de type Boolean, indiquant si la validation est correcte</returns>
    ''' <remarks></remarks>
    Protected Overloads Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean

        Dim _Return As Integer = -1

        ' The form values are copied into the record first, so Valider checks what the user typed
        ' rather than the loaded values.
        Call Me.f_Positionne_Donnees_Enregistrement()
        ' Message events are switched off during Valider and switched back on in both branches. On
        ' failure the text comes back to the caller through Dernier_Message instead.
        DirectCast(ClasseGestion, claAppGestionRoot).Active_Evenement_Message = False

        If Not ClasseGestion.Valider(_Return) Then

            Select Case _Return

                Case claAppGestionLien.eRetour.ePAS_DE_MODIFICATION
                Case claAppGestionLien.eRetour.eERREUR_DONNEE_OBLIGATOIRE

            End Select
            DirectCast(ClasseGestion, claAppGestionRoot).Active_Evenement_Message = True
            p_strMessage = _oClassGestion.Dernier_Message
            Return False

        Else
            DirectCast(ClasseGestion, claAppGestionRoot).Active_Evenement_Message = True
            Return True
        End If

    End Function

    ''' <summary>
    ''' Recopie des informations de la ligne sur le formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub f_Positionne_Donnees_Formulaire()

        Dim _DureeLien As Integer

        _DureeLien = ClasseGestion.Enregistrement.DUREE_LIEN

        ' Zero counts as an offset link. With a zero offset the overlap fields are reset to "no
        ' overlap": the minimum start delay equals the passage duration and the maximum overlap is
        ' 0.
        If _DureeLien >= 0 Then

            rdo_Decalage.Checked = True
            txt_Duree_Decalage.Valeur = _DureeLien

            If _DureeLien = 0 Then
                txt_Duree_Min_Debut_Chevauchement.Valeur = txt_Duree_Passage.Valeur
                txt_Duree_Max_Chevauchement.Valeur = 0
            End If

        Else
            ' The radio is checked before the durations are set, because its CheckedChanged
            ' handler resets the minimum start delay to the passage duration, and the next two
            ' lines must overwrite that. For example, with a passage of 10 and DUREE_LIEN = -4,
            ' the maximum overlap is 4 and the minimum start delay is 10 - 4 = 6.
            rdo_Chevauchement.Checked = True
            txt_Duree_Max_Chevauchement.Valeur = Math.Abs(_DureeLien)
            ' The result is clamped at zero. For example, with a passage of 10 and DUREE_LIEN =
            ' -15, the minimum start delay shows 0 instead of -5.
            txt_Duree_Min_Debut_Chevauchement.Valeur = Math.Max(txt_Duree_Passage.Valeur - Math.Abs(_DureeLien), 0)

        End If

    End Sub

    ''' <summary>
    ''' Fonction qui initialise un message si le résultat des contrôles preliminaires
    ''' indique que la saisie n'est pas complete.
    ''' </summary>
    ''' <returns>Information si la saisie est complete ou non</returns>
    ''' <remarks></remarks>
    Protected Overrides Function f_Controle_Modification() As Boolean

        ' Validate is called on both fields so that values still being typed are committed to
        ' Valeur before the comparison.
        txt_Duree_Decalage.Validate()
        txt_Duree_Max_Chevauchement.Validate()

        ' The method returns True when the selected field differs from the stored DUREE_LIEN. For
        ' example, an overlap of 3 against a stored -3 is unchanged and returns False.
        If rdo_Decalage.Checked Then

            If ClasseGestion.Enregistrement.DUREE_LIEN <> _
            txt_Duree_Decalage.Valeur Then
                Return True
            End If

        ElseIf ClasseGestion.Enregistrement.DUREE_LIEN <> _
                txt_Duree_Max_Chevauchement.Valeur * -1 Then

            Return True

        End If

        Return False

    End Function

    ''' <summary>
    ''' Recopie des informations du formulaire sur l'enregistrement
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub f_Positionne_Donnees_Enregistrement()

        If rdo_Decalage.Checked Then
            ClasseGestion.Enregistrement.DUREE_LIEN = txt_Duree_Decalage.Valeur
        Else
            ' An overlap is stored as a negative duration, so a maximum overlap of 3 becomes
            ' DUREE_LIEN = -3. A maximum overlap of 0 is stored as 0, which reloads as an offset
            ' link.
            ClasseGestion.Enregistrement.DUREE_LIEN = txt_Duree_Max_Chevauchement.Valeur * -1
        End If

    End Sub

#End Region

#Region "GESTION INTERFACE"

    '''<summary>
    ''' Procedure d'affichage des panels du groupe chevauchement/décalage
    ''' </summary>
    ''' <param name="p_blnChevauchement">La radio sélectionnée</param>
    ''' <remarks></remarks>
    Private Sub f_Affiche_Panel(ByVal p_blnChevauchement As Boolean)

        ' Each branch acts only when the panel to be shown is still hidden, so calling the method
        ' again with the same choice changes nothing.
        If pnl_Chevauchement.Visible = False AndAlso p_blnChevauchement = True Then
            pnl_Chevauchement.Visible = True
            pnl_Decalage.Visible = False

        ElseIf pnl_Decalage.Visible = False AndAlso p_blnChevauchement = False Then
            pnl_Chevauchement.Visible = False
            pnl_Decalage.Visible = True

        End If
    End Sub

#End Region

#Region "EVENEMENTS"

    ''' <summary>
    ''' Sélection du choix de lien avec chevauchement
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdo_Chevauchement_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_Chevauchement.CheckedChanged
        ' Only the newly checked button does any work. Unchecking the other button raises its own
        ' CheckedChanged with Checked False, and that handler does nothing.
        If Me.rdo_Chevauchement.Checked Then
            Me.rdo_Decalage.Checked = False
            Me.f_Affiche_Panel(True)
            ' Switching to overlap restarts from "no overlap" by setting the minimum start delay
            ' to the full passage duration, before Formulaire_Agencer unlocks the overlap fields.
            Me.txt_Duree_Min_Debut_Chevauchement.Valeur = Me.txt_Duree_Passage.Valeur
            Formulaire_Agencer()
        End If
    End Sub

    ''' <summary>
    ''' Sélection du choix de lien avec décalage
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdo_Decalage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_Decalage.CheckedChanged
        If Me.rdo_Decalage.Checked Then
            Me.rdo_Chevauchement.Checked = False
            Me.f_Affiche_Panel(False)
            Formulaire_Agencer()
        End If
    End Sub

    ''' <summary>
    ''' Validation de la durée max de chevauchement
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txt_Duree_Max_Chevauchement_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Duree_Max_Chevauchement.Validated
        ' Keeps the minimum start delay and the maximum overlap adding up to the passage duration,
        ' clamped at 0. For example, with a passage of 10, a maximum overlap of 4 gives a minimum
        ' start delay of 6.
        Me.txt_Duree_Min_Debut_Chevauchement.Valeur = Math.Max(Me.txt_Duree_Passage.Valeur - Me.txt_Duree_Max_Chevauchement.Valeur, 0)
    End Sub

    ''' <summary>
    ''' Validation du début minimum du chevauchement
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txt_Duree_Min_Debut_Chevauchement_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Duree_Min_Debut_Chevauchement.Validated
        ' This is the reverse calculation. For example, with a passage of 10, a minimum start
        ' delay of 12 gives a maximum overlap of 0 rather than -2.
        Me.txt_Duree_Max_Chevauchement.Valeur = Math.Max(Me.txt_Duree_Passage.Valeur - Me.txt_Duree_Min_Debut_Chevauchement.Valeur, 0)
    End Sub

    ''' <summary>
    ''' Contrôle de la valeur de la durée maximale du chevauchement
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txt_Duree_Max_Chevauchement_Validating(ByVal sender As Object, ByVal e As VSCancelEventArgs) Handles txt_Duree_Max_Chevauchement.ValidatingValue
        ' An overlap longer than the source task's passage duration is refused. The box turns
        ' salmon and the value is cancelled, and a later valid value restores the white
        ' background.
        If e.Value > txt_Duree_Passage.Valeur Then
            txt_Duree_Max_Chevauchement.BoxBackColor = Color.LightSalmon
            e.Cancel = True
        Else
            txt_Duree_Max_Chevauchement.BoxBackColor = Color.White
        End If
    End Sub

#End Region

End Class
