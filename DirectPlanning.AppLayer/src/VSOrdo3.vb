Namespace DirectPlanning.VSOrdo3

    ''' <summary>
    ''' Jeu de pondérations des quatre critères de l'ordonnancement V3 (date de fin de la dernière
    ''' tâche, plus grand retard, somme des retards, nombre de tâches en retard), un par lancement
    ''' de la recherche tabou. Propriétés publiques : les grilles s'y lient par leur nom.
    ''' </summary>
    Public Class COEFF_ORDO_V3

#Region "Variables"

        Private _intID_LIGNE As Integer
        Private _decCOEFF_CMAX As Decimal
        Private _decCOEFF_LMAX As Decimal
        Private _decCOEFF_ETI As Decimal
        Private _decCOEFF_EUI As Decimal

#End Region

#Region "Propriétés"

        Public Property ID_LIGNE() As Integer
            Get
                Return _intID_LIGNE
            End Get
            Set(ByVal value As Integer)
                _intID_LIGNE = value
            End Set
        End Property

        ''' <summary>Poids de la date de fin de la dernière tâche.</summary>
        Public Property COEFF_CMAX() As Decimal
            Get
                Return _decCOEFF_CMAX
            End Get
            Set(ByVal value As Decimal)
                _decCOEFF_CMAX = value
            End Set
        End Property

        ''' <summary>Poids du plus grand retard.</summary>
        Public Property COEFF_LMAX() As Decimal
            Get
                Return _decCOEFF_LMAX
            End Get
            Set(ByVal value As Decimal)
                _decCOEFF_LMAX = value
            End Set
        End Property

        ''' <summary>Poids de la somme des retards.</summary>
        Public Property COEFF_ETI() As Decimal
            Get
                Return _decCOEFF_ETI
            End Get
            Set(ByVal value As Decimal)
                _decCOEFF_ETI = value
            End Set
        End Property

        ''' <summary>Poids du nombre de tâches en retard.</summary>
        Public Property COEFF_EUI() As Decimal
            Get
                Return _decCOEFF_EUI
            End Get
            Set(ByVal value As Decimal)
                _decCOEFF_EUI = value
            End Set
        End Property

#End Region

#Region "Comparaison"

        ''' <summary>
        ''' Deux jeux lus du registre sont le même jeu quand ils ont la même position (ID_LIGNE) :
        ''' la fenêtre expert retire de la liste relue le jeu choisi dans sa grille.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim l_oAutre As COEFF_ORDO_V3 = TryCast(obj, COEFF_ORDO_V3)
            Return l_oAutre IsNot Nothing AndAlso l_oAutre.ID_LIGNE = _intID_LIGNE
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return _intID_LIGNE
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Jeux de pondérations d'un niveau de qualité de la recherche, dans l'ordre des lancements ;
    ''' une grille liée à la liste suit ses changements.
    ''' </summary>
    Public Class COL_COEFF_ORDO_V3
        Inherits ComponentModel.BindingList(Of COEFF_ORDO_V3)
    End Class

End Namespace
