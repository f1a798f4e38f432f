''' <summary>
''' Picker window opened by a VsCodeLibellePicker: it lists the codes and labels of a table of a
''' DataSet (filtered), lets the user choose one (or several) and gives them back in Code_Choisi and
''' Libelle_Choisi. The control configures it through these members, then calls
''' Formulaire_Configurer and ShowDialog.
''' </summary>
Public Interface IfrmPickerCodeLib

    Property ds_ListeCodes() As DataSet
    Property Nom_DataTable() As String
    Property Nom_Colonne_Code() As String
    Property Nom_Colonne_Libelle() As String
    Property Titre_Colonne_Code() As String
    Property Titre_Colonne_Libelle() As String
    Property Largeur_Colonne_Code() As Integer
    ''' <summary>Row filter always applied to the table.</summary>
    Property FiltreGrille() As String
    Property Titre() As String
    ''' <summary>Code selected when the window opens.</summary>
    Property Code_Initial() As String
    Property Location() As Point
    Property Options_Visible() As Boolean
    Property SelectionMultiplePermise() As Boolean
    Property SelectionLibelle() As Boolean
    ''' <summary>True offers the creation (Ajoute_Element) and the copy (Duplique_Element) of an entry.</summary>
    Property Autorise_Ajout() As Boolean
    Property Code_Choisi() As String()
    Property Libelle_Choisi() As String()

    ''' <summary>Builds the window from the properties; called before ShowDialog.</summary>
    Sub Formulaire_Configurer()
    ''' <summary>Applies the filters again to the list.</summary>
    Sub Codes_Filtrer_Liste()
    ''' <summary>Adds an option (radio button) with its filter; the checked one applies.</summary>
    Function Ajoute_Option(ByVal p_intCode As Integer, ByVal p_strLabel As String, ByVal p_blnEtat As Boolean, Optional ByVal p_strFiltre As String = "", Optional ByVal p_strRelationFiltreLier As String = "", Optional ByVal p_strColonneLier As String = "", Optional ByVal p_strFiltreLier As String = "") As Boolean
    Function Ajoute_Label(ByVal p_strLabel As String) As Boolean
    ''' <summary>Adds a filter on a code and a label column of the table.</summary>
    Function Ajoute_Filtre_Code_Libelle(ByVal p_intCode As Integer, ByVal p_strLabel As String, ByVal p_strNomChampCodeFiltrage As String, ByVal p_strNomChampLibFiltrage As String, ByVal p_strLibelleChampCode As String, ByVal p_strLibelleChampLibelle As String, Optional ByVal p_strFiltreCodeDefaut As String = "", Optional ByVal p_strFiltreLibelleDefaut As String = "", Optional ByVal p_strFiltreOptionnel As String = "") As Boolean
    ''' <summary>Gives back a newly created entry as the choice and closes the window.</summary>
    Function Nouvel_Element(ByVal p_strCode As String, ByVal p_strLabel As String) As Boolean
    Function ShowDialog(ByRef Owner As Object) As DialogResult

    ''' <summary>The user asks to create an entry.</summary>
    Event Ajoute_Element(ByRef sender As Object, ByRef e As EventArgs)
    ''' <summary>The user asks to copy the entry whose code is given.</summary>
    Event Duplique_Element(ByRef sender As Object, ByRef e As CodeEventArg)

End Interface

''' <summary>Code of the entry a picker asks to copy.</summary>
Public Class CodeEventArg
    Inherits EventArgs

    Private _strCode As String

    Public Sub New(ByVal p_strCode As String)
        _strCode = p_strCode
    End Sub

    Public ReadOnly Property Code() As String
        Get
            Return _strCode
        End Get
    End Property

End Class
