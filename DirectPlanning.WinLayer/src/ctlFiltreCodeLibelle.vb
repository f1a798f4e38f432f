Imports CalreVo.Kernel.SqlTools
Imports CalreVo.Kernel

''' <summary>
''' Code and label filter. Every change ends in Changement_Filtre, which carries the integer code
''' given to the constructor rather than the text.
''' </summary>
Public Class ctlFiltreCodeLibelle

  'Variables Locales
  Private _intCode As Integer
  Private _strNomChampCode As String
  Private _strNomChampLibelle As String
  Private _strFiltreSupplementaire As String
  Private _strLibelleChampLibelle As String
  Private _strLibelleChampCode As String

  'Flag permettant de connaitre an niveau du type de reset
  Private _blnReset As Boolean

  'Event permetatn de lever un Ã©vÃ©nement informant que le Filtre
  'est validÃ©
  Public Event Changement_Filtre(ByVal p_Code As Integer)

  ''' <summary>
  ''' Constructeur du Filtre
  ''' </summary>
  ''' <param name="p_Code"></param>
  ''' <param name="p_strLabel"></param>
  ''' <param name="p_strNomChampCode"></param>
  ''' <param name="p_strnomChampLibelle"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal p_Code As Integer, _
                 ByVal p_strLabel As String, _
                 ByVal p_strNomChampCode As String, _
                 ByVal p_strnomChampLibelle As String)

    'Initialisation des composants graphiques
    InitializeComponent()

    'Initialisation des Var Locales
    _intCode = p_Code
    ' Left False so the Validated handlers raise Changement_Filtre; only the clear button sets it.
    _blnReset = False

    Me.txt_Code.LabelText = p_strLabel
    ' The two field names must not be Nothing, because f_GetFiltre calls Trim on both. An empty
    ' name drops that part of the filter.
    _strNomChampCode = p_strNomChampCode
    _strNomChampLibelle = p_strnomChampLibelle
    ' Starts empty for the same reason, and Filtre_Supplementaire must not be given Nothing
    ' either.
    _strFiltreSupplementaire = String.Empty

  End Sub

  ''' <summary>
  ''' Accesseur en lecture / Ecriture du code
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Code_Filtre() As String
    Get
      Return Me.txt_Code.BoxText
    End Get
    Set(ByVal value As String)
      ' Raises Changement_Filtre on every assignment from code, even when the value is unchanged.
      Me.txt_Code.BoxText = value
      RaiseEvent Changement_Filtre(_intCode)
    End Set
  End Property

  ''' <summary>
  ''' Accesseur en lecture / Ecriture du Libelle
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Libelle_Filtre() As String
    Get
      Return Me.txt_Libelle.BoxText
    End Get
    Set(ByVal value As String)
      Me.txt_Libelle.BoxText = value
      RaiseEvent Changement_Filtre(_intCode)
    End Set
  End Property

  ''' <summary>
  ''' Accesseur en lecture du filtre
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property Filtre() As String
    Get
      Return f_GetFiltre()
    End Get
  End Property

  ''' <summary>
  ''' Accesseur en lecture ecriture du filtre supplementaire
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Filtre_Supplementaire() As String
    Get
      Return _strFiltreSupplementaire
    End Get
    Set(ByVal p_strFiltre As String)
      _strFiltreSupplementaire = p_strFiltre
    End Set
  End Property

  ''' <summary>
  ''' Accesseur en lecture du nom du champ code
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property NomChampCode() As String
    Get
      Return _strNomChampCode
    End Get
  End Property

  ''' <summary>
  ''' Accesseur en lecture du nom du champ Libelle
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property NomChampLibelle() As String
    Get
      Return _strNomChampLibelle
    End Get
  End Property

  ''' <summary>
  ''' Accesseur en lecture du code
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property Code() As Integer
    Get
      Return _intCode
    End Get
  End Property

  ''' <summary>
  ''' Accesseur en lecture / Ecriture du libelle du code
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property LibelleChampCode() As String
    Get
      Return _strLibelleChampCode
    End Get
    Set(ByVal p_strLibelle As String)
      _strLibelleChampCode = p_strLibelle
    End Set
  End Property

  ''' <summary>
  ''' Accesseur en lecture / Ecriture du libelle du champLibelle
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property LibelleChampLibelle() As String
    Get
      Return _strLibelleChampLibelle
    End Get
    Set(ByVal p_strLibelle As String)
      _strLibelleChampLibelle = p_strLibelle
    End Set
  End Property

  ''' <summary>
  ''' Procedure de gestion de l'Ã©vÃ©nement Validate du Code
  ''' Dans ce cas la procedure, la procÃ©dure
  ''' ne contient qu'une levÃ©e d'ev
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub txt_Code_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
  Handles txt_Code.Validated

    'VÃ©rification que ce ne soit pas un reset
    'En cas de reset on ne declenche pas cette procedure
    'Pose un probleme d'ordre d'execution
    If Not _blnReset Then
      'Levee de l'evenement
      RaiseEvent Changement_Filtre(_intCode)
    End If

  End Sub

  ''' <summary>
  ''' Procedure de gestion de l'Ã©vent ButtonClick du Libelle
  ''' Cela a pour effet de Reseter le composant, les
  ''' donnees et de lever l'evenement changement_Filtre
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub txt_Libelle_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) _
  Handles txt_Libelle.RightButtonClick

    ' While this is set, the Validated handlers raise nothing. Emptying both boxes therefore leads
    ' to one Changement_Filtre, raised after both are empty.
    _blnReset = True
    'RÃ©intialisation des valeurs
    txt_Code.BoxText = String.Empty
    txt_Libelle.BoxText = String.Empty
    ' Cleared before raising so that later validations raise the event again.
    _blnReset = False

    'levÃ©e de l'event 
    RaiseEvent Changement_Filtre(_intCode)

  End Sub

  ''' <summary>
  ''' Procedure de gestion de l'event de la validation du champ Libelle
  ''' Qui lÃ¨ve l'event Changement_filtre
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub txt_Libelle_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
  Handles txt_Libelle.Validated

    'VÃ©rification que ce ne soit pas un reset
    'En cas de reset on ne declenche pas cette procedure
    'Pose un probleme d'ordre d'execution
    If Not _blnReset Then
      'Levee de l'evenement
      RaiseEvent Changement_Filtre(_intCode)
    End If


  End Sub

  ''' <summary>
  ''' Procedure de lÃ©vÃ©e d'event permettant de gÃ©rer le redimenssionnement
  ''' du user control
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub ctlFiltreCodeLibelle_Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
  Handles Me.Resize
    'Redimensionnement du controle Code
    Me.txt_Code.Width = Me.Width - txt_Libelle.Width - 20
  End Sub

  ''' <summary>
  ''' Fonction permettant de recuperer le filtre sous forme de commande SQL
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function f_GetFiltre() As String

    ' An empty result means no condition. Example with code field CODE = "AB", label field LIB =
    ' "x" and extra "ACTIF = 1": CODE LIKE PrepareString("AB%") AND LIB LIKE PrepareString("x%")
    ' AND ACTIF = 1.
    Dim strFiltre As String = String.Empty
    'Constitution de la partie code du filtre
    If _strNomChampCode.Trim.Length > 0 Then
      ' Whitespace-only text adds no condition. The text put in the pattern is not trimmed, so
      ' trailing spaces become part of the prefix.
      If txt_Code.BoxText.Trim.Length > 0 Then
        ' The '%' is appended before PrepareString, giving a prefix match on what was typed.
        strFiltre = _strNomChampCode & " LIKE " & PrepareString(txt_Code.BoxText & "%")
      End If
    End If
    'Constitution de la partie Libelle du filtre
    If _strNomChampLibelle.Trim.Length > 0 Then
      If txt_Libelle.BoxText.Trim.Length > 0 Then
        ' " AND " goes only between parts, never at the start.
        If strFiltre.Trim.Length > 0 Then
          strFiltre &= " AND "
        End If
        strFiltre &= _strNomChampLibelle & " LIKE " & PrepareString(txt_Libelle.BoxText & "%")
      End If
    End If

    'Ajout du Filtre Supplementaire 
    If _strFiltreSupplementaire.Trim.Length > 0 Then
      If strFiltre.Trim.Length > 0 Then
        strFiltre &= " AND "
      End If
      ' Appended as given, without parentheses, so it combines with the other parts by SQL
      ' operator precedence.
      strFiltre &= _strFiltreSupplementaire
    End If

    'Retour de la fonction 
    Return strFiltre

  End Function

End Class
