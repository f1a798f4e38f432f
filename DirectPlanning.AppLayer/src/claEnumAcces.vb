Imports System.ComponentModel
Imports System.Reflection

Namespace DirectPlanning.AppLayer

#Region "Attributs des membres d'énumérations"

    ''' <summary>
    ''' Texte localisé d'un membre : code "_#nnnn" et source des ressources (0 = programme).
    ''' </summary>
    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)> _
    Public Class AttributLocalisation
        Inherits Attribute

        Public ReadOnly Code As String
        Public ReadOnly Source As Integer

        Public Sub New(ByVal p_strCode As String, Optional ByVal p_intSource As Integer = 0)
            Code = p_strCode
            Source = p_intSource
        End Sub
    End Class

    ''' <summary>
    ''' Nom de l'image (ressources Images du programme) qui illustre un membre.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)> _
    Public Class AttributImage
        Inherits Attribute

        Public ReadOnly Image As String

        Public Sub New(ByVal p_strImage As String)
            Image = p_strImage
        End Sub
    End Class

    ''' <summary>
    ''' Source d'un membre : extension d'un format d'export, modèle...
    ''' </summary>
    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)> _
    Public Class AttributSource
        Inherits Attribute

        Public ReadOnly Source As String

        Public Sub New(ByVal p_strSource As String)
            Source = p_strSource
        End Sub
    End Class

    ''' <summary>
    ''' Valeur par défaut (code) associée à un membre.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)> _
    Public Class AttributValeurDefaut
        Inherits Attribute

        Public ReadOnly Value As Object

        Public Sub New(ByVal p_oValue As Object)
            Value = p_oValue
        End Sub
    End Class

    ''' <summary>
    ''' Critère rapide : sa nature, le planning minimal qui le propose, sa présence dans la liste
    ''' d'extension de la sélection.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)> _
    Public Class AttributCritereRapide
        Inherits Attribute

        Public ReadOnly TypeCritere As eTypesCriteresRapides
        Public ReadOnly TypePlanning As eTypePlanning
        Public ReadOnly ListeSelection As Boolean

        Public Sub New(ByVal p_eTypeCritere As eTypesCriteresRapides, ByVal p_eTypePlanning As eTypePlanning, ByVal p_blnListeSelection As Boolean)
            TypeCritere = p_eTypeCritere
            TypePlanning = p_eTypePlanning
            ListeSelection = p_blnListeSelection
        End Sub
    End Class

    ''' <summary>
    ''' Données d'un critère : type de dataset du planning, table et colonne lues, classe de
    ''' gestion et numéro de l'enregistrement chargé.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)> _
    Public Class AttributDataSelect
        Inherits Attribute

        Public ReadOnly TypeDataSet As Type
        Public ReadOnly Table As String
        Public ReadOnly Champs As String
        Public ReadOnly Gestion As Type
        Public ReadOnly NumeroDataSelect As Integer

        Public Sub New(ByVal p_oTypeDataSet As Type, ByVal p_strTable As String, ByVal p_strChamps As String, _
                       Optional ByVal p_oGestion As Type = Nothing, Optional ByVal p_intNumeroDataSelect As Integer = 0)
            TypeDataSet = p_oTypeDataSet
            Table = p_strTable
            Champs = p_strChamps
            Gestion = p_oGestion
            NumeroDataSelect = p_intNumeroDataSelect
        End Sub
    End Class

#End Region

    ''' <summary>
    ''' Lecture des attributs portés par les membres des énumérations (description, localisation,
    ''' image, critères rapides...). Un membre sans l'attribut demandé rend une valeur neutre.
    ''' </summary>
    Public Class claEnumAcces

#Region "Lecture des attributs"

        ''' <summary>
        ''' Description du membre (DescriptionAttribute), sinon son nom.
        ''' </summary>
        Public Shared Function GetDescription(ByVal p_eValeur As [Enum]) As String
            Dim l_oAttribut As DescriptionAttribute = f_Attribut(Of DescriptionAttribute)(p_eValeur)
            If l_oAttribut Is Nothing Then Return p_eValeur.ToString
            Return l_oAttribut.Description
        End Function

        Public Shared Function GetCodeLocalisation(ByVal p_eValeur As [Enum]) As String
            Dim l_oAttribut As AttributLocalisation = f_Attribut(Of AttributLocalisation)(p_eValeur)
            If l_oAttribut Is Nothing Then Return String.Empty
            Return l_oAttribut.Code
        End Function

        ''' <summary>
        ''' Source des ressources du texte du membre, sinon p_oDefaut.
        ''' </summary>
        Public Shared Function GetSourceLocalisation(ByVal p_eValeur As [Enum], ByVal p_oDefaut As Object) As Integer
            Dim l_oAttribut As AttributLocalisation = f_Attribut(Of AttributLocalisation)(p_eValeur)
            If l_oAttribut Is Nothing Then Return CInt(p_oDefaut)
            Return l_oAttribut.Source
        End Function

        Public Shared Function GetImageCritere(ByVal p_eValeur As [Enum]) As String
            Dim l_oAttribut As AttributImage = f_Attribut(Of AttributImage)(p_eValeur)
            If l_oAttribut Is Nothing Then Return String.Empty
            Return l_oAttribut.Image
        End Function

        Public Shared Function GetAttribut_Source(ByVal p_eValeur As [Enum]) As String
            Dim l_oAttribut As AttributSource = f_Attribut(Of AttributSource)(p_eValeur)
            If l_oAttribut Is Nothing Then Return String.Empty
            Return l_oAttribut.Source
        End Function

        ''' <summary>
        ''' Valeur par défaut du membre (lue par .Value), ou celle de son attribut DefaultValue (code
        ''' pays des jours fériés) ; à défaut, la valeur numérique du membre.
        ''' </summary>
        Public Shared Function GetTypeValeurDefaut(ByVal p_eValeur As [Enum]) As AttributValeurDefaut
            Dim l_oAttribut As AttributValeurDefaut = f_Attribut(Of AttributValeurDefaut)(p_eValeur)
            Dim l_oDefaut As DefaultValueAttribute = f_Attribut(Of DefaultValueAttribute)(p_eValeur)
            If l_oAttribut Is Nothing AndAlso l_oDefaut IsNot Nothing Then Return New AttributValeurDefaut(l_oDefaut.Value)
            If l_oAttribut Is Nothing Then Return New AttributValeurDefaut(Convert.ToInt32(p_eValeur))
            Return l_oAttribut
        End Function

        Public Shared Function GetTypesCriteresRapides(ByVal p_eValeur As [Enum]) As eTypesCriteresRapides
            Dim l_oAttribut As AttributCritereRapide = f_Attribut(Of AttributCritereRapide)(p_eValeur)
            If l_oAttribut Is Nothing Then Return Nothing
            Return l_oAttribut.TypeCritere
        End Function

        ''' <summary>
        ''' Type de planning à partir duquel le critère est proposé.
        ''' </summary>
        Public Shared Function GetAttribut_TypePlanning(ByVal p_eValeur As [Enum]) As eTypePlanning
            Dim l_oAttribut As AttributCritereRapide = f_Attribut(Of AttributCritereRapide)(p_eValeur)
            If l_oAttribut Is Nothing Then Return Nothing
            Return l_oAttribut.TypePlanning
        End Function

        Public Shared Function GetAttribut_ListeSelection(ByVal p_eValeur As [Enum]) As Boolean
            Dim l_oAttribut As AttributCritereRapide = f_Attribut(Of AttributCritereRapide)(p_eValeur)
            Return l_oAttribut IsNot Nothing AndAlso l_oAttribut.ListeSelection
        End Function

        ''' <summary>
        ''' Données lues par le critère : type de dataset, table, colonne. Les trois derniers
        ''' paramètres ne sont renseignés par aucun attribut et reviennent inchangés.
        ''' </summary>
        Public Shared Sub GetAttribut_Data_Select(ByVal p_eValeur As [Enum], ByRef p_oTypeDataSet As Type, _
                                                  ByRef p_strTable As String, ByRef p_strChamps As String, _
                                                  ByRef p_strFiltre As String, ByRef p_strTri As String, ByRef p_strCode As String)
            Dim l_oAttribut As AttributDataSelect = f_Attribut(Of AttributDataSelect)(p_eValeur)
            If l_oAttribut Is Nothing Then
                p_oTypeDataSet = Nothing
                p_strTable = String.Empty
                p_strChamps = String.Empty
            Else
                p_oTypeDataSet = l_oAttribut.TypeDataSet
                p_strTable = l_oAttribut.Table
                p_strChamps = l_oAttribut.Champs
            End If
        End Sub

        ''' <summary>
        ''' Classe de gestion (claAppGestion*) qui charge l'enregistrement du critère, ou Nothing.
        ''' </summary>
        Public Shared Function GetGestionConfig(ByVal p_eValeur As [Enum]) As Type
            Dim l_oAttribut As AttributDataSelect = f_Attribut(Of AttributDataSelect)(p_eValeur)
            If l_oAttribut Is Nothing Then Return Nothing
            Return l_oAttribut.Gestion
        End Function

        Public Shared Function GetNumeroDataSelect(ByVal p_eValeur As [Enum]) As Integer
            Dim l_oAttribut As AttributDataSelect = f_Attribut(Of AttributDataSelect)(p_eValeur)
            If l_oAttribut Is Nothing Then Return 0
            Return l_oAttribut.NumeroDataSelect
        End Function

        ''' <summary>
        ''' Valeur par défaut du membre (DefaultValueAttribute), ou Nothing.
        ''' </summary>
        Friend Shared Function GetValeurDefaut(ByVal p_eValeur As [Enum]) As Object
            Dim l_oAttribut As DefaultValueAttribute = f_Attribut(Of DefaultValueAttribute)(p_eValeur)
            If l_oAttribut Is Nothing Then Return Nothing
            Return l_oAttribut.Value
        End Function

#End Region

#Region "Outils"

        ''' <summary>
        ''' Attribut T porté par un membre de même valeur (les alias d'un membre partagent ses
        ''' attributs), ou Nothing (valeur hors énumération comprise).
        ''' </summary>
        Private Shared Function f_Attribut(Of T As Attribute)(ByVal p_eValeur As [Enum]) As T
            If p_eValeur Is Nothing Then Return Nothing
            For Each l_oChamp As FieldInfo In p_eValeur.GetType.GetFields(BindingFlags.Public Or BindingFlags.Static)
                If Not p_eValeur.Equals(l_oChamp.GetValue(Nothing)) Then Continue For
                Dim l_oAttribut As T = DirectCast(Attribute.GetCustomAttribute(l_oChamp, GetType(T)), T)
                If l_oAttribut IsNot Nothing Then Return l_oAttribut
            Next
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
