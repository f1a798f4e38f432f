Imports System.Xml.Serialization

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Paramètres d'une liste de tâches paramétrable, tels que les range la colonne SERIALIZE de
    ''' LISTE_PARAMETRABLE (et la recherche courante d'un utilisateur) : restriction temporelle,
    ''' ressources retenues, options, filtres, tris, impression, colonnes et fenêtre. Sérialisé en
    ''' XML par claXmlStream (XmlSerializer) : classes publiques, propriétés en lecture/écriture.
    ''' Les listes sont vides à la construction, pour qu'une lecture ne double pas leur contenu.
    ''' </summary>
    <XmlRoot("ListeParamTache")> _
    Public Class claXMLListeParamTache

#Region "Variables"

        Private _oRestriction As New claXMLListeParamTacheRestriction
        Private _colRessources As New List(Of String)
        Private _oOptions As New claXMLListeParamTacheOptions
        Private _colFiltres As New List(Of claXMLListeParamFiltre)
        Private _colTris As New List(Of claXMLListeParamTri)
        Private _oImpression As New claXMLListeParamImpression
        Private _colChamps As New List(Of claXMLListeParamChamp)
        Private _oFenetre As New claXMLListeParamFenetre

#End Region

#Region "Propriétés"

        ''' <summary>Restriction temporelle (avant / après).</summary>
        Public Property Restriction() As claXMLListeParamTacheRestriction
            Get
                Return _oRestriction
            End Get
            Set(ByVal value As claXMLListeParamTacheRestriction)
                _oRestriction = If(value, New claXMLListeParamTacheRestriction)
            End Set
        End Property

        ''' <summary>Codes des ressources retenues (vide : toutes).</summary>
        <XmlArrayItem("Ressource")> _
        Public Property Liste_Ressources() As List(Of String)
            Get
                Return _colRessources
            End Get
            Set(ByVal value As List(Of String))
                _colRessources = If(value, New List(Of String))
            End Set
        End Property

        ''' <summary>Options de lecture et de mise en évidence.</summary>
        Public Property Options() As claXMLListeParamTacheOptions
            Get
                Return _oOptions
            End Get
            Set(ByVal value As claXMLListeParamTacheOptions)
                _oOptions = If(value, New claXMLListeParamTacheOptions)
            End Set
        End Property

        ''' <summary>Filtres sur les champs (un par zone de filtre occupée).</summary>
        <XmlArrayItem("Filtre")> _
        Public Property Tableau_Filtres() As List(Of claXMLListeParamFiltre)
            Get
                Return _colFiltres
            End Get
            Set(ByVal value As List(Of claXMLListeParamFiltre))
                _colFiltres = If(value, New List(Of claXMLListeParamFiltre))
            End Set
        End Property

        ''' <summary>Critères de tri (zones 0 à 2).</summary>
        <XmlArrayItem("Tri")> _
        Public Property Tableau_Tri() As List(Of claXMLListeParamTri)
            Get
                Return _colTris
            End Get
            Set(ByVal value As List(Of claXMLListeParamTri))
                _colTris = If(value, New List(Of claXMLListeParamTri))
            End Set
        End Property

        ''' <summary>Options d'impression.</summary>
        Public Property Impression() As claXMLListeParamImpression
            Get
                Return _oImpression
            End Get
            Set(ByVal value As claXMLListeParamImpression)
                _oImpression = value
            End Set
        End Property

        ''' <summary>Colonnes affichées, dans leur ordre, avec leur largeur.</summary>
        <XmlArrayItem("Champ")> _
        Public Property Tableau_Champs() As List(Of claXMLListeParamChamp)
            Get
                Return _colChamps
            End Get
            Set(ByVal value As List(Of claXMLListeParamChamp))
                _colChamps = If(value, New List(Of claXMLListeParamChamp))
            End Set
        End Property

        ''' <summary>Etat et position de la fenêtre (Left = -1 : pas de position).</summary>
        Public Property Fenetre() As claXMLListeParamFenetre
            Get
                Return _oFenetre
            End Get
            Set(ByVal value As claXMLListeParamFenetre)
                _oFenetre = If(value, New claXMLListeParamFenetre)
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Restriction temporelle d'une liste : pour chaque côté (avant = passé, après = futur), soit
    ''' une date fixe (Date_Filtre_Temporel_*), soit une période relative à aujourd'hui
    ''' (Nb_Periode_* unités de Type_Periode_*, eTypePeriode).
    ''' </summary>
    Public Class claXMLListeParamTacheRestriction

        Public Property Flag_Active_Filtre_Temporel_Avant As Boolean
        Public Property Date_Filtre_Temporel_Avant As Date
        Public Property Type_Periode_Avant As Short = CShort(eTypePeriode.Annee)
        Public Property Nb_Periode_Avant As Integer

        Public Property Flag_Active_Filtre_Temporel_Apres As Boolean
        Public Property Date_Filtre_Temporel_Apres As Date
        Public Property Type_Periode_Apres As Short = CShort(eTypePeriode.Annee)
        Public Property Nb_Periode_Apres As Integer

    End Class

    ''' <summary>
    ''' Options d'une liste : tâches lues (non planifiées, terminées) et restrictions
    ''' « uniquement » (verrouillées, en alerte de tel type, à contrôler).
    ''' </summary>
    Public Class claXMLListeParamTacheOptions

        Public Property Inclure_Non_Planifie As Boolean = True
        Public Property Inclure_Termine As Boolean = True
        Public Property Uniq_Verrouille As Boolean
        Public Property Uniq_Alerte As Boolean
        Public Property Uniq_Alerte_Marqueur As Boolean
        Public Property Uniq_Alerte_Cycle_Systeme As Boolean
        Public Property Uniq_Alerte_Manuelle As Boolean
        Public Property Uniq_Alerte_Retard As Boolean
        Public Property Uniq_Alerte_Risque_Retard As Boolean
        Public Property Uniq_Alerte_Trop_Tot As Boolean
        Public Property Uniq_AControler As Boolean

    End Class

    ''' <summary>Filtre d'une zone : le champ et le texte saisi.</summary>
    Public Class claXMLListeParamFiltre

        Public Property FieldName As String = String.Empty
        Public Property FilterText As String = String.Empty

    End Class

    ''' <summary>Critère de tri : zone (0 à 2), champ et sens.</summary>
    Public Class claXMLListeParamTri

        Public Property Index As Short
        Public Property FieldName As String = String.Empty
        Public Property Ascending As Boolean = True

    End Class

    ''' <summary>Options d'impression : rupture (champ, saut de page, sous-totaux), totaux, paysage.</summary>
    Public Class claXMLListeParamImpression

        Public Property BreakFieldName As String = String.Empty
        Public Property PageBreak As Boolean
        Public Property BreakSumPrinted As Boolean
        Public Property ReportSumPrinted As Boolean
        Public Property Landscape As Boolean

    End Class

    ''' <summary>Colonne affichée : champ et largeur.</summary>
    Public Class claXMLListeParamChamp

        Public Property FieldName As String = String.Empty
        Public Property Width As Integer

    End Class

    ''' <summary>Etat et position de la fenêtre ; Left = -1 : fenêtre centrée.</summary>
    Public Class claXMLListeParamFenetre

        Public Property WindowState As Integer
        Public Property Left As Integer = -1
        Public Property Top As Integer = -1
        Public Property Width As Integer = 832
        Public Property Height As Integer = 666

    End Class

End Namespace
