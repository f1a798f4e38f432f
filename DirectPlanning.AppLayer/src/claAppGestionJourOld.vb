Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'un jour type de l'ancienne table JOUR_TYPE_OLD (jusqu'à cinq plages horaires),
    ''' encore utilisée par les premiers écrans de calendrier.
    ''' </summary>
    Public Class claAppGestionJourOld
        Inherits claAppGestionJourBase

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsCalendrier.JOUR_TYPE_OLD
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsCalendrier.JOUR_TYPE_OLDRow
            Get
                Return CType(MyBase.Enregistrement, dsCalendrier.JOUR_TYPE_OLDRow)
            End Get
        End Property

#End Region

#Region "Création"

        ''' <summary>
        ''' Nouveau jour type (voir claAppGestionJourBase) ; aucune plage n'est active.
        ''' </summary>
        Public Overloads Function Ajouter(Optional ByVal p_strCode As String = "", Optional ByVal p_strCodeSemaine As String = "", _
                                          Optional ByVal p_objOption As Object = Nothing, Optional ByVal p_eCategorie As eJourType = eJourType.Standard) As Boolean
            Return MyBase.Ajouter(p_strCode, p_strCodeSemaine, p_objOption, p_eCategorie)
        End Function

        Protected Overrides Sub f_Initialiser_Jour(ByVal p_oRow As DataRow, ByVal p_blnCopie As Boolean)
            If p_blnCopie Then Exit Sub
            For l_intPlage As Integer = 1 To 5
                p_oRow("FLAG_PLAGE_" & l_intPlage & "_ACTIVE") = False
            Next
        End Sub

#End Region

#Region "Plages"

        ''' <summary>
        ''' Plage n° p_intPlage (1 à 5) du jour type « hh:mm-hh:mm » ; chaîne vide si elle n'est
        ''' pas active.
        ''' </summary>
        Public Shared Function GetPlageHoraire(ByVal p_oJour As dsCalendrier.JOUR_TYPE_OLDRow, ByVal p_intPlage As Integer) As String
            If p_oJour Is Nothing OrElse p_intPlage < 1 OrElse p_intPlage > 5 Then Return String.Empty
            If p_oJour.IsNull("FLAG_PLAGE_" & p_intPlage & "_ACTIVE") OrElse Not CBool(p_oJour("FLAG_PLAGE_" & p_intPlage & "_ACTIVE")) Then Return String.Empty
            If p_oJour.IsNull("PLAGE_" & p_intPlage & "_DEBUT") OrElse p_oJour.IsNull("PLAGE_" & p_intPlage & "_FIN") Then Return String.Empty
            Return CDate(p_oJour("PLAGE_" & p_intPlage & "_DEBUT")).ToString("HH:mm") & "-" & CDate(p_oJour("PLAGE_" & p_intPlage & "_FIN")).ToString("HH:mm")
        End Function

#End Region

    End Class

End Namespace
