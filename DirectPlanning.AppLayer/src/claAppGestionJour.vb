Imports System.Text.RegularExpressions
Imports CalreVo.Kernel

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'un jour type (JOUR_TYPE) et de ses plages de travail : la journée entière ou
    ''' les factions matin, après-midi et nuit, chacune avec son détail (JOUR_TYPE_DETAIL, voir
    ''' claAppGestionDetailJour). Les jours types standard (catégorie 1) forment la liste des jours
    ''' types ; les autres appartiennent à une semaine (horaire spécifique ou exceptionnel d'un
    ''' calendrier) et leur code porte celui de la semaine et, pour un calendrier, la date du jour.
    ''' Un jour type utilisé par une semaine type ou système (non supprimable) ne peut pas être
    ''' supprimé.
    ''' </summary>
    Public Class claAppGestionJour
        Inherits claAppGestionJourBase

#Region "Constantes"

        Public Const JOUR_NON_TRAVAILLE As String = "JT_NT"
        Public Const JOUR_FERIE As String = "JT_FERIE"

        ' Code d'un jour daté : <calendrier>-aaaa-mm-jj-JT (suivi de _n s'il est déjà pris)
        Private Shared ReadOnly _oRegexJourDate As New Regex("-(\d{4})-(\d{2})-(\d{2})-JT(_\d+)?$")

        Private Shared ReadOnly _tabFactions() As eFaction = {eFaction.Jour, eFaction.Matin, eFaction.ApresMidi, eFaction.Nuit}

#End Region

#Region "Variables"

        ' Détail de chaque faction du jour type chargé
        Private _dicDetails As New Dictionary(Of eFaction, claAppGestionDetailJour)

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsCalendrier.JOUR_TYPE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsCalendrier.JOUR_TYPERow
            Get
                Return CType(MyBase.Enregistrement, dsCalendrier.JOUR_TYPERow)
            End Get
        End Property

        ''' <summary>Code du jour type chargé ; chaîne vide sans jour chargé.</summary>
        Public ReadOnly Property CODE_JOUR_TYPE() As String
            Get
                If Enregistrement Is Nothing Then Return String.Empty
                Return Enregistrement.COD_JOUR_TYPE
            End Get
        End Property

        ''' <summary>Libellé du jour type chargé ; chaîne vide sans jour chargé.</summary>
        Public Property LIB_JOUR_TYPE() As String
            Get
                If Enregistrement Is Nothing OrElse Enregistrement.IsLIB_JOUR_TYPENull Then Return String.Empty
                Return Enregistrement.LIB_JOUR_TYPE
            End Get
            Set(ByVal value As String)
                Enregistrement.LIB_JOUR_TYPE = value
            End Set
        End Property

        Public Property EST_SUPPRIMABLE() As Boolean
            Get
                Return f_Drapeau("FLAG_SUPPRIMABLE")
            End Get
            Set(ByVal value As Boolean)
                Enregistrement.FLAG_SUPPRIMABLE = value
            End Set
        End Property

        Public ReadOnly Property Categorie() As eJourType
            Get
                If Enregistrement Is Nothing OrElse Enregistrement.IsCATEGORIE_JOUR_TYPENull Then Return eJourType.Standard
                Return CType(Enregistrement.CATEGORIE_JOUR_TYPE, eJourType)
            End Get
        End Property

        Public Property FLAG_FACTION_JOUR_ACTIVE() As Boolean
            Get
                Return f_Drapeau("FLAG_FACTION_JOUR_ACTIVE")
            End Get
            Set(ByVal value As Boolean)
                Enregistrement.FLAG_FACTION_JOUR_ACTIVE = value
            End Set
        End Property

        Public Property FLAG_FACTION_MATIN_ACTIVE() As Boolean
            Get
                Return f_Drapeau("FLAG_FACTION_MATIN_ACTIVE")
            End Get
            Set(ByVal value As Boolean)
                Enregistrement.FLAG_FACTION_MATIN_ACTIVE = value
            End Set
        End Property

        Public Property FLAG_FACTION_APRESMIDI_ACTIVE() As Boolean
            Get
                Return f_Drapeau("FLAG_FACTION_APRESMIDI_ACTIVE")
            End Get
            Set(ByVal value As Boolean)
                Enregistrement.FLAG_FACTION_APRESMIDI_ACTIVE = value
            End Set
        End Property

        Public Property FLAG_FACTION_NUIT_ACTIVE() As Boolean
            Get
                Return f_Drapeau("FLAG_FACTION_NUIT_ACTIVE")
            End Get
            Set(ByVal value As Boolean)
                Enregistrement.FLAG_FACTION_NUIT_ACTIVE = value
            End Set
        End Property

        ''' <summary>
        ''' Détail de la faction p_eFaction du jour chargé (existant ou prêt à être créé) ; Nothing
        ''' sans jour chargé.
        ''' </summary>
        Public ReadOnly Property Details_Jour(ByVal p_eFaction As eFaction) As claAppGestionDetailJour
            Get
                Dim l_oDetail As claAppGestionDetailJour = Nothing
                _dicDetails.TryGetValue(p_eFaction, l_oDetail)
                Return l_oDetail
            End Get
        End Property

#End Region

#Region "Chargement et création"

        Public Overrides Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            If Not MyBase.Charger(p_tabCle) Then Return False
            f_Charger_Details(Nothing)
            Return True
        End Function

        Public Overrides Sub Decharger()
            MyBase.Decharger()
            If _dicDetails IsNot Nothing Then _dicDetails.Clear()
        End Sub

        ''' <summary>
        ''' Nouveau jour type, Ajouter(code, code de la semaine, option, catégorie) (voir
        ''' claAppGestionJourBase), et le détail vierge de ses factions.
        ''' </summary>
        Public Overrides Function Ajouter(ByVal ParamArray p_tabParametres() As Object) As Boolean
            If Not MyBase.Ajouter(p_tabParametres) Then Return False
            f_Charger_Details(Nothing)
            Return True
        End Function

        ''' <summary>
        ''' Copie du jour type chargé, détails compris, sous un nouveau code.
        ''' </summary>
        Public Overrides Function Dupliquer(ByVal ParamArray p_tabParametres() As Object) As Boolean
            If Enregistrement Is Nothing Then Return MyBase.Dupliquer(p_tabParametres)
            Dim l_colSource As New Dictionary(Of eFaction, Object())
            For Each l_oPaire As KeyValuePair(Of eFaction, claAppGestionDetailJour) In _dicDetails
                If l_oPaire.Value.EstCharger Then l_colSource.Add(l_oPaire.Key, l_oPaire.Value.Enregistrement.ItemArray)
            Next
            If Not MyBase.Dupliquer(p_tabParametres) Then Return False
            f_Charger_Details(l_colSource)
            Return True
        End Function

        Protected Overrides Sub f_Initialiser_Jour(ByVal p_oRow As DataRow, ByVal p_blnCopie As Boolean)
            Dim l_oJour As dsCalendrier.JOUR_TYPERow = CType(p_oRow, dsCalendrier.JOUR_TYPERow)
            l_oJour.ORDRE = f_Ordre_Suivant(l_oJour.CATEGORIE_JOUR_TYPE)
            If p_blnCopie Then Exit Sub
            l_oJour.COULEUR = Get_Couleur_Suivante().ToArgb
            l_oJour.FLAG_FACTION_JOUR_ACTIVE = False
            l_oJour.FLAG_FACTION_MATIN_ACTIVE = False
            l_oJour.FLAG_FACTION_APRESMIDI_ACTIVE = False
            l_oJour.FLAG_FACTION_NUIT_ACTIVE = False
        End Sub

        ''' <summary>
        ''' Détail de chaque faction : ligne existante, sinon nouveau détail (valeurs de
        ''' p_colSource s'il y en a : copie).
        ''' </summary>
        Private Sub f_Charger_Details(ByVal p_colSource As Dictionary(Of eFaction, Object()))
            _dicDetails.Clear()
            Dim l_strCode As String = Enregistrement.COD_JOUR_TYPE
            For Each l_eFaction As eFaction In _tabFactions
                Dim l_oDetail As New claAppGestionDetailJour(_oBag, _oPlanning)
                Dim l_oRow As dsCalendrier.JOUR_TYPE_DETAILRow = Nothing
                If Not EstNouveau Then l_oRow = _oPlanning.dsCalendrier.JOUR_TYPE_DETAIL.FindByCOD_JOUR_TYPEFACTION(l_strCode, CInt(l_eFaction))
                If l_oRow IsNot Nothing Then
                    l_oDetail.Charger_Enregistrement(l_oRow)
                Else
                    l_oDetail.Ajouter(l_strCode, CInt(l_eFaction))
                    If p_colSource IsNot Nothing AndAlso p_colSource.ContainsKey(l_eFaction) Then
                        l_oDetail.Enregistrement.ItemArray = p_colSource(l_eFaction)
                        l_oDetail.Enregistrement.COD_JOUR_TYPE = l_strCode
                    End If
                End If
                _dicDetails.Add(l_eFaction, l_oDetail)
            Next
        End Sub

        ''' <summary>
        ''' Copie dans le jour chargé le contenu de p_oSource : libellé, couleur, factions et, avec
        ''' p_blnDetails, les heures et pauses de chaque faction ; le code avec p_blnCode.
        ''' </summary>
        Public Function Copie(ByVal p_oSource As claAppGestionJour, ByVal p_blnCode As Boolean, ByVal p_blnDetails As Boolean) As Boolean
            If Enregistrement Is Nothing OrElse p_oSource Is Nothing OrElse Not p_oSource.EstCharger Then Return False
            If p_blnCode Then Enregistrement.COD_JOUR_TYPE = p_oSource.CODE_JOUR_TYPE
            Enregistrement.LIB_JOUR_TYPE = p_oSource.LIB_JOUR_TYPE
            If Not p_oSource.Enregistrement.IsCOULEURNull Then Enregistrement.COULEUR = p_oSource.Enregistrement.COULEUR
            FLAG_FACTION_JOUR_ACTIVE = p_oSource.FLAG_FACTION_JOUR_ACTIVE
            FLAG_FACTION_MATIN_ACTIVE = p_oSource.FLAG_FACTION_MATIN_ACTIVE
            FLAG_FACTION_APRESMIDI_ACTIVE = p_oSource.FLAG_FACTION_APRESMIDI_ACTIVE
            FLAG_FACTION_NUIT_ACTIVE = p_oSource.FLAG_FACTION_NUIT_ACTIVE
            If p_blnDetails Then
                For Each l_eFaction As eFaction In _tabFactions
                    Dim l_oDetailSource As claAppGestionDetailJour = p_oSource.Details_Jour(l_eFaction)
                    Dim l_oDetail As claAppGestionDetailJour = Details_Jour(l_eFaction)
                    If l_oDetailSource Is Nothing OrElse Not l_oDetailSource.EstCharger OrElse l_oDetail Is Nothing Then Continue For
                    For Each l_oColonne As DataColumn In l_oDetail.Enregistrement.Table.Columns
                        If l_oColonne.ColumnName = "COD_JOUR_TYPE" OrElse l_oColonne.ColumnName = "FACTION" Then Continue For
                        l_oDetail.Enregistrement(l_oColonne) = l_oDetailSource.Enregistrement(l_oColonne.ColumnName)
                    Next
                Next
            End If
            Return True
        End Function

#End Region

#Region "Validation, enregistrement, suppression"

        ''' <summary>
        ''' Enregistre le jour type puis le détail de ses factions actives ; le détail d'une faction
        ''' retirée est supprimé.
        ''' </summary>
        Public Overrides Function Enregistrer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            Dim l_strCode As String = Enregistrement.COD_JOUR_TYPE
            If Not MyBase.Enregistrer() Then Return False
            For Each l_eFaction As eFaction In _tabFactions
                Dim l_oDetail As claAppGestionDetailJour = Details_Jour(l_eFaction)
                If l_oDetail Is Nothing OrElse Not l_oDetail.EstCharger Then Continue For
                If f_Faction_Active(l_eFaction) Then
                    If l_oDetail.EstNouveau Then l_oDetail.Enregistrement.COD_JOUR_TYPE = l_strCode
                    l_oDetail.Enregistrer()
                ElseIf Not l_oDetail.EstNouveau Then
                    l_oDetail.Supprimer()
                    l_oDetail.Enregistrer()
                    l_oDetail.Ajouter(l_strCode, CInt(l_eFaction))
                End If
            Next
            Return True
        End Function

        Public Overrides Sub Annuler()
            Dim l_blnNouveau As Boolean = EstNouveau
            MyBase.Annuler()
            If l_blnNouveau Then
                _dicDetails.Clear()
            Else
                For Each l_oDetail As claAppGestionDetailJour In _dicDetails.Values
                    l_oDetail.Annuler()
                Next
            End If
        End Sub

        ''' <summary>
        ''' Le jour type part avec son détail.
        ''' </summary>
        Protected Overrides Sub f_Supprimer_Jour()
            f_Supprimer_Jour_Type(_oPlanning.dsCalendrier, Enregistrement.COD_JOUR_TYPE)
        End Sub

        ''' <summary>
        ''' Supprime un jour type et son détail des tables.
        ''' </summary>
        Friend Shared Sub f_Supprimer_Jour_Type(ByVal p_dsCalendrier As dsCalendrier, ByVal p_strCode As String)
            For Each l_oDetail As DataRow In p_dsCalendrier.JOUR_TYPE_DETAIL.Select("COD_JOUR_TYPE = " & SqlTools.PrepareString(p_strCode), String.Empty, DataViewRowState.CurrentRows)
                l_oDetail.Delete()
            Next
            Dim l_oJour As dsCalendrier.JOUR_TYPERow = p_dsCalendrier.JOUR_TYPE.FindByCOD_JOUR_TYPE(p_strCode)
            If l_oJour IsNot Nothing Then l_oJour.Delete()
        End Sub

#End Region

#Region "Heures des factions"

        ''' <summary>
        ''' Heures de début et de fin de la faction en minutes depuis minuit (fin de journée :
        ''' 1440) ; 0 et 0 sans détail.
        ''' </summary>
        Public Sub getHeureFaction(ByVal p_eFaction As eFaction, ByRef p_intDebut As Integer, ByRef p_intFin As Integer)
            p_intDebut = 0
            p_intFin = 0
            Dim l_oDetail As claAppGestionDetailJour = Details_Jour(p_eFaction)
            If l_oDetail IsNot Nothing AndAlso l_oDetail.EstCharger Then l_oDetail.Heures(p_intDebut, p_intFin)
        End Sub

        ''' <summary>
        ''' Heures de la pause n° p_intPause (1 à 4) de la faction, en minutes ; False si elle
        ''' n'est pas active.
        ''' </summary>
        Public Function getPauseFaction(ByVal p_eFaction As eFaction, ByVal p_intPause As Integer, ByRef p_intDebut As Integer, ByRef p_intFin As Integer) As Boolean
            Dim l_oDetail As claAppGestionDetailJour = Details_Jour(p_eFaction)
            If l_oDetail Is Nothing OrElse Not l_oDetail.EstCharger Then Return False
            Return l_oDetail.Pause(p_intPause, p_intDebut, p_intFin)
        End Function

        ''' <summary>
        ''' Plage de la faction « hh:mm-hh:mm » ; chaîne vide si elle n'est pas travaillée.
        ''' </summary>
        Public Function GetPlageHoraire(ByVal p_eFaction As eFaction) As String
            If Enregistrement Is Nothing OrElse Not f_Faction_Active(p_eFaction) Then Return String.Empty
            Dim l_intDebut, l_intFin As Integer
            getHeureFaction(p_eFaction, l_intDebut, l_intFin)
            Return f_Heure(l_intDebut) & "-" & f_Heure(l_intFin)
        End Function

        Friend Shared Function f_Heure(ByVal p_intMinutes As Integer) As String
            Dim l_intMinutes As Integer = p_intMinutes Mod MINUTES_24H00
            Return (l_intMinutes \ 60).ToString("00") & ":" & (l_intMinutes Mod 60).ToString("00")
        End Function

        Friend Function f_Faction_Active(ByVal p_eFaction As eFaction) As Boolean
            Select Case p_eFaction
                Case eFaction.Jour
                    Return FLAG_FACTION_JOUR_ACTIVE
                Case eFaction.Matin
                    Return FLAG_FACTION_MATIN_ACTIVE
                Case eFaction.ApresMidi
                    Return FLAG_FACTION_APRESMIDI_ACTIVE
                Case eFaction.Nuit
                    Return FLAG_FACTION_NUIT_ACTIVE
            End Select
            Return False
        End Function

#End Region

#Region "Codes"

        ''' <summary>
        ''' Date du jour d'un jour type de calendrier, lue dans son code ; Date.MinValue pour un
        ''' autre code.
        ''' </summary>
        Public Shared Function GetDateJour(ByVal p_strCode As String) As Date
            Dim l_oMatch As Match = _oRegexJourDate.Match(If(p_strCode, String.Empty))
            If Not l_oMatch.Success Then Return Date.MinValue
            Return New Date(CInt(l_oMatch.Groups(1).Value), CInt(l_oMatch.Groups(2).Value), CInt(l_oMatch.Groups(3).Value))
        End Function

        ''' <summary>
        ''' Code d'un nouveau jour type (voir Ajouter), libre dans la table.
        ''' </summary>
        Friend Shared Function f_Nouveau_Code(ByVal p_oTable As DataTable, ByVal p_strSemaine As String, ByVal p_oOption As Object) As String
            Dim l_strBase As String
            Dim l_oMatch As Match = claAppGestionSemaine._oRegexSemaineDate.Match(If(p_strSemaine, String.Empty))
            Dim l_dteJour As Date = Date.MinValue

            If TypeOf p_oOption Is Date Then
                l_dteJour = CDate(p_oOption).Date
            ElseIf l_oMatch.Success AndAlso p_oOption IsNot Nothing AndAlso IsNumeric(p_oOption) Then
                l_dteJour = New Date(CInt(l_oMatch.Groups(2).Value), CInt(l_oMatch.Groups(3).Value), CInt(l_oMatch.Groups(4).Value)).AddDays(CInt(p_oOption) - 1)
            End If

            If l_dteJour <> Date.MinValue AndAlso p_strSemaine.Length > 0 Then
                l_strBase = If(l_oMatch.Success, l_oMatch.Groups(1).Value, p_strSemaine) & "-" & l_dteJour.ToString("yyyy-MM-dd") & "-JT"
            ElseIf p_strSemaine.Length > 0 AndAlso p_oOption IsNot Nothing AndAlso IsNumeric(p_oOption) Then
                l_strBase = p_strSemaine & "-J" & CInt(p_oOption)
            Else
                Dim l_intNumero As Integer = 1
                While p_oTable.Rows.Find("JT_" & l_intNumero) IsNot Nothing
                    l_intNumero += 1
                End While
                Return "JT_" & l_intNumero
            End If

            Dim l_strCode As String = l_strBase
            Dim l_intSuite As Integer = 1
            While p_oTable.Rows.Find(l_strCode) IsNot Nothing
                l_intSuite += 1
                l_strCode = l_strBase & "_" & l_intSuite
            End While
            Return l_strCode
        End Function

        Private Function f_Ordre_Suivant(ByVal p_intCategorie As Integer) As Integer
            Dim l_oMax As Object = _oPlanning.dsCalendrier.JOUR_TYPE.Compute("MAX(ORDRE)", "CATEGORIE_JOUR_TYPE = " & p_intCategorie)
            Return If(IsDBNull(l_oMax), 1, CInt(l_oMax) + 1)
        End Function

        Private Function f_Drapeau(ByVal p_strColonne As String) As Boolean
            If Enregistrement Is Nothing OrElse Enregistrement.IsNull(p_strColonne) Then Return False
            Return CBool(Enregistrement(p_strColonne))
        End Function

        ''' <summary>
        ''' Les couleurs de la liste sont celles des jours types standard.
        ''' </summary>
        Protected Overrides Function f_Filtre_Couleur() As String
            Return "CATEGORIE_JOUR_TYPE = " & CInt(eJourType.Standard)
        End Function

#End Region

    End Class

End Namespace
