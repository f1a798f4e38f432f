Imports CalreVo.Controls

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'une ressource (machine, table RESSOURCE) : code unique, section obligatoire,
    ''' calendrier propre (de même code que la ressource), éléments techniques visibles ou non
    ''' sur la machine. Une ressource qu'une tâche utilise ne peut pas être supprimée ; sa
    ''' suppression emporte ses compatibilités d'opérations, ses temps de transition et son
    ''' calendrier.
    ''' </summary>
    Public Class claAppGestionRessource
        Inherits claAppGestionRoot

#Region "Variables"

        ' Visibilité des éléments techniques demandée, appliquée par Enregistrer
        Private _dicElementsVisibles As New Dictionary(Of Integer, Boolean)
        ' La ressource en création est la copie de la ressource Code_Dupliquer
        Private _blnCopie As Boolean
        ' Calendrier de la ressource chargée, lu à la première demande
        Private _oCalendrier As claAppGestionCalendrier

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsRessource.RESSOURCE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsRessource.RESSOURCERow
            Get
                Return CType(MyBase.Enregistrement, dsRessource.RESSOURCERow)
            End Get
        End Property

        ''' <summary>
        ''' Libellé de la ressource chargée.
        ''' </summary>
        Public ReadOnly Property Nom() As String
            Get
                If Enregistrement Is Nothing Then Return String.Empty
                Return f_Texte(Enregistrement("LIB_RESSOURCE"))
            End Get
        End Property

#End Region

#Region "Chargement"

        Public Overrides Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            f_Normaliser(f_Trouver(p_tabCle))
            Return MyBase.Charger(p_tabCle)
        End Function

        Public Overrides Sub Decharger()
            MyBase.Decharger()
            _dicElementsVisibles.Clear()
            _blnCopie = False
            If _oCalendrier IsNot Nothing Then _oCalendrier.Decharger()
            _oCalendrier = Nothing
        End Sub

        Public Overrides Function Dupliquer(ByVal ParamArray p_tabParametres() As Object) As Boolean
            _blnCopie = MyBase.Dupliquer(p_tabParametres)
            Return _blnCopie
        End Function

        ''' <summary>
        ''' Nouvelle ressource : code donné, zones vides, couleur libre suivante, dernière de la
        ''' liste ; une copie garde tout sauf son code, son ordre et son calendrier.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            Dim l_oRessource As dsRessource.RESSOURCERow = CType(p_oRow, dsRessource.RESSOURCERow)
            Dim l_blnVierge As Boolean = l_oRessource.IsNull("COD_RESSOURCE")
            l_oRessource.COD_RESSOURCE = If(p_tabParametres.Length > 0, f_Texte(p_tabParametres(0)), String.Empty)
            l_oRessource.ORDRE = f_Ordre_Suivant(Table)
            l_oRessource.COD_CALENDRIER = String.Empty
            If l_blnVierge Then l_oRessource.COULEUR = Get_Couleur_Suivante().ToArgb
            f_Initialiser_Valeurs(l_oRessource)
        End Sub

#End Region

#Region "Contrôles, enregistrement et suppression"

        ''' <summary>
        ''' Code saisi et unique (erreur 1), libellé saisi (2), section existante (3), unité
        ''' d'oeuvre et opération par défaut connues (4).
        ''' </summary>
        Public Overrides Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            p_intErreur = 0
            If Enregistrement Is Nothing Then Return MyBase.Valider(p_intErreur)
            If Not f_Controler_Code_Libelle("COD_RESSOURCE", "LIB_RESSOURCE", 1, 2, p_intErreur) Then Return False
            If Not Controle_Groupe_Ressource_Change(f_Texte(Enregistrement("COD_GROUPE_RESSOURCE"))) Then
                p_intErreur = 3
                Return False
            End If
            If f_Texte(Enregistrement("COD_UNITE_OEUVRE")).Length > 0 AndAlso _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.FindByCOD_UNITE_OEUVRE(Enregistrement.COD_UNITE_OEUVRE) Is Nothing Then
                p_intErreur = 4
                f_Message("L'unité d'oeuvre '" & Enregistrement.COD_UNITE_OEUVRE & "' n'existe pas.", MessageBoxIcon.Error)
                Return False
            End If
            If f_Texte(Enregistrement("COD_ACTIVITE_DEFAUT")).Length > 0 AndAlso _oPlanning.dsActivite.ACTIVITE.FindByCOD_ACTIVITE(Enregistrement.COD_ACTIVITE_DEFAUT) Is Nothing Then
                p_intErreur = 4
                f_Message("L'opération '" & Enregistrement.COD_ACTIVITE_DEFAUT & "' n'existe pas.", MessageBoxIcon.Error)
                Return False
            End If
            Return MyBase.Valider(p_intErreur)
        End Function

        ''' <summary>
        ''' Vrai si la ressource peut être rangée dans la section p_strCodeGroupe (saisie et
        ''' existante).
        ''' </summary>
        Public Function Controle_Groupe_Ressource_Change(ByVal p_strCodeGroupe As String) As Boolean
            If If(p_strCodeGroupe, String.Empty).Trim.Length = 0 Then
                f_Message("La section doit être saisie.", MessageBoxIcon.Error)
                Return False
            End If
            If _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(p_strCodeGroupe) Is Nothing Then
                f_Message("La section '" & p_strCodeGroupe & "' n'existe pas.", MessageBoxIcon.Error)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Enregistre la ressource : une nouvelle reçoit son calendrier (et, copiée, les éléments
        ''' techniques et le calendrier de la ressource d'origine) ; les tâches de la ressource
        ''' suivent sa section et sont notées pour l'affichage ; les libellés repris dans la liste
        ''' sont mis à jour.
        ''' </summary>
        Public Overrides Function Enregistrer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            Dim l_oRessource As dsRessource.RESSOURCERow = Enregistrement
            Dim l_blnNouvelle As Boolean = EstNouveau
            If f_Texte(l_oRessource("COD_CALENDRIER")).Trim.Length = 0 Then l_oRessource.COD_CALENDRIER = l_oRessource.COD_RESSOURCE
            l_oRessource.SUP_LIB_GROUPE = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.GetLibelle(l_oRessource.COD_GROUPE_RESSOURCE)
            Dim l_oUnite As dsUniteOeuvre.UNITE_OEUVRERow = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.FindByCOD_UNITE_OEUVRE(l_oRessource.COD_UNITE_OEUVRE)
            l_oRessource.SUP_LIB_UNITE = If(l_oUnite Is Nothing, String.Empty, f_Texte(l_oUnite("LIB_UNITE_OEUVRE")))
            Dim l_oActivite As dsActivite.ACTIVITERow = _oPlanning.dsActivite.ACTIVITE.FindByCOD_ACTIVITE(l_oRessource.COD_ACTIVITE_DEFAUT)
            l_oRessource.SUP_LIB_ACTIVITE = If(l_oActivite Is Nothing, String.Empty, f_Texte(l_oActivite("LIB_ACTIVITE")))

            If Not MyBase.Enregistrer() Then Return False

            If l_blnNouvelle AndAlso _blnCopie Then f_Copier_Source(l_oRessource)
            _blnCopie = False
            For Each l_oPaire As KeyValuePair(Of Integer, Boolean) In _dicElementsVisibles
                f_Element_Ressource(l_oRessource.COD_RESSOURCE, l_oPaire.Key).FLAG_ELEMENT_TECHNIQUE_VISIBLE = l_oPaire.Value
            Next
            _dicElementsVisibles.Clear()

            If Not l_blnNouvelle Then
                For Each l_oTache As dsTache.TACHERow In f_Lignes(_oPlanning.dsTache.TACHE, f_Filtre("COD_RESSOURCE", l_oRessource.COD_RESSOURCE))
                    If f_Texte(l_oTache("COD_GROUPE_RESSOURCE")) <> l_oRessource.COD_GROUPE_RESSOURCE Then l_oTache.COD_GROUPE_RESSOURCE = l_oRessource.COD_GROUPE_RESSOURCE
                    Dim l_oModif As New claModifTache(l_oTache.ID_TACHE)
                    l_oModif.ModifierTout()
                    _oPlanning.ColModifTache.Add(l_oModif)
                Next
            End If
            Return True
        End Function

        ''' <summary>
        ''' Supprime la ressource après confirmation, sauf si une tâche l'utilise ; ses
        ''' compatibilités d'opérations (cadences et réglages compris), ses éléments techniques,
        ''' ses temps de transition, sa place dans les modes d'affichage et son calendrier (s'il
        ''' n'est qu'à elle) partent avec elle.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            Dim l_strCode As String = Enregistrement.COD_RESSOURCE
            Dim l_strFiltre As String = f_Filtre("COD_RESSOURCE", l_strCode)
            If Not f_Controler_Usage(f_Nombre_Lignes(_oPlanning.dsTache.TACHE, l_strFiltre) + f_Nombre_Lignes(_oPlanning.dsTache.RESSOURCE_LIEE, l_strFiltre), _
                                     "des tâches utilisent la machine '" & l_strCode & "'") Then Return False
            If Not f_Confirmer("Voulez-vous supprimer la machine '" & l_strCode & " - " & Nom & "' ?") Then Return False

            With _oPlanning
                f_Supprimer_Lignes(.dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCE, l_strFiltre)
                f_Supprimer_Lignes(.dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGE, l_strFiltre)
                f_Supprimer_Lignes(.dsActiviteRessource.ACTIVITE_RESSOURCE, l_strFiltre)
                f_Supprimer_Lignes(.dsActivite.ACTIVITE_RESSOURCE, l_strFiltre)
                f_Supprimer_Lignes(.dsMatriceTransition.MATRICE_TRANSITION, l_strFiltre)
                f_Supprimer_Lignes(.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE, l_strFiltre)
                f_Supprimer_Lignes(.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE, _
                                   f_Filtre("TYPE_GROUPE_OU_RESSOURCE", CInt(ePorteeRessource.Ressource)) & " AND " & f_Filtre("COD_GROUPE_OU_RESSOURCE", l_strCode))
                Dim l_strCalendrier As String = f_Texte(Enregistrement("COD_CALENDRIER"))
                If l_strCalendrier.Length > 0 AndAlso f_Nombre_Lignes(Table, f_Filtre("COD_CALENDRIER", l_strCalendrier)) = 1 Then
                    f_Supprimer_Lignes(.dsCalendrier.CALENDRIER_SEMAINE, f_Filtre("COD_CALENDRIER", l_strCalendrier))
                    f_Supprimer_Lignes(.dsCalendrier.CALENDRIER_ANNEE, f_Filtre("COD_CALENDRIER", l_strCalendrier))
                End If
            End With
            Enregistrement.Delete()
            Decharger()
            Return True
        End Function

        ''' <summary>
        ''' Reprend pour la copie les éléments techniques et le calendrier de la ressource
        ''' d'origine.
        ''' </summary>
        Private Sub f_Copier_Source(ByVal p_oCopie As dsRessource.RESSOURCERow)
            Dim l_oSource As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(Code_Dupliquer)
            If l_oSource Is Nothing Then Exit Sub
            For Each l_oElement As DataRow In f_Lignes(_oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE, f_Filtre("COD_RESSOURCE", Code_Dupliquer))
                f_Copier_Ligne(l_oElement, "COD_RESSOURCE", p_oCopie.COD_RESSOURCE)
            Next
            If f_Texte(l_oSource("COD_CALENDRIER")).Length = 0 OrElse l_oSource.COD_CALENDRIER = p_oCopie.COD_CALENDRIER Then Exit Sub
            For Each l_oTable As DataTable In New DataTable() {_oPlanning.dsCalendrier.CALENDRIER_ANNEE, _oPlanning.dsCalendrier.CALENDRIER_SEMAINE}
                For Each l_oLigne As DataRow In f_Lignes(l_oTable, f_Filtre("COD_CALENDRIER", l_oSource.COD_CALENDRIER))
                    f_Copier_Ligne(l_oLigne, "COD_CALENDRIER", p_oCopie.COD_CALENDRIER)
                Next
            Next
        End Sub

        Private Shared Sub f_Copier_Ligne(ByVal p_oLigne As DataRow, ByVal p_strColonne As String, ByVal p_oValeur As Object)
            Dim l_oCopie As DataRow = p_oLigne.Table.NewRow
            l_oCopie.ItemArray = p_oLigne.ItemArray
            l_oCopie(p_strColonne) = p_oValeur
            If p_oLigne.Table.Rows.Find(Array.ConvertAll(p_oLigne.Table.PrimaryKey, Function(c) l_oCopie(c))) Is Nothing Then p_oLigne.Table.Rows.Add(l_oCopie)
        End Sub

#End Region

#Region "Couleurs"

        ''' <summary>
        ''' Couleurs des machines (la liste des machines repasse la classe en lecture seule après
        ''' une suppression).
        ''' </summary>
        Public Shadows Function Action_Gestion_Couleur(ByVal p_eTypeAction As VSDBListeCouleur.eTypeActionCouleur) As Boolean
            Return f_Gestion_Couleur_Liste(p_eTypeAction)
        End Function

#End Region

#Region "Eléments techniques"

        ''' <summary>
        ''' Eléments techniques configurés (et actifs) visibles sur la machine, par numéro.
        ''' </summary>
        Public Function Elements_Techniques_Actifs() As List(Of dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow)
            Return f_Elements_Techniques(True)
        End Function

        ''' <summary>
        ''' Eléments techniques configurés (et actifs) masqués sur la machine.
        ''' </summary>
        Public Function Elements_Techniques_Inactifs() As List(Of dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow)
            Return f_Elements_Techniques(False)
        End Function

        Public Function Test_Element_Technique_Actif(ByVal p_intNumElement As Integer) As Boolean
            Return Elements_Techniques_Actifs().Exists(Function(r) r.NUM_ELEMENT_TECHNIQUE = p_intNumElement)
        End Function

        ''' <summary>
        ''' Rend l'élément technique visible ou non sur la machine (appliqué à l'enregistrement).
        ''' Masquer un élément est refusé tant que les cadences, les réglages d'une opération sur la
        ''' machine ou ses temps de transition en dépendent.
        ''' </summary>
        Public Function Controle_Element_Technique_Change(ByVal p_intNumElement As Integer, ByVal p_blnVisible As Boolean) As Boolean
            If Enregistrement Is Nothing Then Return False
            If Not p_blnVisible Then
                Dim l_strCode As String = Enregistrement.COD_RESSOURCE
                Dim l_intUsages As Integer = 0
                For Each l_oLien As dsActiviteRessource.ACTIVITE_RESSOURCERow In f_Lignes(_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE, f_Filtre("COD_RESSOURCE", l_strCode))
                    If claAppGestionActiviteRessource.Utilise_Element_Technique(l_oLien, p_intNumElement) Then l_intUsages += 1
                Next
                Dim l_oTransition As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow = _oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE.FindByCOD_RESSOURCENUM_ELEMENT_TECHNIQUE(l_strCode, p_intNumElement)
                If l_oTransition IsNot Nothing AndAlso ((Not l_oTransition.IsFLAG_ACTIVE_MATRICE_TRANSITIONNull AndAlso l_oTransition.FLAG_ACTIVE_MATRICE_TRANSITION) _
                                                        OrElse (Not l_oTransition.IsFLAG_ACTIVE_DUREE_TRANSITION_FIXENull AndAlso l_oTransition.FLAG_ACTIVE_DUREE_TRANSITION_FIXE)) Then l_intUsages += 1
                If Not f_Controler_Usage(l_intUsages, "les cadences, réglages ou temps de transition de la machine dépendent de cet élément technique") Then Return False
            End If
            _dicElementsVisibles(p_intNumElement) = p_blnVisible
            Return True
        End Function

        Private Function f_Elements_Techniques(ByVal p_blnVisibles As Boolean) As List(Of dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow)
            Dim l_col As New List(Of dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow)
            For Each l_oConfig As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow In f_Lignes(_oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE, "", "NUM_ELEMENT_TECHNIQUE")
                If Not l_oConfig.IsFLAG_ACTIFNull AndAlso Not l_oConfig.FLAG_ACTIF Then Continue For
                If f_Element_Visible(l_oConfig.NUM_ELEMENT_TECHNIQUE) = p_blnVisibles Then l_col.Add(l_oConfig)
            Next
            Return l_col
        End Function

        ''' <summary>
        ''' Un élément est visible sur la machine sauf s'il y a été masqué.
        ''' </summary>
        Private Function f_Element_Visible(ByVal p_intNumElement As Integer) As Boolean
            Dim l_blnVisible As Boolean
            If _dicElementsVisibles.TryGetValue(p_intNumElement, l_blnVisible) Then Return l_blnVisible
            If Enregistrement Is Nothing OrElse Enregistrement.RowState = DataRowState.Detached Then Return True
            Dim l_oLigne As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow = _oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE.FindByCOD_RESSOURCENUM_ELEMENT_TECHNIQUE(Enregistrement.COD_RESSOURCE, p_intNumElement)
            Return l_oLigne Is Nothing OrElse l_oLigne.RowState = DataRowState.Deleted OrElse l_oLigne.IsFLAG_ELEMENT_TECHNIQUE_VISIBLENull OrElse l_oLigne.FLAG_ELEMENT_TECHNIQUE_VISIBLE
        End Function

        ''' <summary>
        ''' Ligne RESSOURCE_ELEMENT_TECHNIQUE de la machine pour l'élément (créée sans transition
        ''' si elle n'existe pas).
        ''' </summary>
        Private Function f_Element_Ressource(ByVal p_strCodeRessource As String, ByVal p_intNumElement As Integer) As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow
            Dim l_oTable As dsRessource.RESSOURCE_ELEMENT_TECHNIQUEDataTable = _oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE
            Dim l_oLigne As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow = l_oTable.FindByCOD_RESSOURCENUM_ELEMENT_TECHNIQUE(p_strCodeRessource, p_intNumElement)
            If l_oLigne IsNot Nothing AndAlso l_oLigne.RowState <> DataRowState.Deleted Then Return l_oLigne
            l_oLigne = l_oTable.NewRESSOURCE_ELEMENT_TECHNIQUERow
            l_oLigne.COD_RESSOURCE = p_strCodeRessource
            l_oLigne.NUM_ELEMENT_TECHNIQUE = p_intNumElement
            l_oLigne.FLAG_ELEMENT_TECHNIQUE_VISIBLE = True
            l_oLigne.FLAG_ACTIVE_DUREE_TRANSITION_FIXE = False
            l_oLigne.DUREE_TRANSITION_FIXE = 0
            l_oLigne.FLAG_ACTIVE_MATRICE_TRANSITION = False
            l_oTable.AddRESSOURCE_ELEMENT_TECHNIQUERow(l_oLigne)
            Return l_oLigne
        End Function

#End Region

#Region "Calendrier"

        ''' <summary>
        ''' Calendrier de la ressource chargée (COD_CALENDRIER, à défaut son code), chargé ;
        ''' Nothing sans ressource chargée ou si le calendrier n'existe pas encore (ressource
        ''' nouvelle non enregistrée).
        ''' </summary>
        Public ReadOnly Property Calendrier() As claAppGestionCalendrier
            Get
                If Enregistrement Is Nothing Then Return Nothing
                Dim l_strCode As String = f_Code_Calendrier()
                If _oCalendrier IsNot Nothing AndAlso _oCalendrier.EstCharger AndAlso _oCalendrier.CodeCalendrier = l_strCode Then Return _oCalendrier
                Dim l_oCalendrier As New claAppGestionCalendrier(_oBag, _oPlanning)
                l_oCalendrier.Active_Evenement_Message = False
                Dim l_blnCharge As Boolean = l_oCalendrier.Charger(l_strCode)
                l_oCalendrier.Active_Evenement_Message = True
                If Not l_blnCharge Then Return Nothing
                l_oCalendrier.Lecture_Seule = Lecture_Seule
                _oCalendrier = l_oCalendrier
                Return _oCalendrier
            End Get
        End Property

        ''' <summary>
        ''' Copie l'année p_intAnnee du calendrier p_oSource (semaine annuelle, semaines
        ''' hebdomadaires, jours exceptionnels et fériés) dans le calendrier de la ressource, créé
        ''' au besoin, et l'enregistre. False (Dernier_Message dit pourquoi) sans ressource
        ''' chargée, en lecture seule, vers son propre calendrier ou si la source n'a pas l'année.
        ''' </summary>
        Public Function Copie_Calendrier(ByVal p_oSource As claAppGestionCalendrier, ByVal p_intAnnee As Integer) As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule OrElse p_oSource Is Nothing OrElse Not p_oSource.EstCharger Then Return False
            Dim l_oCalendrier As claAppGestionCalendrier = Calendrier
            If l_oCalendrier Is Nothing Then
                l_oCalendrier = New claAppGestionCalendrier(_oBag, _oPlanning)
                If Not l_oCalendrier.Ajouter(f_Code_Calendrier()) Then Return False
                _oCalendrier = l_oCalendrier
            End If
            If l_oCalendrier.CodeCalendrier = p_oSource.CodeCalendrier Then
                f_Message("Un calendrier ne peut pas être copié sur lui-même.", MessageBoxIcon.Error)
                Return False
            End If
            ' Le message éventuel du calendrier devient celui de la ressource
            l_oCalendrier.Active_Evenement_Message = False
            Dim l_blnCopie As Boolean = l_oCalendrier.Copie(p_oSource, p_intAnnee) AndAlso l_oCalendrier.Enregistrer()
            l_oCalendrier.Active_Evenement_Message = True
            If Not l_blnCopie Then
                If l_oCalendrier.Dernier_Message.Length > 0 Then f_Message(l_oCalendrier.Dernier_Message, MessageBoxIcon.Error)
                Return False
            End If
            If f_Texte(Enregistrement("COD_CALENDRIER")).Trim.Length = 0 Then Enregistrement.COD_CALENDRIER = l_oCalendrier.CodeCalendrier
            Return True
        End Function

        ''' <summary>Code du calendrier de la ressource chargée : COD_CALENDRIER, à défaut son code.</summary>
        Private Function f_Code_Calendrier() As String
            Dim l_strCode As String = f_Texte(Enregistrement("COD_CALENDRIER")).Trim
            If l_strCode.Length = 0 Then l_strCode = f_Texte(Enregistrement("COD_RESSOURCE"))
            Return l_strCode
        End Function

#End Region

    End Class

End Namespace
