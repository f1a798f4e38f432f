Imports CalreVo.Controls

''' <summary>
''' Colonne d'une liste frmAdvListeRoot : une colonne de la table source (ou une colonne ajoutée
''' qui lit la valeur d'une table liée par une relation) avec son titre, sa largeur, sa
''' visibilité et son format dans la grille.
''' </summary>
Public Class Colonne

#Region "Déclarations"
    ''' <summary>Nom de la colonne dans la liste (nom de la colonne de la table en général).</summary>
    Public strNom As String = String.Empty
    ''' <summary>Colonne de la table affichée ; vide : strNom.</summary>
    Public strMapping As String = String.Empty
    Public strTitre As String = String.Empty
    Public intWidth As Integer = 100
    ''' <summary>Position de la colonne dans la liste.</summary>
    Public intOrdre As Integer
    ''' <summary>Colonne affichée dans la grille.</summary>
    Public blnVisible As Boolean = False
    ''' <summary>Colonne proposée dans le choix des colonnes.</summary>
    Public blnVisualisable As Boolean = True
    Public blnModifiable As Boolean = False
    ''' <summary>La colonne prend la largeur restante de la grille.</summary>
    Public blnAutoSize As Boolean = False
    ''' <summary>Faux : seule la couleur de la cellule est montrée, pas sa valeur.</summary>
    Public blnValeurVisible As Boolean = True
    ''' <summary>Colonne filtrable dans la barre de filtre.</summary>
    Public blnFiltreVisible As Boolean = True
    ''' <summary>La valeur est lue dans la ligne parente par la relation strNomRelation.</summary>
    Public blnColonneRelation As Boolean = False
    Public datColonneRelation As DataColumn
    Public strNomRelation As String = String.Empty
    Public typType As Type = GetType(String)
    Public ZeroValue As eTextBoxZero = eTextBoxZero.Affiche
    ''' <summary>Format d'affichage des valeurs (format .NET).</summary>
    Public StringFormat As String = String.Empty
#End Region

#Region "Constructeurs"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Colonne reprise d'une colonne de table : nom, titre et type de la colonne.
    ''' </summary>
    Public Sub New(ByVal p_oColonne As DataColumn)
        strNom = p_oColonne.ColumnName
        strTitre = If(p_oColonne.Caption, p_oColonne.ColumnName)
        typType = p_oColonne.DataType
    End Sub
#End Region

#Region "Propriétés"
    ''' <summary>Colonne de la table lue par la grille.</summary>
    Public ReadOnly Property Mapping() As String
        Get
            If strMapping IsNot Nothing AndAlso strMapping.Length > 0 Then Return strMapping
            Return strNom
        End Get
    End Property
#End Region

End Class

''' <summary>
''' Colonnes d'une liste, rangées dans l'ordre d'affichage.
''' </summary>
Public Class claListeColonnes

    Private _lstColonnes As New List(Of Colonne)

    ''' <summary>
    ''' Colonnes créées depuis les colonnes de la table, dans leur ordre, toutes masquées.
    ''' </summary>
    Public Sub New(ByVal p_oTable As DataTable)
        If p_oTable Is Nothing Then Exit Sub
        For Each l_oColonne As DataColumn In p_oTable.Columns
            Add(New Colonne(l_oColonne))
        Next
    End Sub

    ''' <summary>Ajoute la colonne en fin de liste.</summary>
    Public Sub Add(ByVal p_oColonne As Colonne)
        _lstColonnes.Add(p_oColonne)
        f_Numeroter()
    End Sub

    ''' <summary>Colonne de ce nom (sans tenir compte de la casse), Nothing si absente.</summary>
    Public Function Find(ByVal p_strNom As String) As Colonne
        Return _lstColonnes.Find(Function(c) String.Equals(c.strNom, p_strNom, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>Colonne de la position p_intIndex.</summary>
    Default Public ReadOnly Property Item(ByVal p_intIndex As Integer) As Colonne
        Get
            Return _lstColonnes(p_intIndex)
        End Get
    End Property

    ''' <summary>Nombre de colonnes (visibles seulement si p_blnVisibles).</summary>
    Public Function Count(Optional ByVal p_blnVisibles As Boolean = False) As Integer
        If p_blnVisibles Then Return _lstColonnes.FindAll(Function(c) c.blnVisible).Count
        Return _lstColonnes.Count
    End Function

    ''' <summary>
    ''' Place la colonne à la position p_intOrdre : la colonne qui l'occupait prend sa place.
    ''' </summary>
    Public Sub Set_Ordre_Colonne(ByVal p_oColonne As Colonne, ByVal p_intOrdre As Integer)
        Dim l_intAncien As Integer = _lstColonnes.IndexOf(p_oColonne)

        If l_intAncien < 0 OrElse p_intOrdre < 0 OrElse p_intOrdre >= _lstColonnes.Count Then Exit Sub
        _lstColonnes(l_intAncien) = _lstColonnes(p_intOrdre)
        _lstColonnes(p_intOrdre) = p_oColonne
        f_Numeroter()
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of Colonne)
        Return _lstColonnes.GetEnumerator()
    End Function

    Private Sub f_Numeroter()
        For l_intIdx As Integer = 0 To _lstColonnes.Count - 1
            _lstColonnes(l_intIdx).intOrdre = l_intIdx
        Next
    End Sub

End Class
