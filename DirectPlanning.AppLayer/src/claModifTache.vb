Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Modification d'une tâche à reporter sur l'affichage : l'action et les parties touchées.
    ''' </summary>
    Public Class claModifTache

#Region "Variables"

        Private _intId_Tache As Integer
        ''' <summary>
        ''' Starts as Modification, so a record on which the caller sets only flags counts as a
        ''' plain modification.
        ''' </summary>
        Private _eAction As eTypeActionModification = eTypeActionModification.Modification

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Flags for the parts of the task to redraw. All start False; ModifierTout or the caller
        ''' sets them, and Cumuler only ever turns them on.
        ''' </summary>
        Public ModifDates As Boolean
        Public ModifProjection As Boolean
        Public ModifEtat As Boolean
        Public ModifAlerte As Boolean
        Public ModifLignes As Boolean
        Public ModifMarqueur As Boolean

        ''' <summary>
        ''' Fixed by the constructor. claColModifTache uses it as its dictionary key, so it keeps
        ''' one record per task.
        ''' </summary>
        Public ReadOnly Property Id_Tache() As Integer
            Get
                Return _intId_Tache
            End Get
        End Property

        Public Property Action() As eTypeActionModification
            Get
                Return _eAction
            End Get
            Set(ByVal value As eTypeActionModification)
                _eAction = value
            End Set
        End Property

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_intId_Tache As Integer)
            _intId_Tache = p_intId_Tache
        End Sub

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Toutes les parties de la tâche sont à redessiner.
        ''' </summary>
        Public Sub ModifierTout()
            ModifDates = True
            ModifProjection = True
            ModifEtat = True
            ModifAlerte = True
            ModifLignes = True
            ModifMarqueur = True
        End Sub

        ''' <summary>
        ''' Cumule une autre modification de la même tâche : une suppression l'emporte, une
        ''' création reste une création, les parties touchées s'ajoutent.
        ''' </summary>
        Friend Sub Cumuler(ByVal p_oModif As claModifTache)
            ' An incoming Suppression always wins, whatever the current action. So Creation
            ' followed by Suppression ends as Suppression.
            If p_oModif.Action = eTypeActionModification.Suppression Then
                _eAction = eTypeActionModification.Suppression
            ElseIf _eAction <> eTypeActionModification.Creation AndAlso _eAction <> eTypeActionModification.Suppression Then
                ' Reached only when the current action is neither Creation nor Suppression, so the
                ' incoming action replaces it. For example, current Modification plus incoming
                ' Creation gives Creation, but current Creation plus incoming Modification stays
                ' Creation.
                _eAction = p_oModif.Action
            End If
            ' The flags are OR-ed, so a part marked by either record stays marked. Merging never
            ' clears a flag.
            ModifDates = ModifDates Or p_oModif.ModifDates
            ModifProjection = ModifProjection Or p_oModif.ModifProjection
            ModifEtat = ModifEtat Or p_oModif.ModifEtat
            ModifAlerte = ModifAlerte Or p_oModif.ModifAlerte
            ModifLignes = ModifLignes Or p_oModif.ModifLignes
            ModifMarqueur = ModifMarqueur Or p_oModif.ModifMarqueur
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Tâches modifiées en attente d'affichage, une entrée par tâche.
    ''' </summary>
    Public Class claColModifTache

        ''' <summary>
        ''' Maps a task id to the single record kept for that task.
        ''' </summary>
        Private _dicModif As New Dictionary(Of Integer, claModifTache)

        ''' <summary>
        ''' Ajoute la modification, ou la cumule avec celle déjà notée pour la même tâche.
        ''' </summary>
        Public Sub Add(ByVal p_oModif As claModifTache)
            Dim l_oExistante As claModifTache = Nothing
            ' When the task already has a record, the incoming object is merged into it and is not
            ' stored itself. Later changes the caller makes to p_oModif are then not seen here.
            ' Otherwise the given object itself becomes the stored record.
            If _dicModif.TryGetValue(p_oModif.Id_Tache, l_oExistante) Then
                l_oExistante.Cumuler(p_oModif)
            Else
                _dicModif.Add(p_oModif.Id_Tache, p_oModif)
            End If
        End Sub

        ''' <summary>
        ''' Returns the dictionary's live value collection, so it reflects later Add and Clear
        ''' calls. Calling either of them while looping over it makes the enumeration throw.
        ''' </summary>
        Public ReadOnly Property Values() As Dictionary(Of Integer, claModifTache).ValueCollection
            Get
                Return _dicModif.Values
            End Get
        End Property

        Public Sub Clear()
            ' After this, the next Add for any task starts a fresh record instead of merging.
            _dicModif.Clear()
        End Sub

    End Class

    ''' <summary>
    ''' Modification d'un lien à reporter sur l'affichage.
    ''' </summary>
    Public Class claModifLien

        ''' <summary>
        ''' Unlike claModifTache, a link record is never merged. All four values are set once by the
        ''' constructor and only read afterwards.
        ''' </summary>
        Private _intNoeud_Source As Integer
        Private _intNoeud_Destination As Integer
        Private _intType As Integer
        Private _eAction As eTypeActionModification

        Public Sub New(ByVal p_intNoeud_Source As Integer, ByVal p_intNoeud_Destination As Integer, _
                       ByVal p_intType As Integer, ByVal p_eAction As eTypeActionModification)
            _intNoeud_Source = p_intNoeud_Source
            _intNoeud_Destination = p_intNoeud_Destination
            _intType = p_intType
            _eAction = p_eAction
        End Sub

        Public ReadOnly Property Noeud_Source() As Integer
            Get
                Return _intNoeud_Source
            End Get
        End Property

        Public ReadOnly Property Noeud_Destination() As Integer
            Get
                Return _intNoeud_Destination
            End Get
        End Property

        Public ReadOnly Property Type() As Integer
            Get
                Return _intType
            End Get
        End Property

        Public ReadOnly Property Action() As eTypeActionModification
            Get
                Return _eAction
            End Get
        End Property

    End Class

End Namespace
