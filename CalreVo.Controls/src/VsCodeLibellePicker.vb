''' <summary>
''' Code and label box bound to a table of a DataSet (Source, Table, Colonne_Code, Colonne_Libelle,
''' Filtre_Permanent): a caption, a left button (Affiche_Code), the code box, an optional colour
''' swatch, the label box and a right button that opens the Picker. A code typed in the box is
''' looked up in the table (exact code, else the only code starting with it); a code chosen in the
''' Picker is taken with its label. Before a change Avant_Changement_Code may cancel it; after it
''' Changement_Code is raised. Before the Picker opens, NouveauCodeLibellePicker lets the form give
''' its own picker and Demande_Filtrage lets it add filters; the options and filters stored in the
''' control (Ajoute_Option, Ajoute_Filtre_Code_Libelle) are passed to the picker. Without a picker
''' of the form, a standard picker lists the table. A selectable control (Selectionnable) works as a
''' radio button among its neighbours: a click selects it and raises Selection.
''' </summary>
Public Class VsCodeLibellePicker
    Inherits UserControl

#Region "Classes imbriquées"

    ''' <summary>Code of the control when its left button is clicked.</summary>
    Public Class eventCodeLibelle
        Inherits CodeEventArg

        Public Sub New(ByVal p_strCode As String)
            MyBase.New(p_strCode)
        End Sub
    End Class

    ''' <summary>Code about to be taken; blnCancel = True keeps the current one.</summary>
    Public Class eventCancelCodeLibelle
        Inherits CodeEventArg

        Private _blnCancel As Boolean = False

        Public Sub New(ByVal p_strCode As String)
            MyBase.New(p_strCode)
        End Sub

        Public Property blnCancel() As Boolean
            Get
                Return _blnCancel
            End Get
            Set(ByVal value As Boolean)
                _blnCancel = value
            End Set
        End Property
    End Class

    ''' <summary>Raised before the picker opens, so that the form adds its filters.</summary>
    Public Class eventCodeLibelleFiltrage
        Inherits EventArgs
    End Class

    ''' <summary>Option stored until the picker opens.</summary>
    Private Class sOption
        Public Code As Integer
        Public Libelle As String
        Public Etat As Boolean
        Public Filtre As String
        Public Relation As String
        Public Colonne As String
        Public FiltreLier As String
    End Class

    ''' <summary>Code and label filter stored until the picker opens.</summary>
    Private Class sFiltre
        Public Code As Integer
        Public Libelle As String
        Public ChampCode As String
        Public ChampLibelle As String
        Public LibelleChampCode As String
        Public LibelleChampLibelle As String
        Public CodeDefaut As String
        Public LibelleDefaut As String
        Public Optionnel As String
    End Class

#End Region

#Region "Variables"

    Private WithEvents _lblTexte As Label
    Private WithEvents _btnGauche As Button
    Private WithEvents _txtCode As TextBox
    Private _pnlCouleur As Panel
    Private WithEvents _txtLibelle As TextBox
    Private WithEvents _btnDroit As Button

    Private _oSource As DataSet
    Private _strTable As String = String.Empty
    Private _strColonneCode As String = String.Empty
    Private _strColonneLibelle As String = String.Empty
    Private _strColonneCouleur As String = String.Empty
    Private _strFiltrePermanent As String = String.Empty
    Private _strTitrePicker As String = String.Empty
    Private _strCodeLocalisation As String = String.Empty
    Private _strCode As String = String.Empty
    Private _strLibelle As String = String.Empty
    Private _oPicker As IfrmPickerCodeLib
    Private _oDernierPicker As IfrmPickerCodeLib
    Private _lstOptions As New List(Of sOption)
    Private _lstFiltres As New List(Of sFiltre)

    Private _intBoxLeft As Integer = 100
    Private _intLargeurLibelle As Integer = 150
    Private _blnAutoscaling As Boolean = False
    Private _blnReadOnly As Boolean = False
    Private _blnLbtnVisible As Boolean = False
    Private _blnRbtnVisible As Boolean = False
    Private _blnKeepRbtnSpace As Boolean = False
    Private _blnLibelleSeul As Boolean = False
    Private _blnAfficheCouleur As Boolean = False
    Private _blnSelectionnable As Boolean = False
    Private _blnSelectionner As Boolean = False
    Private _blnAutoCheck As Boolean = False
    Private _oCouleurFond As Color = SystemColors.Control
    Private _oCouleurSelection As Color = Color.LightSkyBlue
    Private _oImageSelection As Image

    Private Const LARGEUR_BOUTON As Integer = 20
    Private Const LARGEUR_COULEUR As Integer = 14

#End Region

#Region "Evènements"

    ''' <summary>The left button was clicked; e.Code is the current code.</summary>
    Public Event Affiche_Code(ByRef sender As Object, ByVal e As eventCodeLibelle)
    Public Event Avant_Changement_Code(ByRef sender As Object, ByRef e As eventCancelCodeLibelle)
    Public Event Changement_Code(ByRef sender As Object, ByRef e As EventArgs)
    Public Event Demande_Filtrage(ByRef sender As Object, ByRef e As eventCodeLibelleFiltrage)
    ''' <summary>The picker is about to open; the handler may give its own Picker.</summary>
    Public Event NouveauCodeLibellePicker(ByRef sender As Object, ByVal e As EventArgs)
    ''' <summary>A selectable control was clicked.</summary>
    Public Event Selection(ByRef sender As Object, ByVal e As EventArgs)
    Public Event LeftButtonClick(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        _lblTexte = New Label With {.AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft, .AutoEllipsis = True, .ImageAlign = ContentAlignment.MiddleLeft}
        _btnGauche = New Button With {.FlatStyle = FlatStyle.Flat, .TabStop = False, .Visible = False}
        _btnGauche.FlatAppearance.BorderSize = 0
        _txtCode = New TextBox
        _pnlCouleur = New Panel With {.BorderStyle = BorderStyle.FixedSingle, .Visible = False}
        _txtLibelle = New TextBox With {.ReadOnly = True, .TabStop = False}
        _btnDroit = New Button With {.FlatStyle = FlatStyle.Flat, .TabStop = False, .Text = "...", .Visible = False}
        _btnDroit.FlatAppearance.BorderSize = 0
        Me.Controls.AddRange(New Control() {_lblTexte, _btnGauche, _txtCode, _pnlCouleur, _txtLibelle, _btnDroit})
        Me.Size = New Size(400, 21)
        Me.Couleur = Color.White
        f_Disposer()
    End Sub

#End Region

#Region "Propriétés - données"

    ''' <summary>DataSet holding the table of codes.</summary>
    Public Property Source() As DataSet
        Get
            Return _oSource
        End Get
        Set(ByVal value As DataSet)
            _oSource = value
        End Set
    End Property

    Public Property Table() As String
        Get
            Return _strTable
        End Get
        Set(ByVal value As String)
            _strTable = If(value, String.Empty)
        End Set
    End Property

    Public Property Colonne_Code() As String
        Get
            Return _strColonneCode
        End Get
        Set(ByVal value As String)
            _strColonneCode = If(value, String.Empty)
        End Set
    End Property

    Public Property Colonne_Libelle() As String
        Get
            Return _strColonneLibelle
        End Get
        Set(ByVal value As String)
            _strColonneLibelle = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>Column holding the colour (ARGB) shown beside the code when Affiche_Couleur.</summary>
    Public Property Nom_Colonne_Couleur() As String
        Get
            Return _strColonneCouleur
        End Get
        Set(ByVal value As String)
            _strColonneCouleur = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>Row filter of the table, for the typed codes and the picker.</summary>
    Public Property Filtre_Permanent() As String
        Get
            Return _strFiltrePermanent
        End Get
        Set(ByVal value As String)
            _strFiltrePermanent = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>Title given to the picker.</summary>
    Public Property TitrePicker() As String
        Get
            Return _strTitrePicker
        End Get
        Set(ByVal value As String)
            _strTitrePicker = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>Localisation code of the caption, kept for the form that translates it.</summary>
    Public Property Code_Localisation() As String
        Get
            Return _strCodeLocalisation
        End Get
        Set(ByVal value As String)
            _strCodeLocalisation = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>Picker window of the form; Nothing uses the standard picker.</summary>
    Public Property Picker() As IfrmPickerCodeLib
        Get
            Return _oPicker
        End Get
        Set(ByVal value As IfrmPickerCodeLib)
            _oPicker = value
        End Set
    End Property

#End Region

#Region "Propriétés - apparence"

    Public Property Label_Texte() As String
        Get
            Return _lblTexte.Text
        End Get
        Set(ByVal value As String)
            _lblTexte.Text = value
        End Set
    End Property

    ''' <summary>Same caption as Label_Texte.</summary>
    Public Property LabelText() As String
        Get
            Return Me.Label_Texte
        End Get
        Set(ByVal value As String)
            Me.Label_Texte = value
        End Set
    End Property

    ''' <summary>Left edge of the code box (the left button sits just before it).</summary>
    Public Property BoxLeft() As Integer
        Get
            Return _intBoxLeft
        End Get
        Set(ByVal value As Integer)
            _intBoxLeft = value
            f_Disposer()
        End Set
    End Property

    ''' <summary>Width left to the code box.</summary>
    Public ReadOnly Property BoxWidth() As Integer
        Get
            Return _txtCode.Width
        End Get
    End Property

    Public Property LibelleBoxText_Width() As Integer
        Get
            Return _intLargeurLibelle
        End Get
        Set(ByVal value As Integer)
            _intLargeurLibelle = value
            f_Disposer()
        End Set
    End Property

    ''' <summary>True scales BoxLeft and the label box width with the font.</summary>
    Public Property Autoscaling() As Boolean
        Get
            Return _blnAutoscaling
        End Get
        Set(ByVal value As Boolean)
            _blnAutoscaling = value
            f_Disposer()
        End Set
    End Property

    Public Property CharacterCasing() As CharacterCasing
        Get
            Return _txtCode.CharacterCasing
        End Get
        Set(ByVal value As CharacterCasing)
            _txtCode.CharacterCasing = value
        End Set
    End Property

    ''' <summary>Back colour of the code and label boxes.</summary>
    Public Property Couleur() As Color
        Get
            Return _txtCode.BackColor
        End Get
        Set(ByVal value As Color)
            _txtCode.BackColor = value
            _txtLibelle.BackColor = value
        End Set
    End Property

    ''' <summary>Back colour of the control when it is not selected.</summary>
    Public Property Couleur_Fond() As Color
        Get
            Return _oCouleurFond
        End Get
        Set(ByVal value As Color)
            _oCouleurFond = value
            f_Appliquer_Selection()
        End Set
    End Property

    ''' <summary>Back colour of the control when it is selected.</summary>
    Public Property Couleur_Selection() As Color
        Get
            Return _oCouleurSelection
        End Get
        Set(ByVal value As Color)
            _oCouleurSelection = value
            f_Appliquer_Selection()
        End Set
    End Property

    ''' <summary>Image shown before the caption when the control is selected.</summary>
    Public Property Image_Selection() As Image
        Get
            Return _oImageSelection
        End Get
        Set(ByVal value As Image)
            _oImageSelection = value
            f_Appliquer_Selection()
        End Set
    End Property

    Public Property LbtnImage() As Image
        Get
            Return _btnGauche.Image
        End Get
        Set(ByVal value As Image)
            _btnGauche.Image = value
        End Set
    End Property

    Public Property LbtnVisible() As Boolean
        Get
            Return _blnLbtnVisible
        End Get
        Set(ByVal value As Boolean)
            _blnLbtnVisible = value
            f_Disposer()
        End Set
    End Property

    Public Property LbtnEnabled() As Boolean
        Get
            Return _btnGauche.Enabled
        End Get
        Set(ByVal value As Boolean)
            _btnGauche.Enabled = value
        End Set
    End Property

    Public Property RbtnImage() As Image
        Get
            Return _btnDroit.Image
        End Get
        Set(ByVal value As Image)
            _btnDroit.Image = value
            _btnDroit.Text = If(value Is Nothing, "...", String.Empty)
        End Set
    End Property

    Public Property RbtnVisible() As Boolean
        Get
            Return _blnRbtnVisible
        End Get
        Set(ByVal value As Boolean)
            _blnRbtnVisible = value
            f_Disposer()
        End Set
    End Property

    ''' <summary>True keeps the place of the right button when it is hidden.</summary>
    Public Property KeepRbtnSpace() As Boolean
        Get
            Return _blnKeepRbtnSpace
        End Get
        Set(ByVal value As Boolean)
            _blnKeepRbtnSpace = value
            f_Disposer()
        End Set
    End Property

    ''' <summary>True shows the caption alone (no boxes, no buttons).</summary>
    Public Property LibelleSeul() As Boolean
        Get
            Return _blnLibelleSeul
        End Get
        Set(ByVal value As Boolean)
            _blnLibelleSeul = value
            f_Disposer()
        End Set
    End Property

    ''' <summary>True shows the colour of the code (Nom_Colonne_Couleur, or SetCouleur).</summary>
    Public Property Affiche_Couleur() As Boolean
        Get
            Return _blnAfficheCouleur
        End Get
        Set(ByVal value As Boolean)
            _blnAfficheCouleur = value
            f_Disposer()
        End Set
    End Property

    ''' <summary>True forbids changing the code (box read-only, right button off).</summary>
    Public Property [ReadOnly]() As Boolean
        Get
            Return _blnReadOnly
        End Get
        Set(ByVal value As Boolean)
            _blnReadOnly = value
            _txtCode.ReadOnly = value
            _btnDroit.Enabled = Not value
        End Set
    End Property

#End Region

#Region "Propriétés - sélection"

    ''' <summary>True lets a click select the control.</summary>
    Public Property Selectionnable() As Boolean
        Get
            Return _blnSelectionnable
        End Get
        Set(ByVal value As Boolean)
            _blnSelectionnable = value
        End Set
    End Property

    ''' <summary>True checks the control at once when it is clicked (SetCheck).</summary>
    Public Property AutoCheck() As Boolean
        Get
            Return _blnAutoCheck
        End Get
        Set(ByVal value As Boolean)
            _blnAutoCheck = value
        End Set
    End Property

    ''' <summary>Whether the control is selected.</summary>
    Public Property Selectionner() As Boolean
        Get
            Return _blnSelectionner
        End Get
        Set(ByVal value As Boolean)
            _blnSelectionner = value
            f_Appliquer_Selection()
        End Set
    End Property

#End Region

#Region "Méthodes"

    Public Function GetCode() As String
        Return _strCode
    End Function

    Public Function GetLibelle() As String
        Return _strLibelle
    End Function

    ''' <summary>Sets the code and the label and colour found for it in the table (no event).</summary>
    Public Sub SetCode(ByVal p_strCode As String)
        _strCode = If(p_strCode, String.Empty)
        _txtCode.Text = _strCode
        Dim oLigne As DataRow = f_Ligne(_strCode, True)
        SetLibelle(If(oLigne Is Nothing, String.Empty, f_Texte(oLigne, _strColonneLibelle)))
        f_Couleur_Ligne(oLigne)
    End Sub

    Public Sub SetLibelle(ByVal p_strLibelle As String)
        _strLibelle = If(p_strLibelle, String.Empty)
        _txtLibelle.Text = _strLibelle
    End Sub

    Public Sub SetCouleur(ByVal p_oCouleur As Color)
        _pnlCouleur.BackColor = p_oCouleur
    End Sub

    ''' <summary>Selects the control and unselects the selectable pickers beside it (no event).</summary>
    Public Sub SetCheck()
        If Not Me.Parent Is Nothing Then
            For Each oControle As Control In Me.Parent.Controls
                Dim oVoisin As VsCodeLibellePicker = TryCast(oControle, VsCodeLibellePicker)
                If Not oVoisin Is Nothing AndAlso Not oVoisin Is Me AndAlso oVoisin.Selectionnable Then oVoisin.Selectionner = False
            Next
        End If
        Me.Selectionner = True
    End Sub

    ''' <summary>Option passed to the picker when it opens.</summary>
    Public Sub Ajoute_Option(ByVal p_intCode As Integer, ByVal p_strLabel As String, Optional ByVal p_blnEtat As Boolean = False, Optional ByVal p_strFiltre As String = "", Optional ByVal p_strRelationFiltreLier As String = "", Optional ByVal p_strColonneLier As String = "", Optional ByVal p_strFiltreLier As String = "")
        _lstOptions.RemoveAll(Function(o As sOption) o.Code = p_intCode)
        _lstOptions.Add(New sOption With {.Code = p_intCode, .Libelle = p_strLabel, .Etat = p_blnEtat, .Filtre = p_strFiltre, _
                                          .Relation = p_strRelationFiltreLier, .Colonne = p_strColonneLier, .FiltreLier = p_strFiltreLier})
    End Sub

    ''' <summary>Code and label filter passed to the picker when it opens.</summary>
    Public Sub Ajoute_Filtre_Code_Libelle(ByVal p_intCode As Integer, ByVal p_strLabel As String, ByVal p_strNomChampCodeFiltrage As String, ByVal p_strNomChampLibFiltrage As String, ByVal p_strLibelleChampCode As String, ByVal p_strLibelleChampLibelle As String, Optional ByVal p_strFiltreCodeDefaut As String = "", Optional ByVal p_strFiltreLibelleDefaut As String = "", Optional ByVal p_strFiltreOptionnel As String = "")
        _lstFiltres.RemoveAll(Function(f As sFiltre) f.Code = p_intCode)
        _lstFiltres.Add(New sFiltre With {.Code = p_intCode, .Libelle = p_strLabel, .ChampCode = p_strNomChampCodeFiltrage, .ChampLibelle = p_strNomChampLibFiltrage, _
                                          .LibelleChampCode = p_strLibelleChampCode, .LibelleChampLibelle = p_strLibelleChampLibelle, _
                                          .CodeDefaut = p_strFiltreCodeDefaut, .LibelleDefaut = p_strFiltreLibelleDefaut, .Optionnel = p_strFiltreOptionnel})
    End Sub

    ''' <summary>Removes the stored filter of that code; -1 removes them all.</summary>
    Public Sub SupprimmeFiltre(Optional ByVal p_intCode As Integer = -1)
        _lstFiltres.RemoveAll(Function(f As sFiltre) p_intCode = -1 OrElse f.Code = p_intCode)
    End Sub

    ''' <summary>Removes the stored option of that code; -1 removes them all.</summary>
    Public Sub SupprimmeOption(Optional ByVal p_intCode As Integer = -1)
        _lstOptions.RemoveAll(Function(o As sOption) p_intCode = -1 OrElse o.Code = p_intCode)
    End Sub

#End Region

#Region "Evènements des contrôles"

    Private Sub _btnGauche_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _btnGauche.Click
        RaiseEvent LeftButtonClick(Me, e)
        RaiseEvent Affiche_Code(Me, New eventCodeLibelle(_strCode))
    End Sub

    Private Sub _btnDroit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _btnDroit.Click
        f_Ouvrir_Picker()
    End Sub

    Private Sub _txtCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _txtCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            f_Valider_Saisie()
        ElseIf e.KeyCode = Keys.F4 Then
            e.Handled = True
            f_Ouvrir_Picker()
        End If
        Me.OnKeyDown(e)
    End Sub

    Private Sub _txtCode_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCode.Validating
        f_Valider_Saisie()
    End Sub

    Private Sub _txtCode_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _txtCode.GotFocus
        Me.OnGotFocus(e)
    End Sub

    Private Sub f_Clic_Selection(ByVal sender As Object, ByVal e As EventArgs) Handles _lblTexte.Click, _txtLibelle.Click
        If Not _blnSelectionnable Then Return
        If _blnAutoCheck Then SetCheck()
        RaiseEvent Selection(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
        f_Clic_Selection(Me, e)
    End Sub

    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        f_Disposer()
    End Sub

#End Region

#Region "Fonctions"

    ''' <summary>
    ''' Takes the typed code: empty clears the code, a code of the table (or the only one starting
    ''' with the text) is taken with its label, anything else gives back the current code.
    ''' </summary>
    Private Sub f_Valider_Saisie()
        Dim strSaisie As String = _txtCode.Text.Trim
        If String.Equals(strSaisie, _strCode, StringComparison.OrdinalIgnoreCase) Then
            _txtCode.Text = _strCode
            Return
        End If
        If strSaisie.Length = 0 Then
            f_Changer_Code(String.Empty, String.Empty, Nothing)
            Return
        End If
        Dim oLigne As DataRow = f_Ligne(strSaisie, False)
        If oLigne Is Nothing Then
            _txtCode.Text = _strCode
        Else
            f_Changer_Code(f_Texte(oLigne, _strColonneCode), f_Texte(oLigne, _strColonneLibelle), oLigne)
        End If
    End Sub

    ''' <summary>Avant_Changement_Code, then the new code and label, then Changement_Code.</summary>
    Private Sub f_Changer_Code(ByVal p_strCode As String, ByVal p_strLibelle As String, ByVal p_oLigne As DataRow)
        If p_strCode = _strCode Then
            _txtCode.Text = _strCode
            Return
        End If
        Dim oAvant As New eventCancelCodeLibelle(p_strCode)
        RaiseEvent Avant_Changement_Code(Me, oAvant)
        If oAvant.blnCancel Then
            _txtCode.Text = _strCode
            Return
        End If
        _strCode = p_strCode
        _txtCode.Text = p_strCode
        SetLibelle(p_strLibelle)
        f_Couleur_Ligne(If(p_oLigne, f_Ligne(p_strCode, True)))
        RaiseEvent Changement_Code(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Opens the picker (the form's, or the standard one) on the table, with the stored options and
    ''' filters, and takes the code chosen.
    ''' </summary>
    Private Sub f_Ouvrir_Picker()
        If _blnReadOnly Then Return
        RaiseEvent NouveauCodeLibellePicker(Me, EventArgs.Empty)
        Dim oFiltrage As New eventCodeLibelleFiltrage
        RaiseEvent Demande_Filtrage(Me, oFiltrage)

        Dim oPicker As IfrmPickerCodeLib = _oPicker
        Dim blnStandard As Boolean = oPicker Is Nothing
        If blnStandard Then oPicker = New frmVsPickerCodeLib
        Dim blnNouveau As Boolean = blnStandard OrElse Not oPicker Is _oDernierPicker

        oPicker.ds_ListeCodes = _oSource
        oPicker.Nom_DataTable = _strTable
        oPicker.Nom_Colonne_Code = _strColonneCode
        oPicker.Nom_Colonne_Libelle = _strColonneLibelle
        oPicker.FiltreGrille = _strFiltrePermanent
        If _strTitrePicker.Length > 0 Then oPicker.Titre = _strTitrePicker
        oPicker.Code_Initial = _strCode
        oPicker.SelectionMultiplePermise = False
        oPicker.Location = Me.PointToScreen(New Point(_txtCode.Left, Me.Height))
        If blnNouveau Then
            For Each oOption As sOption In _lstOptions
                oPicker.Ajoute_Option(oOption.Code, oOption.Libelle, oOption.Etat, oOption.Filtre, oOption.Relation, oOption.Colonne, oOption.FiltreLier)
            Next
            For Each oFiltre As sFiltre In _lstFiltres
                oPicker.Ajoute_Filtre_Code_Libelle(oFiltre.Code, oFiltre.Libelle, oFiltre.ChampCode, oFiltre.ChampLibelle, oFiltre.LibelleChampCode, oFiltre.LibelleChampLibelle, oFiltre.CodeDefaut, oFiltre.LibelleDefaut, oFiltre.Optionnel)
            Next
            oPicker.Formulaire_Configurer()
        Else
            oPicker.Codes_Filtrer_Liste()
        End If
        If Not blnStandard Then _oDernierPicker = oPicker

        Try
            Dim oProprietaire As Object = If(CObj(Me.FindForm()), Me)
            If oPicker.ShowDialog(oProprietaire) = DialogResult.OK AndAlso Not oPicker.Code_Choisi Is Nothing AndAlso oPicker.Code_Choisi.Length > 0 Then
                Dim strLibelle As String = String.Empty
                If Not oPicker.Libelle_Choisi Is Nothing AndAlso oPicker.Libelle_Choisi.Length > 0 Then strLibelle = oPicker.Libelle_Choisi(0)
                f_Changer_Code(oPicker.Code_Choisi(0), strLibelle, Nothing)
            End If
        Finally
            If blnStandard Then CType(oPicker, IDisposable).Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Row of the table (within Filtre_Permanent) whose code is p_strCode, whatever the case; unless
    ''' p_blnExact, the only row whose code starts with it. Nothing when none.
    ''' </summary>
    Private Function f_Ligne(ByVal p_strCode As String, ByVal p_blnExact As Boolean) As DataRow
        If _oSource Is Nothing OrElse Not _oSource.Tables.Contains(_strTable) OrElse p_strCode.Length = 0 Then Return Nothing
        Dim oTable As DataTable = _oSource.Tables(_strTable)
        If Not oTable.Columns.Contains(_strColonneCode) Then Return Nothing
        Dim oVue As New DataView(oTable, _strFiltrePermanent, String.Empty, DataViewRowState.CurrentRows)
        Dim oDebut As DataRow = Nothing
        Dim intDebuts As Integer = 0
        For Each oVueLigne As DataRowView In oVue
            Dim strCode As String = f_Texte(oVueLigne.Row, _strColonneCode)
            If String.Equals(strCode, p_strCode, StringComparison.OrdinalIgnoreCase) Then Return oVueLigne.Row
            If strCode.StartsWith(p_strCode, StringComparison.OrdinalIgnoreCase) Then
                oDebut = oVueLigne.Row
                intDebuts += 1
            End If
        Next
        If Not p_blnExact AndAlso intDebuts = 1 Then Return oDebut
        Return Nothing
    End Function

    ''' <summary>Text of a column of a row, empty for a missing column or DBNull.</summary>
    Friend Shared Function f_Texte(ByVal p_oLigne As DataRow, ByVal p_strColonne As String) As String
        If p_oLigne Is Nothing OrElse Not p_oLigne.Table.Columns.Contains(p_strColonne) OrElse IsDBNull(p_oLigne(p_strColonne)) Then Return String.Empty
        Return p_oLigne(p_strColonne).ToString
    End Function

    ''' <summary>Colour of the row's colour column, when the colour is shown.</summary>
    Private Sub f_Couleur_Ligne(ByVal p_oLigne As DataRow)
        If Not _blnAfficheCouleur OrElse _strColonneCouleur.Length = 0 Then Return
        If p_oLigne Is Nothing OrElse Not p_oLigne.Table.Columns.Contains(_strColonneCouleur) OrElse IsDBNull(p_oLigne(_strColonneCouleur)) Then
            SetCouleur(Me.Couleur)
            Return
        End If
        Dim oCouleur As Color = Color.FromArgb(CInt(p_oLigne(_strColonneCouleur)))
        If oCouleur.A = 0 Then oCouleur = Color.FromArgb(255, oCouleur)
        SetCouleur(oCouleur)
    End Sub

    Private Sub f_Appliquer_Selection()
        Dim blnSelection As Boolean = _blnSelectionnable AndAlso _blnSelectionner
        Me.BackColor = If(blnSelection, _oCouleurSelection, _oCouleurFond)
        _lblTexte.Image = If(blnSelection, _oImageSelection, Nothing)
        _lblTexte.Padding = New Padding(If(blnSelection AndAlso Not _oImageSelection Is Nothing, _oImageSelection.Width + 2, 0), 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Places the caption, the buttons and the boxes: the code box from BoxLeft, the label box
    ''' (LibelleBoxText_Width) and the right button at the right end.
    ''' </summary>
    Private Sub f_Disposer()
        If _lblTexte Is Nothing Then Return
        Dim sngEchelle As Single = If(_blnAutoscaling, Me.Font.Height / 13.0F, 1.0F)
        Dim intHauteur As Integer = Me.ClientSize.Height
        Dim intBoxLeft As Integer = CInt(_intBoxLeft * sngEchelle)
        Dim intLargeurLibelle As Integer = CInt(_intLargeurLibelle * sngEchelle)

        If _blnLibelleSeul Then
            _lblTexte.SetBounds(0, 0, Me.ClientSize.Width, intHauteur)
            For Each oControle As Control In New Control() {_btnGauche, _txtCode, _pnlCouleur, _txtLibelle, _btnDroit}
                oControle.Hide()
            Next
            Return
        End If
        _txtCode.Show()
        _txtLibelle.Show()
        _btnGauche.Visible = _blnLbtnVisible
        _btnDroit.Visible = _blnRbtnVisible
        _pnlCouleur.Visible = _blnAfficheCouleur

        Dim intGauche As Integer = intBoxLeft
        If _blnLbtnVisible Then
            intGauche = Math.Max(intBoxLeft, LARGEUR_BOUTON)
            _btnGauche.SetBounds(intGauche - LARGEUR_BOUTON, 0, LARGEUR_BOUTON, intHauteur)
        End If
        _lblTexte.SetBounds(0, 0, Math.Max(0, intGauche - If(_blnLbtnVisible, LARGEUR_BOUTON, 0)), intHauteur)

        Dim intDroite As Integer = Me.ClientSize.Width
        If _blnRbtnVisible OrElse _blnKeepRbtnSpace Then
            intDroite -= LARGEUR_BOUTON
            _btnDroit.SetBounds(intDroite, 0, LARGEUR_BOUTON, intHauteur)
        End If
        _txtLibelle.SetBounds(Math.Max(intGauche, intDroite - intLargeurLibelle), 0, Math.Min(intLargeurLibelle, Math.Max(0, intDroite - intGauche)), intHauteur)
        intDroite = _txtLibelle.Left
        If _blnAfficheCouleur Then
            intDroite -= LARGEUR_COULEUR + 2
            _pnlCouleur.SetBounds(intDroite + 1, 3, LARGEUR_COULEUR, Math.Max(4, intHauteur - 6))
        End If
        _txtCode.SetBounds(intGauche, 0, Math.Max(10, intDroite - intGauche - 1), intHauteur)
    End Sub

#End Region

End Class
