Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Calendriers du planning, chacun chargé dans sa classe de gestion, retrouvés par leur code.
    ''' </summary>
    Public Class claAppCollectionGestionCalendrier
        Inherits List(Of claAppGestionCalendrier)

#Region "Variables"

        Private _oBag As claBag
        Private _oPlanning As ClaAppPlanning
        Private _blnLecture_Seule As Boolean

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            _oBag = p_oBag
            _oPlanning = p_oPlanning
        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Les calendriers chargés par Charger le sont en lecture seule.
        ''' </summary>
        Public Property Lecture_Seule() As Boolean
            Get
                Return _blnLecture_Seule
            End Get
            Set(ByVal value As Boolean)
                _blnLecture_Seule = value
            End Set
        End Property

        ''' <summary>
        ''' Calendrier de code p_strCodeCalendrier ; Nothing s'il n'est pas dans la collection.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal p_strCodeCalendrier As String) As claAppGestionCalendrier
            Get
                Return Me.Find(Function(c) c.EstCharger AndAlso c.CodeCalendrier = p_strCodeCalendrier)
            End Get
        End Property

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Charge tous les calendriers du planning : ceux des ressources (dans leur ordre), puis
        ''' ceux qui n'ont qu'années ou semaines (BaseCalendar...).
        ''' </summary>
        Public Function Charger() As Boolean
            Dim l_colCodes As New List(Of String)
            For Each l_oRessource As dsRessource.RESSOURCERow In _oPlanning.dsRessource.RESSOURCE.Select(String.Empty, "ORDRE", DataViewRowState.CurrentRows)
                If Not l_oRessource.IsCOD_CALENDRIERNull Then l_colCodes.Add(l_oRessource.COD_CALENDRIER)
            Next
            For Each l_oAnnee As dsCalendrier.CALENDRIER_ANNEERow In _oPlanning.dsCalendrier.CALENDRIER_ANNEE.Select(String.Empty, "COD_CALENDRIER", DataViewRowState.CurrentRows)
                l_colCodes.Add(l_oAnnee.COD_CALENDRIER)
            Next
            For Each l_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow In _oPlanning.dsCalendrier.CALENDRIER_SEMAINE.Select(String.Empty, "COD_CALENDRIER", DataViewRowState.CurrentRows)
                l_colCodes.Add(l_oSemaine.COD_CALENDRIER)
            Next

            Clear()
            For Each l_strCode As String In l_colCodes.Distinct
                If l_strCode.Trim.Length = 0 Then Continue For
                Dim l_oCalendrier As New claAppGestionCalendrier(_oBag, _oPlanning)
                l_oCalendrier.Lecture_Seule = _blnLecture_Seule
                l_oCalendrier.Active_Evenement_Message = False
                If l_oCalendrier.Charger(l_strCode) Then
                    l_oCalendrier.Active_Evenement_Message = True
                    Add(l_oCalendrier)
                End If
            Next
            Return True
        End Function

#End Region

    End Class

End Namespace
