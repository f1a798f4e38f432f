Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Groupe de l'historique : une action de l'utilisateur (son libellé), ses éléments, la
    ''' vue (date de gauche, tâches sélectionnées) avant et après l'action, et pour un groupe de
    ''' paramètre les modes de planification avant et après.
    ''' </summary>
    Public Class claAppGroupeHistorique

#Region "Variables"

        Private _strLibelle As String
        Private _colElements As New List(Of claAppHistorique)
        Private _colTacheModifiees As New Collection

        Friend DateGaucheAvant As Date
        Friend TachesAvant As List(Of Integer)
        Friend DateGaucheApres As Date
        Friend TachesApres As List(Of Integer)
        ' Aide à la planification, calage à gauche, calage à droite
        Friend ModesAvant() As Boolean
        Friend ModesApres() As Boolean

#End Region

#Region "Constructeur"

        Friend Sub New(ByVal p_strLibelle As String)
            _strLibelle = If(p_strLibelle, String.Empty)
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property Libelle() As String
            Get
                Return _strLibelle
            End Get
        End Property

        Friend ReadOnly Property Elements() As List(Of claAppHistorique)
            Get
                Return _colElements
            End Get
        End Property

        ''' <summary>
        ''' Enregistrements (TACHERow) des tâches touchées par le groupe, tels qu'ils sont après
        ''' la dernière annulation ou le dernier rétablissement du groupe.
        ''' </summary>
        Public ReadOnly Property TacheModifiees() As Collection
            Get
                Return _colTacheModifiees
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Historique des actions d'un planning (Historique) : les groupes validés peuvent être
    ''' défaits puis refaits ; une nouvelle action efface ce qui pouvait être refait.
    ''' </summary>
    Public Class claAppHistoriquePlanning

#Region "Variables"

        Private _oPlanning As ClaAppPlanning
        Private _colDefaire As New List(Of claAppGroupeHistorique)
        Private _colRefaire As New List(Of claAppGroupeHistorique)
        ' Groupe ouvert et niveau d'imbrication des ouvertures
        Private _oGroupeOuvert As claAppGroupeHistorique
        Private _intNiveau As Integer
        ' Dernier groupe défait ou refait
        Private _oGroupeCourant As claAppGroupeHistorique
        Private _dteDateDebutGauche As Date = Today
        Private _colTacheSelectionnee As New List(Of Integer)

#End Region

#Region "Constructeur"

        Friend Sub New(ByVal p_oPlanning As ClaAppPlanning)
            _oPlanning = p_oPlanning
        End Sub

#End Region

#Region "Groupes"

        ''' <summary>
        ''' Ouvre un groupe ; si un groupe est déjà ouvert, l'action s'y ajoute et il faudra une
        ''' validation de plus pour le fermer.
        ''' </summary>
        Public Sub Ajouter_Groupe(ByVal p_strLibelle As String, _
                                  Optional ByVal p_eType As eTypeGroupeHistorique = Nothing, _
                                  Optional ByVal p_eTypeAction As eTypeActionGroupeHistorique = Nothing, _
                                  Optional ByVal p_dteDateGauche As Object = Nothing, _
                                  Optional ByVal p_colTaches As List(Of Integer) = Nothing)
            If _oGroupeOuvert IsNot Nothing Then
                _intNiveau += 1
                Exit Sub
            End If
            _oGroupeOuvert = New claAppGroupeHistorique(p_strLibelle)
            _intNiveau = 1
            If p_dteDateGauche IsNot Nothing AndAlso TypeOf p_dteDateGauche Is Date Then _oGroupeOuvert.DateGaucheAvant = CDate(p_dteDateGauche)
            _oGroupeOuvert.TachesAvant = f_Copie(p_colTaches)
            If p_eType = eTypeGroupeHistorique.Parametre Then _oGroupeOuvert.ModesAvant = f_Lire_Modes()
        End Sub

        ''' <summary>
        ''' Ferme le groupe ouvert : s'il contient quelque chose, il devient l'action à défaire.
        ''' Rend True quand le groupe a été enregistré comme action à défaire.
        ''' </summary>
        Public Function Valider_Groupe(Optional ByVal p_dteDateGauche As Object = Nothing, _
                                  Optional ByVal p_colTaches As List(Of Integer) = Nothing) As Boolean
            If _oGroupeOuvert Is Nothing Then Return False
            _intNiveau -= 1
            If _intNiveau > 0 Then Return False

            Dim l_oGroupe As claAppGroupeHistorique = _oGroupeOuvert
            _oGroupeOuvert = Nothing
            If p_dteDateGauche IsNot Nothing AndAlso TypeOf p_dteDateGauche Is Date Then l_oGroupe.DateGaucheApres = CDate(p_dteDateGauche)
            l_oGroupe.TachesApres = f_Copie(p_colTaches)
            If l_oGroupe.ModesAvant IsNot Nothing Then l_oGroupe.ModesApres = f_Lire_Modes()

            If l_oGroupe.Elements.Count = 0 AndAlso l_oGroupe.ModesAvant Is Nothing Then Return False
            _colDefaire.Add(l_oGroupe)
            _colRefaire.Clear()
            Return True
        End Function

        ''' <summary>
        ''' Abandonne le groupe ouvert : ce qu'il a enregistré est défait.
        ''' </summary>
        Public Sub Annuler_Groupe()
            If _oGroupeOuvert Is Nothing Then Exit Sub
            Dim l_oGroupe As claAppGroupeHistorique = _oGroupeOuvert
            _oGroupeOuvert = Nothing
            _intNiveau = 0
            f_Defaire_Groupe(l_oGroupe)
        End Sub

        ''' <summary>
        ''' Vide l'historique (après un enregistrement, un changement de configuration...).
        ''' </summary>
        Public Sub Effacer_Tout()
            _colDefaire.Clear()
            _colRefaire.Clear()
            _oGroupeOuvert = Nothing
            _intNiveau = 0
            _oGroupeCourant = Nothing
        End Sub

        Public ReadOnly Property Groupe_En_Cours() As Boolean
            Get
                Return _oGroupeOuvert IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Groupe ouvert, sinon le dernier groupe défait ou refait.
        ''' </summary>
        Public ReadOnly Property Groupe_Courant() As claAppGroupeHistorique
            Get
                If _oGroupeOuvert IsNot Nothing Then Return _oGroupeOuvert
                If _oGroupeCourant Is Nothing Then _oGroupeCourant = New claAppGroupeHistorique(String.Empty)
                Return _oGroupeCourant
            End Get
        End Property

#End Region

#Region "Eléments"

        ''' <summary>
        ''' Ajoute l'élément au groupe ouvert ; hors groupe, il forme à lui seul une action.
        ''' </summary>
        Public Sub Ajouter_Element(ByVal p_oElement As claAppHistorique)
            If p_oElement Is Nothing Then Exit Sub
            If _oGroupeOuvert Is Nothing Then
                Ajouter_Groupe(String.Empty)
                _oGroupeOuvert.Elements.Add(p_oElement)
                Valider_Groupe()
            Else
                _oGroupeOuvert.Elements.Add(p_oElement)
            End If
        End Sub

#End Region

#Region "Défaire / Refaire"

        Public ReadOnly Property Defaire_Possible() As Boolean
            Get
                Return _colDefaire.Count > 0 AndAlso _oGroupeOuvert Is Nothing
            End Get
        End Property

        Public ReadOnly Property Refaire_Possible() As Boolean
            Get
                Return _colRefaire.Count > 0 AndAlso _oGroupeOuvert Is Nothing
            End Get
        End Property

        Public ReadOnly Property Designation_Defaire() As String
            Get
                If _colDefaire.Count = 0 Then Return String.Empty
                Return _colDefaire(_colDefaire.Count - 1).Libelle
            End Get
        End Property

        Public ReadOnly Property Designation_Refaire() As String
            Get
                If _colRefaire.Count = 0 Then Return String.Empty
                Return _colRefaire(_colRefaire.Count - 1).Libelle
            End Get
        End Property

        ''' <summary>
        ''' Date de gauche de la vue à rétablir après la dernière annulation ou le dernier
        ''' rétablissement.
        ''' </summary>
        Public ReadOnly Property DateDebutGauche() As Date
            Get
                Return _dteDateDebutGauche
            End Get
        End Property

        ''' <summary>
        ''' Tâches à resélectionner après la dernière annulation ou le dernier rétablissement.
        ''' </summary>
        Public ReadOnly Property TacheSelectionnee() As List(Of Integer)
            Get
                Return _colTacheSelectionnee
            End Get
        End Property

        ''' <summary>
        ''' Défait la dernière action validée : ses éléments sont remis dans l'ordre inverse.
        ''' </summary>
        Public Sub Defaire(ByVal p_oBag As claBag)
            If Not Defaire_Possible Then Exit Sub
            Dim l_oGroupe As claAppGroupeHistorique = _colDefaire(_colDefaire.Count - 1)
            _colDefaire.RemoveAt(_colDefaire.Count - 1)
            f_Defaire_Groupe(l_oGroupe)
            _colRefaire.Add(l_oGroupe)
            f_Positionner_Vue(l_oGroupe, l_oGroupe.DateGaucheAvant, l_oGroupe.TachesAvant, l_oGroupe.DateGaucheApres)
        End Sub

        ''' <summary>
        ''' Refait la dernière action défaite.
        ''' </summary>
        Public Sub Refaire(ByVal p_oBag As claBag)
            If Not Refaire_Possible Then Exit Sub
            Dim l_oGroupe As claAppGroupeHistorique = _colRefaire(_colRefaire.Count - 1)
            _colRefaire.RemoveAt(_colRefaire.Count - 1)
            f_Appliquer(l_oGroupe, False)
            If l_oGroupe.ModesApres IsNot Nothing Then f_Ecrire_Modes(l_oGroupe.ModesApres)
            _colDefaire.Add(l_oGroupe)
            f_Positionner_Vue(l_oGroupe, l_oGroupe.DateGaucheApres, l_oGroupe.TachesApres, l_oGroupe.DateGaucheAvant)
        End Sub

        Private Sub f_Defaire_Groupe(ByVal p_oGroupe As claAppGroupeHistorique)
            If p_oGroupe.ModesAvant IsNot Nothing Then
                p_oGroupe.ModesApres = f_Lire_Modes()
                f_Ecrire_Modes(p_oGroupe.ModesAvant)
            End If
            f_Appliquer(p_oGroupe, True)
        End Sub

        ''' <summary>
        ''' Défait (ordre inverse) ou refait (ordre direct) les éléments du groupe, contraintes des
        ''' datasets suspendues le temps de l'opération, puis note les tâches touchées.
        ''' </summary>
        Private Sub f_Appliquer(ByVal p_oGroupe As claAppGroupeHistorique, ByVal p_blnDefaire As Boolean)
            Dim l_colDataSets As New List(Of DataSet)
            For Each l_oElement As claAppHistorique In p_oGroupe.Elements
                Dim l_oDataSet As DataSet = l_oElement.Table.DataSet
                If l_oDataSet IsNot Nothing AndAlso Not l_colDataSets.Contains(l_oDataSet) Then l_colDataSets.Add(l_oDataSet)
            Next
            Dim l_tabContraintes(l_colDataSets.Count - 1) As Boolean
            For i As Integer = 0 To l_colDataSets.Count - 1
                l_tabContraintes(i) = l_colDataSets(i).EnforceConstraints
                l_colDataSets(i).EnforceConstraints = False
            Next
            Try
                If p_blnDefaire Then
                    For i As Integer = p_oGroupe.Elements.Count - 1 To 0 Step -1
                        p_oGroupe.Elements(i).Defaire()
                    Next
                Else
                    For Each l_oElement As claAppHistorique In p_oGroupe.Elements
                        l_oElement.Refaire()
                    Next
                End If
            Finally
                For i As Integer = 0 To l_colDataSets.Count - 1
                    l_colDataSets(i).EnforceConstraints = l_tabContraintes(i)
                Next
            End Try

            p_oGroupe.TacheModifiees.Clear()
            Dim l_colId As New List(Of Integer)
            For Each l_oElement As claAppHistorique In p_oGroupe.Elements
                For Each l_intId As Integer In l_oElement.Id_Taches
                    If l_colId.Contains(l_intId) Then Continue For
                    l_colId.Add(l_intId)
                    Dim l_oTache As DataRow = _oPlanning.dsTache.TACHE.Rows.Find(l_intId)
                    If l_oTache IsNot Nothing Then p_oGroupe.TacheModifiees.Add(l_oTache)
                    Dim l_oModif As New claModifTache(l_intId)
                    l_oModif.ModifierTout()
                    If l_oTache Is Nothing Then l_oModif.Action = eTypeActionModification.Suppression
                    _oPlanning.ColModifTache.Add(l_oModif)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Vue à rétablir : la date et la sélection notées pour cet état (à défaut la date de
        ''' l'autre état).
        ''' </summary>
        Private Sub f_Positionner_Vue(ByVal p_oGroupe As claAppGroupeHistorique, ByVal p_dteDate As Date, _
                                      ByVal p_colTaches As List(Of Integer), ByVal p_dteDateAutre As Date)
            _oGroupeCourant = p_oGroupe
            If p_dteDate <> Nothing Then
                _dteDateDebutGauche = p_dteDate
            ElseIf p_dteDateAutre <> Nothing Then
                _dteDateDebutGauche = p_dteDateAutre
            End If
            _colTacheSelectionnee = f_Copie(p_colTaches)
        End Sub

#End Region

#Region "Outils"

        Private Shared Function f_Copie(ByVal p_colTaches As List(Of Integer)) As List(Of Integer)
            If p_colTaches Is Nothing Then Return New List(Of Integer)
            Return New List(Of Integer)(p_colTaches)
        End Function

        Private Function f_Lire_Modes() As Boolean()
            With _oPlanning.SysRegistre
                Return New Boolean() {.Mode_Aide_Planification, .Mode_Calage_Gauche, .Mode_Calage_Droite}
            End With
        End Function

        Private Sub f_Ecrire_Modes(ByVal p_tabModes() As Boolean)
            With _oPlanning.SysRegistre
                .Mode_Aide_Planification = p_tabModes(0)
                .Mode_Calage_Gauche = p_tabModes(1)
                .Mode_Calage_Droite = p_tabModes(2)
            End With
        End Sub

#End Region

    End Class

End Namespace
