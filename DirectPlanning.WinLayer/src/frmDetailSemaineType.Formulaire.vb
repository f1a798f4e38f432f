Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppLayer

Partial Public Class frmDetailSemaineType
    Inherits frmAdvDetailRoot

#Region "Initialisation Classe et formulaire"

    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As claAppPlanning, ByRef p_frmListeParent As frmAdvListeRoot)
        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)
        Me.InitializeComponent()
        ' The category starts at 1, so the Categorie setter accepts the first change.
        Me._intCategorie = 1
        Me._strTitreFenetre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0809", "Semaine type") ' Semaine Types
        Me._strNomChampCode = Me._oPlanning.dsCalendrier.SEMAINE_TYPE.LIB_SEMAINE_TYPEColumn.ColumnName
        Me._oClassGestion = New claAppGestionSemaine(_oBag, Me._oPlanning)

    End Sub

    ''' <summary>
    ''' Zoom sur Semaine type lors d'un appel du formulaire
    ''' </summary>
    ''' <value>Classe de gestion</value>
    Public ReadOnly Property ClasseGestion() As claAppGestionSemaine
        Get
            ClasseGestion = _oClassGestion
        End Get
    End Property

    ''' <summary>
    ''' Relation entre le formulaire et la classe de gestion
    ''' </summary>
    ''' <value>Effectue le lien entre le formulaire et la classe de gestion</value>
    ''' <remarks>Controle de condition pour s'assurer que l'on a bien les informations
    ''' neccessaires à l'appel de la classe de gestion</remarks>
    Public Property Categorie() As Integer
        Get
            Categorie = _intCategorie
        End Get
        Set(ByVal Value As Integer)
            ' The setter accepts a new value only while the current one is 1 or 2. Once the
            ' category holds any other value, it can no longer change.
            If _intCategorie = 1 Or _intCategorie = 2 Then
                _intCategorie = Value
            End If
        End Set
    End Property
    'Methode d'affichage
    'Methode de surcharge de la methode declaree dans le formualire, (cf. heritage)
    'lors de la creation la semaine ne peut-être zoomée : "p_StrCodeSemaine" n'est pas renseigné
    'si l'on vient de modifier ou consulter : "p_StrCodeSemaine" = "code de la semaine zoomée"
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, Optional ByVal p_StrCodeSemaine As Object = Nothing) As Boolean

        ' If the base configuration fails, nothing is loaded and the form is not marked as loaded.
        If Not MyBase.Formulaire_Configurer(p_Mode, p_StrCodeSemaine) Then Return False
        'Modif R9 
        'Modalités de saisie : 
        '  - Creation sans zoom. L'utilisateur arrive sur un formulaire "vide" qu'il devra remplir
        '  - Modification / Consultation / Modal : l'utilisateur arrive avec les données de la classe de 
        '       gestion "Semaine en cours" ou bien sur celle qu'il vient de zoomer
        '  - 'Duplication' : on duplique la semaine zoomée avec ses settings
        If p_Mode = eModeSaisie.PER_SAI_Creation Then
            '   - (Re)-Creation d'un formulaire vierge et positionnement dans la classe de gestion (cas apres retour fichier carte))
            Formulaire_Saisie_Initialiser()
            ' Creation starts from a blank form, so every day is reset to not worked after the
            ' input is initialised.
            f_Efface_Semaine_Courante()
            'Modif R10 Début de la surcharge 
            ' car sur la semaine type il faut une duplication "spéciale" qui duplique l'origine du 
            ' fond modele.
        ElseIf p_Mode = eModeSaisie.PER_SAI_Dupliquer Then
            ' CStr turns a missing code (Nothing) into an empty string.
            Formulaire_Saisie_Dupliquer(CStr(p_StrCodeSemaine))
            'Modif R10 Fin
        Else
            '   - Positionnement dans la classe de gestion avec sur le code cherché
            '   - Positionnement dans le formulaire
            Formulaire_Saisie_Charger(p_StrCodeSemaine)
        End If
        'S'il n'y a pas eu de chargement (création -> pas de contrôle possible)
        'on lance cette méthode qui définit alors le controle sur lequel on active le focus
        Formulaire_Localiser()
        'FIN Modif R9  
        '==============================================================
        'FORMULAIRES/SI ok()
        '==============================================================
        'Informe le systeme que le formulaire a ete charge sans erreur
        Me._FormulaireCharge = True

        ' The label gets focus only when it can take it; a hidden or disabled text box is skipped.
        If Me.txt_Libelle.CanFocus Then Me.ActiveControl = txt_Libelle
        Return True

    End Function
    Protected Overrides Sub Formulaire_Saisie_Abandonner()

        ' Creation and duplication hold a record that is not yet saved, so it is cancelled in the
        ' management class before the base abandon runs. Other modes skip the cancel.
        If _ModeSaisie = eModeSaisie.PER_SAI_Creation Or _ModeSaisie = eModeSaisie.PER_SAI_Dupliquer Then
            Me.ClasseGestion.Annuler()
        End If
        MyBase.Formulaire_Saisie_Abandonner()

    End Sub

#Region " Methode appeles dans  Formulaire_Configurer() "
    ''' <summary>
    ''' Modif R9 LOCALISATION 
    ''' </summary>
    Protected Overrides Sub Formulaire_Localiser()
        Dim l_int_ind As Integer
        'Mise à Jour Globale --> Pas de traitement spécifique par mode de saisie
        MyBase.Formulaire_Localiser()
        '--- Localisation-----------------------------
        'Mise à jour des Labels
        For l_int_ind = 0 To 6
            If l_int_ind = 6 Then
                Me.Controls("lbl_Jour" & l_int_ind).Text = _oBag.Local.DateTimeInfo.GetDayName(DayOfWeek.Sunday)
            Else
                ' Indices 0 to 5 map to DayOfWeek 1 to 6, Monday to Saturday; for example index 0
                ' gives GetDayName(1), Monday. DayOfWeek numbers Sunday as 0, which is why Sunday
                ' takes its own branch and lands at index 6.
                Me.Controls("lbl_Jour" & l_int_ind).Text = _oBag.Local.DateTimeInfo.GetDayName(l_int_ind + 1)
            End If
            Me.Controls("lbl_Titre_JourType_" & l_int_ind).Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1515", "Jour type :") '  Jour type :
            Me.Controls("lbl_Titre_Horaire_" & l_int_ind).Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1516", "Horaire spécifique :") '  Horaire spécifique :
        Next
        'Button
        btn_JoursType.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1513", "Jours Types...") ' Jours Types...
        'Lineshape
        lin_Haut.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1511", "Jours travaillés") ' Jours travaillés
        'Label
        txt_Libelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1524", "Désignation :") ' Désignation :
    End Sub
#End Region 'Methode appeles dans  Formulaire_Configurer()

#End Region 'Initialisation Classe et formulaire

#Region "Agencement du formulaire"
    ''' <summary>
    ''' Enrichissement des fonctionnalités des éléments du formulaire
    ''' </summary>
    ''' <remarks>formatage, style</remarks>
    Protected Overrides Sub Formulaire_Agencer()
        btn_Action0.Image = My.Resources.Images.picker
        btn_Action1.Image = My.Resources.Images.picker
        btn_Action2.Image = My.Resources.Images.picker
        btn_Action3.Image = My.Resources.Images.picker
        btn_Action4.Image = My.Resources.Images.picker
        btn_Action5.Image = My.Resources.Images.picker
        btn_Action6.Image = My.Resources.Images.picker
        btn_HoraireX0.Image = My.Resources.Images.zoom
        btn_HoraireX1.Image = My.Resources.Images.zoom
        btn_HoraireX2.Image = My.Resources.Images.zoom
        btn_HoraireX3.Image = My.Resources.Images.zoom
        btn_HoraireX4.Image = My.Resources.Images.zoom
        btn_HoraireX5.Image = My.Resources.Images.zoom
        btn_HoraireX6.Image = My.Resources.Images.zoom
        ' Only Consulter mode makes the label read-only. The day check boxes are disabled
        ' separately when the days are loaded.
        If _ModeSaisie = eModeSaisie.PER_SAI_Consulter Then
            '   - Implémente une restriction dans le formulaire : pas de modifs possibles
            Me.txt_Libelle.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Méthode de gestion dynamique du Titre ; en fonction du Mode de saisie 
    ''' </summary>
    ''' <remarks>Saisie : 
    '''     Création - %1= Libelle du titre standard  (Ex :  '<frm> : Création') 
    '''     Modification %1 = Titre Standard,  %2 = libellé de l'enregistrement (Ex '<frm> : Modification <%2>')
    '''     Dupl°  - %1= Libelle du titre standard, %2 = code Choisi (zoom) (Ex :  '<frm> : Duplication <%2>') 
    '''     Consultation %1 = Titre Standard,  %2 = Libellé de l'enregistrement (Ex '<frm> : Consultation <%2>')
    ''' </remarks>
    Protected Overrides Sub Formulaire_Gestion_Titre()
        With Me
            ' The title is changed only when a code field name is set and the management class is
            ' loaded. Otherwise the current title stays.
            If Me._strNomChampCode.Trim.Length > 0 AndAlso Not Me._oClassGestion Is Nothing Then
                If Me._oClassGestion.EstCharger Then
                    Select Case _ModeSaisie
                        Case eModeSaisie.PER_SAI_Creation
                            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0105", "Création : %1", _strTitreFenetre)
                        Case eModeSaisie.PER_SAI_Modifier
                            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1521", "Modification : %1 < %2 >", _strTitreFenetre, _oClassGestion.Enregistrement.Item("LIB_SEMAINE_TYPE").ToString)
                        Case eModeSaisie.PER_SAI_Dupliquer
                            ' The duplication title shows the code being duplicated, not the new
                            ' record's label.
                            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1522", "Duplication : %1 < %2 >", _strTitreFenetre, _oClassGestion.Code_Dupliquer)
                        Case eModeSaisie.PER_SAI_Consulter
                            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1523", "Consultation : %1 < %2 >", _strTitreFenetre, _oClassGestion.Enregistrement.Item("LIB_SEMAINE_TYPE").ToString)
                    End Select
                End If
            End If
        End With
    End Sub
#End Region 'Agencement du formulaire

#Region "Modification du formulaire"
    ' ______________________________________________________
    '---------------- GESTION MODIFICATION ----------------
    ' ______________________________________________________

    ''' <summary>
    ''' Commande sur le bouton "Valider" : controle de validite avant validation
    ''' </summary>
    ''' <returns>Valide ou non le controle de validite</returns>
    ''' <remarks>Controles successifs du libelle, 
    ''' des données Obligatoires puis de la longueur du libeé </remarks>
    Protected Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean
        '================================================================
        'SAISIE/PS0 (Pb 0015517)
        'Positionnement des données du formulaire dans la Classe de Gestion 
        'avant traitement
        '================================================================
        f_Positionne_Donnees_Enregistrement()
        '================================================================
        'SAISIE/PS2 VERIFICATION et VALIDATION
        'Appel a la Classe de Gestion qui effectue les controles
        'avant de valider
        '================================================================
        Dim intTypControle As Integer = -1
        
        '================================================================
        'FORMULAIRES/EEM0 
        'E1 Les evenements de messagerie sont desactives lors des traitement
        'internes
        ClasseGestion.Active_Evenement_Message = False

        '================================================================
        If Not ClasseGestion.Valider(intTypControle) Then
            ' Only case 2, the label check, has a control to focus. Any other value, including the
            ' initial -1, leaves focus unchanged. Message events must be re-enabled on this
            ' failure path as well as on success.
            Select Case intTypControle
                'Controle du libelle en cours
                Case 2
                    txt_Libelle.Focus()
            End Select
            '================================================================
            'FORMULAIRES/EEM0'FORMULAIRES/EEM1
            'E2 Reactivation des evenements de messagerie et evocation d'un
            'message par l'intermediaire de la propriete Dernier_Message
            ClasseGestion.Active_Evenement_Message = True
            'FORMULAIRES/ES7 (Pb 0022021) / ES1 (Pb 0014480) / SAV8 (Pb 0014749) 
            p_strMessage = _oClassGestion.Dernier_Message
            '================================================================
            Return False
        End If
        '================================================================
        'FORMULAIRES/EEM1
        'E2 Reactivation des evenements de messagerie et evocation d'un
        'message par l'intermediaire de la propriete Dernier_Message
        ClasseGestion.Active_Evenement_Message = True
        '================================================================
        Return True
    End Function
    ''' <summary>
    ''' The seven days are cleared before loading. Otherwise a day the new record leaves unworked
    ''' would keep the text and colours of the previous record.
    ''' </summary>
    Protected Overrides Sub f_Positionne_Donnees_Formulaire()
        'PAS DE BAS DE FORMULAIRE mais LIBELLE
        'SAISIE/PD0
        'Est-ce que l'on a une Classe de Gestion positionnee et chargee ?
        '###################################################################
        If Me.ClasseGestion.Enregistrement Is Nothing Then Exit Sub
        '###################################################################
        'SAISIE/PD1 RAZ DES CONTROLES AVEC IMPACT BDD
        'Nettoyage du formulaire uniquement des controles dont le contenu ou
        'l'existence (boutons suppression, ...) ont un impact dans la base
        'de donnees.
        '###################################################################
        Call f_Efface_Semaine_Courante()
        'FORMULAIRES/RES0 SAISIE/PD2 SAISIE/PD5
        'Parametrage du formulaire en fonction du mode : le parametrage
        'à partir de la classe de gestion doit etre effectue avant tout
        'chargement de controle.
        '###################################################################
        Me.txt_Libelle.Text = Me.ClasseGestion.Enregistrement.LIB_SEMAINE_TYPE
        '###################################################################
        Call f_Charger_Semaine_Courante()
    End Sub

    ''' <summary>
    ''' Controle de modification de la saisie avant d'envoyer à la fonction de modification dans la base
    ''' </summary>
    ''' <returns>Autorisation de modifier ou non</returns>
    ''' <remarks> Controles apres creation / modification de la Semaine en cours
    ''' </remarks>
    Protected Overrides Function f_Controle_Modification() As Boolean

        '###################################################################
        'Controle sur le libelle (comparaison avec 
        'l'enregistrement courant de la classe de gestion)
        '###################################################################
        If Me.txt_Libelle.Text <> Me.ClasseGestion.Enregistrement.LIB_SEMAINE_TYPE Then Return True
        'FORMULAIRES/SAV2 (Pb 0017213) 
        ' Verifie si les donnees en cours ont ete modifiees par rapport a la classe de gestion
        If Me.ClasseGestion.EstModifie Then Return True
        ' Neither the label nor the management class data differ, so there is nothing to save.
        Return False
    End Function
    ''' <summary>
    ''' Only the label is written back to the record; the day check boxes are not read here. With no
    ''' record positioned, nothing is written.
    ''' </summary>
    Protected Overrides Sub f_Positionne_Donnees_Enregistrement()

        '###################################################################
        'Test/SAISIE/PS0 (Pb 0022838): Est-ce que l'on a une
        ' Classe de Gestion positionnee et chargee ?
        '###################################################################
        If Me.ClasseGestion.Enregistrement Is Nothing Then Exit Sub
        '###################################################################
        'Transfere les données du formulaire dans le résultat chargé
        '###################################################################
        Me.ClasseGestion.Enregistrement.LIB_SEMAINE_TYPE = Me.txt_Libelle.Text
    End Sub
#End Region 'Modification du formulaire

#Region " Méthodes appelées dans Positionnement des données "
    ''' <summary>
    ''' Mise à jour du formulaire à partir de la classe de gestion (cas creation mise a jour que des libelles)
    ''' </summary>
    ''' <remarks>Gestion des Jours Types et des Horaires spéciaux
    ''' Gestion de toutes les couleurs pour les labels du formulaire
    ''' </remarks>
    Private Sub f_Efface_Semaine_Courante()

        '================================================================
        'RAZ Couleurs et textes de labels
        '================================================================
        Dim l_bln_sortie As Boolean = False
        ' The busy flag is raised here only if it is not already set, and it is cleared at the end
        ' only by the call that raised it. A caller that already holds the flag keeps it while the
        ' check boxes are reset.
        If Not _blnCheckEnCours Then
            _blnCheckEnCours = True
            l_bln_sortie = True
        End If
        Dim l_lbl As Label
        Dim l_chkJT As CheckBox
        Dim l_chkHE As CheckBox
        Dim l_intIndJour As Integer
        Dim l_intIndPlage As Integer
        ' Days run 1 to 7 to match the row columns J1 to J7, while control names use suffixes 0 to
        ' 6; day 1 drives lbl_JourType0, chk_JourType0 and chk_HoraireX0.
        For l_intIndJour = 1 To 7
            'RAZ Couleurs et labels
            l_lbl = CType(Me.Controls("lbl_JourType" & (l_intIndJour - 1)), Label)
            ' Reset state for every day: not worked, grey background, both boxes unchecked.
            l_lbl.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1525", "Jour non travaillé") 'Jour non travaillé
            l_lbl.BackColor = SystemColors.Control
            l_chkJT = CType(Me.Controls("chk_JourType" & (l_intIndJour - 1)), CheckBox)
            l_chkHE = CType(Me.Controls("chk_HoraireX" & (l_intIndJour - 1)), CheckBox)
            l_chkJT.Checked = False
            l_chkHE.Checked = False
            For l_intIndPlage = 1 To 5
                l_lbl = CType(Me.Controls("lbl_Plage" & (l_intIndJour - 1) & "_" & (l_intIndPlage - 1)), Label)
                ' Range labels get a zero placeholder and stay hidden until a load fills them.
                l_lbl.Text = "00:00-00:00"
                l_lbl.Visible = False
                l_lbl.BackColor = SystemColors.Control
            Next
            ' These helpers take the 1-based day number, not the 0-based control suffix.
            f_Active_Jour_Horaire(l_intIndJour, False)
            f_Active_Jour_Type(l_intIndJour, False)
        Next l_intIndJour
        'FIN RAZ Couleurs et labels
        If l_bln_sortie Then _blnCheckEnCours = False
    End Sub

    Private Sub f_Charger_Semaine_Courante()
        ' The flag is set for the whole load and cleared at the end whatever its value on entry,
        ' unlike f_Efface_Semaine_Courante.
        Me._blnCheckEnCours = True
        '================================================================
        'On positionne les labels selon les infos de jours types / HE
        '================================================================
        Dim l_chkJT As CheckBox
        Dim l_chkHE As CheckBox
        Dim l_lbl As Label
        Dim l_rowJT As dsCalendrier.JOUR_TYPE_OLDRow
        Dim l_rowSem As dsCalendrier.SEMAINE_TYPERow
        Dim l_intIndJour As Integer
        Dim l_intIndPlage As Integer

        If Me.ClasseGestion.EstCharger AndAlso Not Me.ClasseGestion.Enregistrement Is Nothing Then
            l_rowSem = Me.ClasseGestion.Enregistrement
            For l_intIndJour = 1 To 7
                l_chkJT = CType(Me.Controls("chk_JourType" & (l_intIndJour - 1)), CheckBox)
                l_chkHE = CType(Me.Controls("chk_HoraireX" & (l_intIndJour - 1)), CheckBox)
                ' In Consulter mode both check boxes are disabled, so the day settings cannot be
                ' changed.
                l_chkJT.Enabled = Me._ModeSaisie <> eModeSaisie.PER_SAI_Consulter
                l_chkHE.Enabled = Me._ModeSaisie <> eModeSaisie.PER_SAI_Consulter
                ' A day counts as worked only when its J<n>_COD_JOUR_TYPE is non-empty. Otherwise
                ' the Else branch shows "Jour non travaillé" whatever the two FLAG columns hold.
                If l_rowSem("J" & l_intIndJour & "_COD_JOUR_TYPE").Length > 0 Then
                    l_chkJT.Checked = CBool(l_rowSem("FLAG_J" & l_intIndJour & "_JOUR_TYPE_ACTIF"))
                    l_chkHE.Checked = CBool(l_rowSem("FLAG_J" & l_intIndJour & "_HORAIRE_EXCEPTIONNEL_ACTIF"))
                    ' If both flags are set, the day type wins. Because of the ElseIf, the
                    ' exceptional schedule is then neither displayed nor given its zoom button.
                    If l_chkJT.Checked Then
                        ' The day's type row is reached through the relation
                        ' JOUR_TYPE_SEMAINE_TYPE_J<n>. With no parent row the labels keep whatever
                        ' they already show, but the buttons below are still switched.
                        If l_rowSem.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & l_intIndJour).Length > 0 Then
                            l_rowJT = DirectCast(l_rowSem.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & l_intIndJour)(0), dsCalendrier.JOUR_TYPE_OLDRow)
                            l_lbl = CType(Me.Controls("lbl_JourType" & (l_intIndJour - 1)), Label)
                            l_lbl.Text = l_rowJT.LIB_JOUR_TYPE
                            l_lbl.BackColor = Color.White
                            For l_intIndPlage = 1 To 5
                                l_lbl = CType(Me.Controls("lbl_Plage" & (l_intIndJour - 1) & "_" & (l_intIndPlage - 1)), Label)
                                ' GetPlageHoraire takes ranges 1 to 5, while label suffixes run 0
                                ' to 4. A blank range hides its label, so only filled ranges
                                ' appear.
                                l_lbl.Text = claAppGestionJourOld.GetPlageHoraire(l_rowJT, l_intIndPlage)
                                l_lbl.BackColor = Color.White
                                If l_lbl.Text.Trim.Length > 0 Then
                                    l_lbl.Visible = True
                                Else
                                    l_lbl.Visible = False
                                End If
                            Next
                        End If
                        ' In day-type mode the picker button is shown and the zoom button is
                        ' hidden; the exceptional branch does the opposite. In Consulter mode both
                        ' buttons stay hidden.
                        Me.Controls("btn_HoraireX" & (l_intIndJour - 1)).Visible = False
                        Me.Controls("btn_Action" & (l_intIndJour - 1)).Visible = Me._ModeSaisie <> eModeSaisie.PER_SAI_Consulter
                    ElseIf l_chkHE.Checked Then
                        ' The exceptional schedule is displayed from the same parent day-type row
                        ' as the day-type branch. Only the colour and the button differ.
                        If l_rowSem.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & l_intIndJour).Length > 0 Then
                            l_rowJT = DirectCast(l_rowSem.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & l_intIndJour)(0), dsCalendrier.JOUR_TYPE_OLDRow)
                            l_lbl = CType(Me.Controls("lbl_JourType" & (l_intIndJour - 1)), Label)
                            l_lbl.Text = l_rowJT.LIB_JOUR_TYPE
                            ' A pale red background marks a day shown through its exceptional
                            ' schedule, against white for an active day type.
                            l_lbl.BackColor = Color.FromArgb(255, 230, 230)
                            For l_intIndPlage = 1 To 5
                                l_lbl = CType(Me.Controls("lbl_Plage" & (l_intIndJour - 1) & "_" & (l_intIndPlage - 1)), Label)
                                l_lbl.Text = claAppGestionJourOld.GetPlageHoraire(l_rowJT, l_intIndPlage)
                                l_lbl.BackColor = Color.FromArgb(255, 230, 230)
                                If l_lbl.Text.Trim.Length > 0 Then
                                    l_lbl.Visible = True
                                Else
                                    l_lbl.Visible = False
                                End If
                            Next
                        End If
                        Me.Controls("btn_HoraireX" & (l_intIndJour - 1)).Visible = Me._ModeSaisie <> eModeSaisie.PER_SAI_Consulter
                        Me.Controls("btn_Action" & (l_intIndJour - 1)).Visible = False
                    End If
                Else
                    l_lbl = CType(Me.Controls("lbl_JourType" & (l_intIndJour - 1)), Label)
                    l_lbl.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1525", "Jour non travaillé") 'Jour non travaillé
                    l_lbl.BackColor = SystemColors.Control
                    ' Range labels are only hidden here, not reset.
                    ' f_Positionne_Donnees_Formulaire clears them first through
                    ' f_Efface_Semaine_Courante.
                    For l_intIndPlage = 1 To 5
                        l_lbl = CType(Me.Controls("lbl_Plage" & (l_intIndJour - 1) & "_" & (l_intIndPlage - 1)), Label)
                        l_lbl.Visible = False
                    Next
                    Me.Controls("btn_HoraireX" & (l_intIndJour - 1)).Visible = False
                    Me.Controls("btn_Action" & (l_intIndJour - 1)).Visible = False
                End If
            Next
        End If
        Me._blnCheckEnCours = False
    End Sub

#End Region 'Méthodes appelées dans Positionnement des données

End Class
