Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

''' <summary>
''' Base des fiches de détail d'un élément géré par une classe de gestion (_oClassGestion, une
''' claAppGestionRoot) : la classe charge, ajoute, duplique, valide et enregistre l'élément ; la
''' fiche dérivée copie ses champs vers l'enregistrement (f_Positionne_Donnees_Enregistrement) et
''' de l'enregistrement vers ses champs (f_Positionne_Donnees_Formulaire).
''' </summary>
Public Class frmAdvDetailRoot
    Inherits frmSaisieRoot

#Region "Déclarations"
    Protected WithEvents _oClassGestion As claAppGestionRoot
    ' Enregistrement de l'élément affiché
    Protected _rowDetail As DataRow
    ' Liste qui a ouvert la fiche
    Protected _frmListeParent As frmAdvListeRoot
    ' Titre de la fiche (nature de l'élément) et colonne du code de l'élément
    Protected _strTitreFenetre As String = String.Empty
    Protected _strNomChampCode As String = String.Empty
    ' Vrai pendant un traitement de la fiche : les évènements des contrôles l'ignorent
    Protected _blnActionEnCours As Boolean = False
    ' Vrai quand le code de l'élément peut être changé par ses contrôles
    Protected _blnAutoriseModifCode As Boolean = True
    ' Modification de la saisie faite hors de l'enregistrement de la classe de gestion
    Protected _blnModification As Boolean = False

    Private _blnDonneesModifiees As Boolean = False
#End Region

#Region "Constructeurs"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning, ByVal p_frmListeParent As frmAdvListeRoot)
        MyBase.New(p_oBag, p_oPlanning)
        _frmListeParent = p_frmListeParent
    End Sub
#End Region

#Region "Propriétés"
    ''' <summary>
    ''' Vrai quand au moins un enregistrement a eu lieu depuis l'ouverture de la fiche.
    ''' </summary>
    Public ReadOnly Property Donnees_Modifiees() As Boolean
        Get
            Return _blnDonneesModifiees
        End Get
    End Property
#End Region

#Region "Configuration"
    ''' <summary>
    ''' Mode de saisie de la fiche ; l'élément p_Code est chargé par la fiche dérivée.
    ''' </summary>
    Public Overridable Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, Optional ByVal p_Code As Object = Nothing) As Boolean
        _ModeSaisie = p_Mode
        _FormulaireCharge = False
        _Btn_OK_clic = False
        _Btn_Escape_clic = False
        If _oClassGestion IsNot Nothing Then _oClassGestion.Lecture_Seule = Mode_Consultation
        f_Agencer_Boutons()
        Return True
    End Function

    ''' <summary>Libellés des boutons et titre de la fiche.</summary>
    Protected Overridable Sub Formulaire_Localiser()
        f_Agencer_Boutons()
        Formulaire_Gestion_Titre()
    End Sub

    ''' <summary>Disposition de la fiche selon le mode de saisie.</summary>
    Protected Overridable Sub Formulaire_Agencer()
        f_Agencer_Boutons()
    End Sub

    ''' <summary>
    ''' Titre de la fiche : mode de saisie, nature et code de l'élément.
    ''' </summary>
    Protected Overridable Sub Formulaire_Gestion_Titre()
        If _oLocal Is Nothing OrElse _strTitreFenetre.Length = 0 Then Exit Sub
        Dim l_strCode As String = String.Empty

        If _oClassGestion IsNot Nothing AndAlso _oClassGestion.EstCharger AndAlso _strNomChampCode.Length > 0 _
           AndAlso _oClassGestion.Enregistrement.Table.Columns.Contains(_strNomChampCode) Then
            l_strCode = _oClassGestion.Enregistrement(_strNomChampCode).ToString
        End If
        Select Case _ModeSaisie
            Case eModeSaisie.Creation
                Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0105", "Création : %1", _strTitreFenetre)
            Case eModeSaisie.Duplication
                Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1522", "Duplication : %1 < %2 >", _strTitreFenetre, l_strCode)
            Case eModeSaisie.Consultation
                Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1523", "Consultation : %1 < %2 >", _strTitreFenetre, l_strCode)
            Case Else
                Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1521", "Modification : %1 < %2 >", _strTitreFenetre, l_strCode)
        End Select
    End Sub

    ''' <summary>
    ''' Rafraîchit l'affichage de la fiche (p_eType : parties à rafraîchir).
    ''' </summary>
    Protected Overridable Sub Formulaire_Actualise_Affichage(ByVal eType As eTypeActualisation)
        f_Positionne_Donnees_Formulaire()
        Formulaire_Agencer()
    End Sub

    ''' <summary>
    ''' Élément changé par sa classe de gestion (durées, dates d'une tâche...) : la fiche affichée
    ''' montre ses nouvelles valeurs, hors d'un rafraîchissement déjà en cours.
    ''' </summary>
    Private Sub _oClassGestion_Actualise_Affichage(ByRef sender As Object, ByVal eType As eTypeActualisation) Handles _oClassGestion.Actualise_Affichage
        If Me.Visible AndAlso Not _blnActionEnCours Then Formulaire_Actualise_Affichage(eType)
    End Sub
#End Region

#Region "Saisie"
    ''' <summary>
    ''' Nouvel élément ajouté par la classe de gestion et affiché ; la fiche se ferme si l'ajout
    ''' échoue.
    ''' </summary>
    Protected Overridable Sub Formulaire_Saisie_Initialiser()
        _oClassGestion.Annuler()
        _oClassGestion.Decharger()
        If Not _oClassGestion.Ajouter() Then
            _Btn_Escape_clic = True
            Me.Close()
            Exit Sub
        End If
        _rowDetail = _oClassGestion.Enregistrement
        f_Positionne_Donnees_Formulaire()
        Formulaire_Gestion_Titre()
        _SaisieEnregistree = False
    End Sub

    ''' <summary>
    ''' Élément p_Code chargé par la classe de gestion et affiché ; la fiche se ferme s'il n'est pas
    ''' trouvé. En création sans code, c'est un nouvel élément (frmDetailTache ouvre ainsi la
    ''' tâche à créer).
    ''' </summary>
    Public Overridable Sub Formulaire_Saisie_Charger(ByVal p_Code As Object)
        If _ModeSaisie = eModeSaisie.Creation AndAlso p_Code Is Nothing Then
            Formulaire_Saisie_Initialiser()
            Exit Sub
        End If
        _oClassGestion.Decharger()
        If Not _oClassGestion.Charger(p_Code) Then
            _Btn_Escape_clic = True
            Me.Close()
            Exit Sub
        End If
        _rowDetail = _oClassGestion.Enregistrement
        f_Positionne_Donnees_Formulaire()
        Formulaire_Gestion_Titre()
    End Sub

    ''' <summary>
    ''' Copie de l'élément p_Code créée par la classe de gestion et affichée ; la fiche se ferme
    ''' si la copie échoue.
    ''' </summary>
    Protected Overridable Sub Formulaire_Saisie_Dupliquer(ByVal p_Code As String)
        _oClassGestion.Annuler()
        _oClassGestion.Decharger()
        If Not _oClassGestion.Dupliquer(p_Code) Then
            _Btn_Escape_clic = True
            Me.Close()
            Exit Sub
        End If
        _rowDetail = _oClassGestion.Enregistrement
        f_Positionne_Donnees_Formulaire()
        Formulaire_Gestion_Titre()
    End Sub

    ''' <summary>Champs de la fiche remplis depuis l'enregistrement : le titre suit l'élément.</summary>
    Protected Overridable Sub f_Positionne_Donnees_Formulaire()
        Formulaire_Gestion_Titre()
    End Sub

    ''' <summary>
    ''' Enregistrement rempli depuis les champs de la fiche : le contrôle actif est validé pour
    ''' que sa saisie soit prise en compte.
    ''' </summary>
    Protected Overridable Sub f_Positionne_Donnees_Enregistrement()
        f_ValidateActiveControl()
    End Sub

    ''' <summary>Vrai si la saisie diffère de l'enregistrement chargé.</summary>
    Protected Overridable Function f_Controle_Modification() As Boolean
        Return _blnModification OrElse (_oClassGestion IsNot Nothing AndAlso _oClassGestion.EstModifie)
    End Function

    ''' <summary>Vrai si la saisie a été modifiée depuis son chargement.</summary>
    Protected Overridable Function Formulaire_Saisie_Modification() As Boolean
        If Mode_Consultation OrElse _oClassGestion Is Nothing OrElse Not _oClassGestion.EstCharger Then Return False
        Return f_Controle_Modification()
    End Function

    ''' <summary>
    ''' Contrôle de la saisie par la classe de gestion ; son message est rendu dans p_strMessage.
    ''' </summary>
    Protected Overridable Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean
        f_Positionne_Donnees_Enregistrement()
        _oClassGestion.Active_Evenement_Message = False
        Dim l_blnValide As Boolean = _oClassGestion.Valider()
        _oClassGestion.Active_Evenement_Message = True
        If Not l_blnValide Then p_strMessage = _oClassGestion.Dernier_Message
        Return l_blnValide
    End Function

    ''' <summary>
    ''' Enregistre la saisie. p_Confirmer : l'enregistrement d'une saisie modifiée est d'abord
    ''' proposé (No : rien n'est enregistré, Cancel : la saisie continue). Rend Ok une fois
    ''' l'élément enregistré, Cancel si la saisie est refusée : la saisie continue.
    ''' </summary>
    Protected Overridable Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As MsgBoxResult
        Dim l_strMessage As String = String.Empty

        If Mode_Consultation Then Return MsgBoxResult.No
        If p_Confirmer Then
            If Not Formulaire_Saisie_Modification() Then Return MsgBoxResult.No
            Select Case MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#1560", "Voulez-vous enregistrer les modifications apportées ?"), _
                                        Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.No
                    Return MsgBoxResult.No
                Case DialogResult.Cancel
                    Return MsgBoxResult.Cancel
            End Select
        End If

        If Not Formulaire_Saisie_Valider(l_strMessage) Then
            If l_strMessage.Length > 0 Then MessageBox.Show(Me, l_strMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return MsgBoxResult.Cancel
        End If
        If Not _oClassGestion.Enregistrer() Then
            If _oClassGestion.Dernier_Message.Length > 0 Then MessageBox.Show(Me, _oClassGestion.Dernier_Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return MsgBoxResult.Cancel
        End If

        _SaisieEnregistree = True
        _blnDonneesModifiees = True
        _blnModification = False
        If _frmListeParent IsNot Nothing Then
            _frmListeParent.Formulaire_Raffraichir_Liste(If(_strNomChampCode.Length > 0 AndAlso _rowDetail IsNot Nothing _
                                                           AndAlso _rowDetail.Table.Columns.Contains(_strNomChampCode), _rowDetail(_strNomChampCode), Nothing))
        End If
        Return MsgBoxResult.Ok
    End Function

    ''' <summary>Enregistre la saisie sans confirmation ; vrai si elle est enregistrée.</summary>
    Protected Overridable Function Formulaire_Saisie_Enregistrer() As Boolean
        Return Formulaire_Saisie_Enregistrer(False) = MsgBoxResult.Ok
    End Function

    ''' <summary>Abandon de la saisie : les modifications de l'élément sont annulées.</summary>
    Protected Overridable Sub Formulaire_Saisie_Abandonner()
        If _oClassGestion IsNot Nothing AndAlso _oClassGestion.EstCharger Then _oClassGestion.Annuler()
    End Sub
#End Region

#Region "Fermeture"
    Protected Overrides Function f_Enregistrer_Saisie(ByVal p_Confirmer As Boolean) As Boolean
        Select Case Formulaire_Saisie_Enregistrer(p_Confirmer)
            Case MsgBoxResult.Ok
                Return True
            Case MsgBoxResult.No
                If p_Confirmer Then Formulaire_Saisie_Abandonner()
                Return True
            Case Else
                Return False
        End Select
    End Function

    Protected Overrides Sub f_Abandonner_Saisie()
        Formulaire_Saisie_Abandonner()
    End Sub

    Protected Overrides Sub f_Saisie_Suivante()
        _ModeSaisie = eModeSaisie.Creation
        Formulaire_Agencer()
        Formulaire_Saisie_Initialiser()
    End Sub
#End Region

End Class
