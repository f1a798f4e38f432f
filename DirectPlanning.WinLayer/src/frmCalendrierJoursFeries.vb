' Manages public holidays per country and year: a grid lists holiday dates, and the user can apply
' the checked dates as holidays to the calendars of the resources checked in a tree, remove them,
' or customize the list itself. A list comes from an XML file under the startup folder
' (Xml\Holidays\<year>) or, once customized, from a SysRegistre entry keyed "<year>-<code>". The
' country combo marks customized entries by giving them a value that contains "-". Loading goes
' file or registry → claXMLCalendrier → _dtSource, the DataTable bound to the grid, and saving
' goes back the same way into a serialized string. Formulaire_Configurer must run after
' construction, and _blnActionEnCours silences event handlers while the combo or tree is changed
' in code.
Imports CalreVo.Controls

''' <summary>
''' Used in three steps: construct it, call Formulaire_Configurer, then show it; afterwards
''' Actualise_Planning tells whether any calendar was changed.
''' </summary>
Public Class frmCalendrierJoursFeries

#Region "Variables regimaires"


#Region "Autres variables"

    ''' <summary>
    ''' Supplies the localized captions through Local.GetText and the UI language used as the
    ''' fallback default country.
    ''' </summary>
    Private _oBag As claBag

    ''' <summary>
    ''' Gives access to SysRegistre, which holds customized lists and the selected country, and to
    ''' dsRessource, which feeds the resource tree.
    ''' </summary>
    Private _oPlanning As AppLayer.ClaAppPlanning
    ' The window icon is made once and shared by every instance, so opening the form again
    ' creates no new icon handle.
    Private Shared _oIconeJourFerie As System.Drawing.Icon

    'MODE SAISIE 
    Private _ModeSaisie As eModeSaisie 'Defaut Mode Consultation
    'ANNEE COURANTE 
    Private _oAnneeCourante As Int32
    'FLAG POUR SAVOIR SI IL FAUT ACTUALISER LE PLANNING
    Private _blnActualisePlanning As Boolean
    'FLAG POUR GERER LE CYCLE D'EVENEMENT 
    Private _blnActionEnCours As Boolean
    'STOCKER LES MACHINES SELECTIONNEES
    Private _lstMachineSelectionnee As List(Of String)
    'STOCKER SI ON SELECTIONNE TOUT 
    Private _blnToutSelectionner As Boolean
    'OBJET RESPONSABLE DE LA GESTION DES CALENDRIERS 
    Private _oCtrlCalendrier As claControleurCalendriers

    Private _strCurPays As String
    Private _eModeSaisie As eModeSaisie
    ''' <summary>
    ''' Table bound to gri_Liste, created by f_Configurer_Grille, so it is Nothing until
    ''' Formulaire_Configurer has run. Its columns are added in the same order as the grid columns,
    ''' which the cell indexes used elsewhere rely on: 1 = Select, 2 = Date, 3 = Libelle, 4 =
    ''' Id_Groupe.
    ''' </summary>
    Private _dtSource As DataTable
    Private _claFerie As claAppGestionFeriesAnneePays
    Private _xmlDoc As Xml.XmlDocument
    ''' <summary>
    ''' True while the list is being customized; Formulaire_Agencer reads it to swap the edit
    ''' toolbar and Save/Cancel panel against the country, year and action controls.
    ''' </summary>
    Private _blnEnModification As Boolean
    Private _intMaxKeyGroupe As Integer
    ''' <summary>
    ''' In-memory calendar of the selected country and year. f_Changement_Selection_Pays replaces it
    ''' with a new instance on every reload, so any reference kept to an older instance stops
    ''' reflecting the grid.
    ''' </summary>
    Private _xmlClaCalendrier As claXMLCalendrier = New claXMLCalendrier
    ''' <summary>
    ''' True when the controller came from the ControleurCalendrier setter, False when
    ''' Formulaire_Configurer created its own.
    ''' </summary>
    Private _blnControleurExterne As Boolean


#End Region

#End Region

#Region "Constructeur"

    ''' <summary>
    ''' Only sets initial state and localizes captions; the grid, the tree and the holiday data are
    ''' built later by Formulaire_Configurer.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, _
                   ByRef p_oPlanning As AppLayer.ClaAppPlanning)

        Me._oBag = p_oBag
        Me._oPlanning = p_oPlanning

        Me._strCurPays = String.Empty

        Me._intMaxKeyGroupe = -1

        'Initialiser la liste des machines sélectionnées
        Me._lstMachineSelectionnee = New List(Of String)

        ' Definir Mode Saisie par defaut
        Me._ModeSaisie = eModeSaisie.Consultation

        ' Cet appel est requis par le Concepteur Windows Form.
        Me.InitializeComponent()

        ' Must follow InitializeComponent, because it writes to controls created there.
        Me.Formulaire_Localiser()

        Me._blnEnModification = False

        Me._blnControleurExterne = False

    End Sub

#End Region

#Region "Propriétés"

#Region "Propriétés"

    ''' <summary>
    ''' Set to True by the add, remove and remove-all actions as soon as one date is changed on a
    ''' calendar. Nothing in this class resets it, so after the dialog it tells the caller that the
    ''' planning needs refreshing.
    ''' </summary>
    Public ReadOnly Property Actualise_Planning()
        Get
            Return Me._blnActualisePlanning
        End Get
    End Property

    ''' <summary>
    ''' Lets the caller share its controller. Assign it before Formulaire_Configurer, which creates
    ''' a controller only when this is still Nothing.
    ''' </summary>
    Public Property ControleurCalendrier() As claControleurCalendriers

        Set(value As claControleurCalendriers)

            Me._oCtrlCalendrier = value

            Me._blnControleurExterne = True

        End Set

        Get

            Return Me._oCtrlCalendrier

        End Get

    End Property


#End Region

#End Region

#Region "Méthodes"

#Region "Méthodes de traitement"

    ''' <summary>
    ''' Order matters here: the grid table must exist before any load, the tree before the forced
    ''' machine selection, and the country list must be filled by f_Visualiser_Annee before the
    ''' default country is looked up in it. p_DateVisu only decides the year written into txt_Annee.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_ModeSaisie As eModeSaisie, Optional ByVal p_DateVisu As DateTime = Nothing)

        Dim v_strPaysDefaut As String

        'DEFINIR MODE SAISIE
        If Me._oCtrlCalendrier Is Nothing Then

            ' A controller is created only when none was supplied through ControleurCalendrier;
            ' Calendrier_Unique and Initialiser are set up before its first use.
            Me._oCtrlCalendrier = New claControleurCalendriers(Me._oBag, Me._oPlanning)

            Me._oCtrlCalendrier.Calendrier_Unique = False

            Me._oCtrlCalendrier.Initialiser()

            Me._blnControleurExterne = False

        End If

        ' Items are cboItem objects: Affichage is the shown text, Valeur the plain code or the
        ' year-prefixed key used throughout this form.
        cbo_Pays.DisplayMember = "Affichage"
        cbo_Pays.ValueMember = "Valeur"

        ' A DateTime cannot hold a null reference; comparing with Nothing tests for the default
        ' DateTime.MinValue, which the optional parameter takes when omitted, and then the current
        ' year is used.
        If p_DateVisu = Nothing Then

            txt_Annee.Text = Now.Year

            Me._oAnneeCourante = Now.Year

        Else

            txt_Annee.Text = p_DateVisu.Year

            Me._oAnneeCourante = p_DateVisu.Year

        End If

        'DEFINIR MODE SAISIE
        Me._ModeSaisie = p_ModeSaisie

        Me.f_Configurer_Grille()

        Me.Remplit_TreeView_Machine()

        ' Default country: the stored pays_selectionner value, else the UI language, with EN
        ' mapped to GB, upper-cased so it can match the combo values. Example: nothing stored and
        ' language "en" give "GB".
        v_strPaysDefaut = Me._oPlanning.SysRegistre.f_Get_Valeur_Registre(eChapitreSysRegistre.JoursFeries, (eSousChapitreSysRegistre_Jours_Feries.Affichage), "pays_selectionner", False).ToString.ToUpper

        If v_strPaysDefaut = String.Empty Then

            v_strPaysDefaut = Me._oBag.Local.Language.ToUpper

        End If

        If v_strPaysDefaut.ToUpper = "EN" Then

            v_strPaysDefaut = "GB"

        End If

        ' f_Visualiser_Annee reads the year from txt_Annee.Text, which was set just above, fills
        ' cbo_Pays for it and loads the selected list.
        Me.f_Visualiser_Annee(Now.Year)

        'COMPOSER MISE EN FORME GLOBAL
        Me.Formulaire_Agencer()

        Dim v_cboItem As cboItem

        ' Selects the default country by exact value. A customized entry carries a year prefix and
        ' does not match here, so the selection made by f_Charger_Pays stays in that case.
        For j As Integer = 0 To Me.cbo_Pays.Items.Count - 1

            v_cboItem = Me.cbo_Pays.Items(j)

            If v_cboItem.Valeur = v_strPaysDefaut Then

                Me.cbo_Pays.SelectedIndex = j

                Exit For

            End If

        Next


        'Charge les jours fériés du pays par défaut
        Me.f_Changement_Selection_Pays()

        'SELECTIONNER TOUTES LES MACHINES 
        Me.f_Force_Selection_Machines()

        'RE-COULEURS LES TITRES 
        Me.lbl_Titre_Actions.BackColor = Color.FromArgb(214, 228, 244)
        Me.lbl_Titre_Jours.BackColor = Color.FromArgb(214, 228, 244)
        Me.lbl_Titre_Ressources.BackColor = Color.FromArgb(214, 228, 244)

        Me.Controls.Remove(Me.btn_AddFichier)
        Me.Controls.Remove(Me.btn_ModFichier)
        Me.Controls.Remove(Me.btn_SupFichier)

        If _oIconeJourFerie Is Nothing Then _oIconeJourFerie = Drawing.Icon.FromHandle((My.Resources.Images.calendrier_jour_ferie16).GetHicon)
        Me.Icon = _oIconeJourFerie


    End Sub

    ''' <summary>
    ''' Each caption comes from GetText with a resource id, and the French text passed alongside is
    ''' the fallback.
    ''' </summary>
    Public Sub Formulaire_Localiser()

        Me.btn_Fermer.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0684", "Fermer")

        Me.btn_Ajouter.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3011", "Ajouter les jours fériés sélectionnés")

        Me.btn_Supprimer.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3012", "Supprimer les jours fériés sélectionnés")

        Me.btn_Tout_Supprimer.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3013", "Supprimer tous les jours fériés")

        Me.chk_ToutesMachines.LabelText = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1080", "Tous les calendriers")

        'Label Titre 

        Me.lbl_Titre_Actions.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3014", "Sélectionner une action")

        Me.lbl_Titre_Jours.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3015", "Sélectionner des jours fériés")

        Me.lbl_Annee.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1473", "Année :")

        Me.cbo_Pays.LabelText = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3189", "Pays :")

        Me.lbl_Titre_Ressources.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3201", "Sélectionner les calendriers")

        Me.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3018", "Gestion des jours fériés")

        Me.tsb_Import.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3019", "Imports")

        Me.tsb_Export.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3020", "Exports")

        Me.tsb_Personaliser.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3021", "Personnaliser cette liste")

        'Import/Export
        Me.tsb_Import_CSV.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3022", "Import d'un fichier texte avec séparateur <;> (.CSV)")

        Me.tsb_Import_Xml.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3023", "Import d'un fichier de définition Direct Planning (.XML)")

        Me.tsb_Import_ICS.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3024", "Import d'un fichier de définition Standard ICAL (.ICS)")

        Me.tsb_Export_CSV.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3025", "Export vers un fichier texte avec séparateur <;> (.CSV)")

        Me.tsb_Export_XML.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3026", "Export vers un fichier de définition Direct Planning (.XML)")

        Me.tsb_Export_ICS.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3027", "Export vers un fichier de définition Standard ICAL (.ICS)")

        'TOOLSTIPS
        Me.tsb_Ajouter.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0606", "Nouveau")

        Me.tsb_Modifier.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1401", "Modifier")

        Me.tsb_Supprimer.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1169", "Supprimer")

        'Liste personnaliser 

        Me.btn_Supprimer_Liste.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3028", "Supprimer cette liste personnalisée")

        Me.btn_Enregistrer.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1081", "Enregistrer")

        Me.btn_Annuler.Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0681", "Annuler")

    End Sub

    ''' <summary>
    ''' Applies the two state values: _ModeSaisie only decides whether tsb_Personaliser is enabled,
    ''' while _blnEnModification drives the visibility and enabling of the rest. Call it after
    ''' changing either one.
    ''' </summary>
    Public Sub Formulaire_Agencer()

        'VERIFIER LE MODE DE SAISIE ET GRISER BOUTONS 
        Select Case Me._ModeSaisie

            Case eModeSaisie.Consultation

                Me.tsb_Personaliser.Enabled = False

            Case eModeSaisie.Ajout, eModeSaisie.Modification

                Me.tsb_Personaliser.Enabled = True

        End Select

        Me.tsb_Ajouter.Visible = Me._blnEnModification
        Me.tsb_Modifier.Visible = Me._blnEnModification
        Me.tsb_Supprimer.Visible = Me._blnEnModification

        Me.tsb_Import.Visible = Me._blnEnModification
        Me.tsb_Export.Visible = Me._blnEnModification

        ' In edit mode the country, the year, the actions and the resource tree are locked, so the
        ' edited list cannot be switched away from before Save or Cancel.
        Me.tsb_Personaliser.Visible = Not (Me._blnEnModification)

        Me.cbo_Pays.Enabled = Not (Me._blnEnModification)
        Me.txt_Annee.ReadOnly = Me._blnEnModification
        Me.btn_Annee_Prec.Enabled = Not (Me._blnEnModification)
        Me.btn_Annee_Suiv.Enabled = Not (Me._blnEnModification)

        Me.pnl_Jour_Bas.Visible = Me._blnEnModification

        Me.pnl_Actions.Enabled = Not (Me._blnEnModification)
        Me.pnl_Ressources.Enabled = Not (Me._blnEnModification)

        Me.btn_Fermer.Enabled = Not (Me._blnEnModification)

        ' btn_Supprimer_Liste is shown only for customized entries, whose values contain "-" (for
        ' example "2024-GB"); with no selection its visibility is left unchanged.
        If Not Me.cbo_Pays.SelectedItem Is Nothing Then

            If CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur.ToString.Contains("-") Then

                Me.btn_Supprimer_Liste.Visible = True

            Else

                Me.btn_Supprimer_Liste.Visible = False

            End If

        End If

    End Sub

#End Region

#Region "Gestion Annee"

    'Saisi Annee
    Private Sub txt_Annee_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Annee.KeyDown

        ' Digits from both the main keyboard row and the keypad pass through to the text box.
        If (e.KeyCode >= Keys.D0 AndAlso e.KeyCode <= Keys.D9) Then Exit Sub
        If (e.KeyCode >= Keys.NumPad0 AndAlso e.KeyCode <= Keys.NumPad9) Then Exit Sub

        Select Case e.KeyCode

            ' Enter reloads only when the text parses and differs from the year already loaded, so
            ' pressing it twice does not reload twice.
            Case Keys.Enter

                Dim v_intAnnee As Integer
                If Int32.TryParse(Me.txt_Annee.Text, v_intAnnee) AndAlso Me._oAnneeCourante <> v_intAnnee Then

                    Me.f_Visualiser_Annee(v_intAnnee)

                End If

            Case Keys.Back, Keys.Left, Keys.Right

                'POUR LES FLECHE ON CONTINUE 
                Exit Sub

            ' Any other key, Delete and letters included, is swallowed, so only digits, Backspace
            ' and the arrows edit the year.
            Case Else

                e.Handled = True
                e.SuppressKeyPress = True

        End Select

    End Sub

    ''' <summary>
    ''' Keeps the focus in the box unless the text is numeric and greater than 1990: "1990" and
    ''' "abc" are refused, "1991" is accepted. Validated runs only after this handler accepts the
    ''' text.
    ''' </summary>
    Private Sub txt_Annee_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Annee.Validating

        Dim BlokValidate As Boolean = False

        If IsNumeric(Me.txt_Annee.Text) Then

            Dim v_Annee As Integer = Int32.Parse(Me.txt_Annee.Text)

            If v_Annee <= 1990 Then

                BlokValidate = True

            End If

        Else

            BlokValidate = True

        End If

        e.Cancel = BlokValidate

    End Sub

    ''' <summary>
    ''' Reloads once the accepted year differs from the one currently loaded.
    ''' </summary>
    Private Sub txt_Annee_Validated(sender As Object, e As System.EventArgs) Handles txt_Annee.Validated

        If Me._oAnneeCourante <> Int32.Parse(Me.txt_Annee.Text) Then

            Me.f_Visualiser_Annee(Int32.Parse(Me.txt_Annee.Text))

        End If

    End Sub

    'Clique Annee suiv
    Private Sub btn_Annee_Suiv_Click(sender As System.Object, e As System.EventArgs) Handles btn_Annee_Suiv.Click

        ' Steps the year by one and reloads; Int32.Parse expects the box to hold an integer.
        Me.txt_Annee.Text = Int32.Parse(Me.txt_Annee.Text) + 1

        Me.f_Visualiser_Annee(Int32.Parse(Me.txt_Annee.Text))

    End Sub

    'Click Annee Prec

    Private Sub btn_Annee_Prec_Click(sender As System.Object, e As System.EventArgs) Handles btn_Annee_Prec.Click


        Me.txt_Annee.Text = Int32.Parse(Me.txt_Annee.Text) - 1

        Me.f_Visualiser_Annee(Int32.Parse(Me.txt_Annee.Text))


    End Sub

    ''' <summary>
    ''' Rebuilds the country list for the year in txt_Annee.Text; p_Annee itself is not read. While
    ''' _blnActionEnCours is set, the SelectedIndexChanged events raised by f_Charger_Pays reach
    ''' f_Changement_Selection_Pays, which then only clears the grid. Once the flag is lowered the
    ''' index is restored and the list is loaded explicitly, because restoring an unchanged index
    ''' raises no event.
    ''' </summary>
    Private Sub f_Visualiser_Annee(ByVal p_Annee As Int32)

        Me._blnActionEnCours = True

        Dim v_SelectIndesItem As Integer

        ' The index still points at the same country after the reload: f_Charger_Pays rebuilds the
        ' items in a fixed order, one per Pays_Jours_Feries value and then the other-country item.
        v_SelectIndesItem = Me.cbo_Pays.SelectedIndex


        'Rafraichir la liste des jours feries / compte tenu de l'année
        Me.f_Charger_Pays()

        Me._blnActionEnCours = False

        'Reselection le pays s'il existe
        If v_SelectIndesItem <> -1 Then Me.cbo_Pays.SelectedIndex = v_SelectIndesItem

        Me.f_Changement_Selection_Pays()

        ' Updated last, so Enter and Validated compare against the year that has actually been
        ' loaded.
        Me._oAnneeCourante = Int32.Parse(Me.txt_Annee.Text)

    End Sub

#End Region

#Region "Gérer Xml"

    ''' <summary>
    ''' Adds the three default groups 0, 1 and 2 only when the calendar has none; these ids match
    ''' the row colours chosen in gri_Liste_CellFormating.
    ''' </summary>
    Private Sub f_Charger_Groupes()

        If Me._xmlClaCalendrier.Liste_Groupes.Count = 0 Then

            'Group joure par defaut 

            Me._xmlClaCalendrier.Add_Groupe(0, Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3029", "Officiel"))
            Me._xmlClaCalendrier.Add_Groupe(1, Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3030", "Partiel"))
            Me._xmlClaCalendrier.Add_Groupe(2, Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3190", "Non officiel"))

        End If

    End Sub

    ''' <summary>
    ''' Appends a Group element with Id and Designation attributes under p_xmlElement. The nodes are
    ''' created from p_xml because an XmlNode can only be appended inside the document that created
    ''' it.
    ''' </summary>
    Private Sub f_Add_Group(ByRef p_xml As Xml.XmlDocument, _
                            ByRef p_xmlElement As Xml.XmlNode, _
                            ByVal Id As String, _
                            ByVal Libelle As String)


        Dim v_xmlAttribute As Xml.XmlNode
        Dim v_xmlElmt As Xml.XmlNode


        v_xmlElmt = p_xml.CreateNode(Xml.XmlNodeType.Element, "Group", "")
        v_xmlAttribute = p_xml.CreateNode(Xml.XmlNodeType.Attribute, "Id", "")
        v_xmlAttribute.InnerText = Id
        v_xmlElmt.Attributes.Append(v_xmlAttribute)

        v_xmlAttribute = p_xml.CreateNode(Xml.XmlNodeType.Attribute, "Designation", "")
        v_xmlAttribute.InnerText = Libelle
        v_xmlElmt.Attributes.Append(v_xmlAttribute)

        p_xmlElement.AppendChild(v_xmlElmt)

    End Sub

    ''' <summary>
    ''' Appends one Day element with Id, Designation, Date, Checked and Group attributes. Date goes
    ''' through DateTimeToISO, and Checked is written by Boolean.ToString as "True" or "False",
    ''' which Boolean.Parse accepts when the day is read back.
    ''' </summary>
    Private Sub f_Add_Jour(ByRef p_xml As Xml.XmlDocument, _
                           ByRef p_xmlElement As Xml.XmlNode, _
                           ByVal p_Name As String, _
                           ByVal p_Libelle As String, _
                           ByVal p_Date As DateTime, _
                           ByVal p_Check As Boolean, _
                           ByVal p_Group As String)

        Dim v_xmlAttribute As Xml.XmlNode


        Dim v_xmlElmt As Xml.XmlNode = p_xml.CreateNode(Xml.XmlNodeType.Element, "Day", "")

        v_xmlAttribute = p_xml.CreateNode(Xml.XmlNodeType.Attribute, "Id", "")
        v_xmlAttribute.InnerText = p_Name
        v_xmlElmt.Attributes.Append(v_xmlAttribute)

        v_xmlAttribute = p_xml.CreateNode(Xml.XmlNodeType.Attribute, "Designation", "")
        v_xmlAttribute.InnerText = p_Libelle
        v_xmlElmt.Attributes.Append(v_xmlAttribute)

        v_xmlAttribute = p_xml.CreateNode(Xml.XmlNodeType.Attribute, "Date", "")
        v_xmlAttribute.InnerText = CalreVo.Kernel.DateTimeTools.DateTimeToISO(p_Date)
        v_xmlElmt.Attributes.Append(v_xmlAttribute)

        v_xmlAttribute = p_xml.CreateNode(Xml.XmlNodeType.Attribute, "Checked", "")
        v_xmlAttribute.InnerText = p_Check.ToString
        v_xmlElmt.Attributes.Append(v_xmlAttribute)


        v_xmlAttribute = p_xml.CreateNode(Xml.XmlNodeType.Attribute, "Group", "")
        v_xmlAttribute.InnerText = p_Group
        v_xmlElmt.Attributes.Append(v_xmlAttribute)

        p_xmlElement.AppendChild(v_xmlElmt)


    End Sub

    ''' <summary>
    ''' Loads a holiday file into the grid. The table is emptied first, so a missing file leaves an
    ''' empty list. Otherwise the whole text is deserialized into a fresh calendar and copied into
    ''' _dtSource.
    ''' </summary>
    Private Sub f_Chargement_Fichier_Jours(ByVal p_sFichier As String)

        Dim v_TextReader As System.IO.TextReader
        Dim v_String As String

        Me._dtSource.Rows.Clear()

        If Not System.IO.File.Exists(p_sFichier) Then Exit Sub

        Me._xmlClaCalendrier = New claXMLCalendrier

        v_TextReader = System.IO.File.OpenText(p_sFichier)

        v_String = v_TextReader.ReadToEnd

        v_TextReader.Close()

        Me.XMLDeserialise(v_String)

        f_Chargement_Xml_Jours()

    End Sub

    ''' <summary>
    ''' Loads a customized list from the SysRegistre entry under p_cle, for example "2024-GB". An
    ''' empty value leaves _xmlClaCalendrier as it was, so only the default groups end up loaded.
    ''' </summary>
    Private Sub f_Chargement_Registre_Jours(ByVal p_cle As String)

        Dim v_String As String
        Dim v_XMLDocument As New Xml.XmlDocument

        v_String = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.JoursFeries, _
                                                                 eSousChapitreSysRegistre_Jours_Feries.Calendrier, _
                                                                 p_cle)

        Me.XMLDeserialise(v_String)

        f_Chargement_Xml_Jours()


    End Sub

    ''' <summary>
    ''' Copies every day of _xmlClaCalendrier into _dtSource after making sure the default groups
    ''' exist. Rows are appended, not replaced, so callers clear the table first.
    ''' </summary>
    Private Sub f_Chargement_Xml_Jours()

        Dim v_Row As DataRow

        If Not Me._xmlClaCalendrier Is Nothing Then

            f_Charger_Groupes()

            For Each v_Jour As claXMLCalendrierJourFerie In Me._xmlClaCalendrier.Liste_Jours


                ' NewRow raises TableNewRow, which gives the row a generated id; the Id assigned
                ' next overwrites it with the stored one.
                v_Row = Me._dtSource.NewRow()

                v_Row("Id") = v_Jour.Id
                v_Row("Libelle") = v_Jour.Designation
                v_Row("Date") = v_Jour.Date
                v_Row("Select") = v_Jour.Checked
                v_Row("Id_Groupe") = v_Jour.Id_Group
                ' A day refers to its group only by id; the label shown in the grid is looked up
                ' in Liste_Groupes.
                v_Row("Groupe") = Me._xmlClaCalendrier.Liste_Groupes(v_Row("id_groupe")).StrLibelle

                Me._dtSource.Rows.Add(v_Row)

            Next

        End If

        ' Puts the current cell on the first row's Date column and selects that row, so actions
        ' such as Modify have a row to work on.
        If Me.gri_Liste.Rows.Count > 0 Then

            Me.gri_Liste.CurrentCell = Me.gri_Liste.Rows(0).Cells(2)

            Me.gri_Liste.RowSelectionAdd(0)

        End If

    End Sub

    ''' <summary>
    ''' Reads a raw XmlDocument laid out as Holidays with Description, Groups and Days children
    ''' straight into _xmlClaCalendrier and _dtSource, without the serializer. Groups are registered
    ''' as they are met, so only Day elements that come after the Groups element find their group
    ''' labels.
    ''' </summary>
    Private Sub f_Chargement_Xml_Jours(ByVal p_Xml As Xml.XmlDocument)


        Dim v_i As Integer
        Dim v_Error As Boolean
        Dim v_strPays As String = String.Empty
        Dim v_Row As DataRow

        Dim v_strNodeLevel1 As String

        v_strNodeLevel1 = String.Empty

        v_i = 0
        v_Error = False


        For Each v_xmlElement As Xml.XmlNode In p_Xml.ChildNodes
            If v_xmlElement.Name = "Holidays" Then

                For Each v_xmlElement2 As Xml.XmlNode In v_xmlElement.ChildNodes

                    If v_xmlElement2.Name = "Description" Then

                        For Each v_xmlAttribute As Xml.XmlNode In v_xmlElement2.Attributes

                            If v_xmlAttribute.Name = "Country" Then
                                v_strPays = v_xmlAttribute.InnerText
                            End If

                            If v_xmlAttribute.Name = "Designation" Then
                                v_strNodeLevel1 = v_xmlAttribute.InnerText
                            End If

                            ' An unreadable Year stops the reading of the remaining Description
                            ' attributes. Country and Designation are kept only in locals.
                            If v_xmlAttribute.Name = "Year" Then
                                If Int32.TryParse(v_xmlAttribute.InnerText, v_i) = False Then

                                    'CORRECTION BUG MANTIS 0001578

                                    v_Error = True
                                    Exit For
                                End If
                            End If

                            If v_Error = True Then Exit For

                        Next

                    ElseIf v_xmlElement2.Name = "Groups" Then

                        Dim v_GroupeId As Integer
                        Dim v_GroupeDesignation As String

                        For Each v_xmlGroupElement As Xml.XmlNode In v_xmlElement2.ChildNodes

                            ' Reset for each child, so a Group element without an Id attribute
                            ' stays at -1 and is skipped below.
                            v_GroupeId = -1
                            v_GroupeDesignation = String.Empty

                            If v_xmlGroupElement.Name = "Group" Then

                                For Each v_xmlAttributeGroup As Xml.XmlAttribute In v_xmlGroupElement.Attributes

                                    If v_xmlAttributeGroup.Name = "Id" Then
                                        If Int32.TryParse(v_xmlAttributeGroup.InnerText, v_GroupeId) = False Then

                                            'CORRECTION BUG MANTIS 0001578
                                            Exit For

                                        End If
                                    End If

                                    If v_xmlAttributeGroup.Name = "Designation" Then
                                        v_GroupeDesignation = v_xmlAttributeGroup.InnerText
                                    End If

                                Next

                                If v_GroupeId <> -1 Then
                                    Me._xmlClaCalendrier.Add_Groupe(v_GroupeId, v_GroupeDesignation)
                                End If

                            End If

                        Next

                    ElseIf v_xmlElement2.Name = "Days" Then

                        For Each v_xmlDay As Xml.XmlNode In v_xmlElement2.ChildNodes

                            If v_xmlDay.Name = "Day" Then

                                ' Each Day element becomes one row. Int32.Parse, Date.Parse and
                                ' Boolean.Parse throw on malformed values, which ends the whole
                                ' load.
                                v_Row = Me._dtSource.NewRow

                                For Each v_xmlAttribute As Xml.XmlAttribute In v_xmlDay.Attributes

                                    If v_xmlAttribute.Name = "Id" Then
                                        v_Row("Id") = Int32.Parse(v_xmlAttribute.InnerText)
                                    End If

                                    If v_xmlAttribute.Name = "Designation" Then
                                        v_Row("Libelle") = v_xmlAttribute.InnerText
                                    End If

                                    If v_xmlAttribute.Name = "Date" Then
                                        v_Row("Date") = Date.Parse(v_xmlAttribute.InnerText)
                                    End If

                                    If v_xmlAttribute.Name = "Checked" Then

                                        v_Row("Select") = Boolean.Parse(v_xmlAttribute.InnerText)

                                    End If

                                    If v_xmlAttribute.Name = "Group" Then
                                        v_Row("Id_Groupe") = Int32.Parse(v_xmlAttribute.InnerText)
                                        v_Row("Groupe") = Me._xmlClaCalendrier.Liste_Groupes(v_Row("id_groupe")).StrLibelle
                                    End If

                                Next

                                Me._dtSource.Rows.Add(v_Row)

                            End If

                        Next

                    End If

                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies the header, the groups and the grid rows into _xmlClaCalendrier, replacing whatever
    ''' it held. With an empty cbo_Groupe its groups are kept.
    ''' </summary>
    Private Sub f_Enregistre_Donnee_XML()

        ' The header takes the loaded year (_oAnneeCourante) rather than the text box, and the
        ' combo item as it is, so a customized entry stores its year-prefixed value in StrPays.
        Me._xmlClaCalendrier.Entete.IntAnnee = Me._oAnneeCourante
        Me._xmlClaCalendrier.Entete.StrDesignation = CType(Me.cbo_Pays.SelectedItem, cboItem).Affichage
        Me._xmlClaCalendrier.Entete.StrPays = CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur

        ' Groups are taken from cbo_Groupe. If it holds no items the calendar keeps its current
        ' groups.
        If cbo_Groupe.Items.Count > 0 Then

            Me._xmlClaCalendrier.Liste_Groupes.Clear()

            For Each v_item As cboItem In cbo_Groupe.Items
                Me._xmlClaCalendrier.Add_Groupe(v_item.Valeur, v_item.Affichage)
            Next

        End If

        ' Days are rebuilt from _dtSource and keyed by Id, so edits, additions and deletions made
        ' in the grid all carry over.
        Me._xmlClaCalendrier.Liste_Jours.Clear()

        Dim v_Jour As claXMLCalendrierJourFerie

        For Each v_Row As DataRow In Me._dtSource.Rows

            v_Jour = New claXMLCalendrierJourFerie

            v_Jour.Id = v_Row("id")
            v_Jour.Id_Group = v_Row("id_groupe")
            v_Jour.Checked = v_Row("select")
            v_Jour.Date = v_Row("date")
            v_Jour.Designation = v_Row("libelle")

            Me._xmlClaCalendrier.Add_Jour(v_Row("id"), v_Jour)

        Next

    End Sub

    ''' <summary>
    ''' Saves the grid as the customized list. A plain combo value gets the loaded year as a prefix
    ''' (year 2024 and "GB" give "2024-GB"), while a value that already holds "-" is reused.
    ''' f_Charger_Pays later finds this key and lists the country as customized.
    ''' </summary>
    Private Sub f_Enregistre_Personnalisation()

        Dim v_Cle As String

        If Not CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur.ToString.Contains("-") Then
            v_Cle = Me._oAnneeCourante & "-" & CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur
        Else
            v_Cle = CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur
        End If


        Me.f_Enregistre_Donnee_XML()

        Dim v_str As String = Me.XMLSerialise

        Me._oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.JoursFeries, _
                                                      eSousChapitreSysRegistre_Jours_Feries.Calendrier, _
                                                      v_Cle, _
                                                      v_str)

    End Sub

    ''' <summary>
    ''' Removes a customization by writing an empty string under its key. f_Charger_Pays treats a
    ''' blank value as no customization, so the item returns to the plain code and its file list.
    ''' After confirmation the form leaves edit mode and reloads at the same index.
    ''' </summary>
    Private Sub f_Action_Supprimer_Personnalisation()

        Dim v_Cle As String = CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur

        Dim v_str_Text As String = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3191", "Voulez-vous supprimer cette liste personnalisée de jours fériés et restaurer la liste par défaut ?")

        Dim v_str_Titre As String = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1411", "Confirmation")

        If MessageBox.Show(v_str_Text, v_str_Titre, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then

            Me._oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.JoursFeries, _
                                                          eSousChapitreSysRegistre_Jours_Feries.Calendrier, _
                                                          v_Cle, _
                                                          String.Empty)

            Me._blnEnModification = False

            Me.Formulaire_Agencer()

            Dim index As Integer = Me.cbo_Pays.SelectedIndex

            Me.f_Charger_Pays()

            Me.cbo_Pays.SelectedIndex = index

            Me.f_Changement_Selection_Pays()

        End If

    End Sub

    ''' <summary>
    ''' Serializes _xmlClaCalendrier with claXmlStream; any exception yields an empty string instead
    ''' of propagating.
    ''' </summary>
    Private Function f_Serialiser_XML() As String

        Dim v_xmlString As New CalreVo.Kernel.claXmlStream()

        Dim v_retour As String = String.Empty

        Try

            v_retour = v_xmlString.Serialiser(Me._xmlClaCalendrier)

        Catch ex As Exception

        End Try

        Return v_retour

    End Function

    ''' <summary>
    ''' Deserializes into a new calendar; unlike XMLDeserialise, it lets exceptions propagate.
    ''' </summary>
    Private Function f_Derialiser_XML(ByVal p_sData As String) As claXMLCalendrier

        Dim v_xmlString As New CalreVo.Kernel.claXmlStream()

        Dim v_retour As New claXMLCalendrier

        v_xmlString.Deserialiser(p_sData, v_retour)

        Return v_retour

    End Function

    ''' <summary>
    ''' Rewrites an existing XmlDocument in place from the form. With p_blnComplet the Description
    ''' attributes and the Groups element are replaced too; otherwise only the Days element is
    ''' rebuilt from _dtSource.
    ''' </summary>
    Private Sub f_Enregistre_Xml_Jours(ByRef p_xml As Xml.XmlDocument, _
                                       ByVal p_blnComplet As Boolean)


        Dim v_strPays As String
        Dim v_strTmp() As String
        Dim v_intGroup As Integer

        For Each v_xmlElement As Xml.XmlNode In p_xml.ChildNodes
            If v_xmlElement.Name = "Description" Then

                If p_blnComplet Then

                    For Each v_xmlAttribute As Xml.XmlNode In v_xmlElement.Attributes

                        If v_xmlAttribute.Name = "Country" Then
                            v_strPays = CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur
                            ' The Country attribute takes the part after the year prefix, so
                            ' "2024-GB" gives "GB".
                            v_strTmp = v_strPays.Split("-"c)
                            v_strPays = v_strTmp(1)
                            v_xmlAttribute.InnerText = v_strPays
                        End If

                        If v_xmlAttribute.Name = "Designation" Then

                            v_xmlAttribute.InnerText = CType(Me.cbo_Pays.SelectedItem, cboItem).Affichage

                        End If

                        If v_xmlAttribute.Name = "Year" Then
                            v_xmlAttribute.InnerText = Me.txt_Annee.Text
                        End If

                    Next

                End If

            ElseIf v_xmlElement.Name = "Groups" Then

                If p_blnComplet Then

                    v_xmlElement.RemoveAll()

                    For Each v_intGroup In Me._xmlClaCalendrier.get_Groupes.Keys

                        f_Add_Group(p_xml, v_xmlElement, v_intGroup, Me._xmlClaCalendrier.get_Groupes(v_intGroup))

                    Next

                End If

            ElseIf v_xmlElement.Name = "Days" Then

                v_xmlElement.RemoveAll()

                For Each v_Row As DataRow In Me._dtSource.Rows

                    f_Add_Jour(p_xml, v_xmlElement, v_Row("id"), v_Row("libelle"), v_Row("date"), v_Row("select"), v_Row("group"))

                Next

            End If

        Next

    End Sub

    ''' <summary>
    ''' TableNewRow handler: a row whose id is DBNull or 0 gets one more than the largest id in the
    ''' table, or 1 when the table is empty. Example: ids 1, 2 and 7 give 8. IsDBNull is tested
    ''' first so that DBNull is never compared with 0.
    ''' </summary>
    Private Sub tablenewRow(ByVal sender As Object, ByVal e As System.Data.DataTableNewRowEventArgs)

        'AUTO INCREMENT
        If IsDBNull(e.Row("id")) OrElse e.Row("id") = 0 Then

            If Me._dtSource.Rows.Count > 0 Then

                e.Row("id") = Me._dtSource.Compute("Max(id)+1", "")

            Else

                e.Row("id") = 1

            End If
        End If

    End Sub


#End Region

#Region "Composer la Grille "

    ''' <summary>
    ''' Creates _dtSource and its columns before binding, then adds grid columns for the same
    ''' fields. The TableNewRow handler is attached before any row exists, so every row receives an
    ''' id. The grid is sorted by Date, so grid row indexes differ from table order; code that maps
    ''' grid rows back to data goes through Id.
    ''' </summary>
    Private Sub f_Configurer_Grille()

        Dim v_col As VSDataGridViewColumn

        Me._dtSource = New DataTable("Jours")

        'Create Column

        Me._dtSource.Columns.Add("Id", GetType(Integer))
        Me._dtSource.Columns.Add("Select", GetType(Boolean))
        Me._dtSource.Columns.Add("Date", GetType(DateTime))
        Me._dtSource.Columns.Add("Libelle", GetType(String))
        Me._dtSource.Columns.Add("Id_Groupe", GetType(Integer))
        Me._dtSource.Columns.Add("Groupe", GetType(String))

        'determiner un valeur autoincremente 

        AddHandler Me._dtSource.TableNewRow, AddressOf tablenewRow

        Me.gri_Liste.Datasource = Me._dtSource

        Me.gri_Liste.DataMember = "Jours"

        'SANS MARGE GAUCHE
        Me.gri_Liste.RowHeadersVisible = False

        Me.gri_Liste.ReadOnly = False

        v_col = Me.gri_Liste.AddColumn(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                                                          "_#3038", "Id"), _
                                      "Id", _
                                      eTextBoxColumnType.TEXT_LONG, _
                                      60, False, Nothing)

        ' Id stays hidden, but it is what ties a grid row back to its DataRow.
        v_col.Selectable = False
        v_col.Visible = False
        v_col.ReadOnly = False



        v_col = Me.gri_Liste.AddColumn(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                                                          "_#3039", "Sél."), _
                                      "Select", _
                                      eTextBoxColumnType.TEXT_BOOLEAN, _
                                      eDataGridViewTypeSaisie.Aucune, _
                                      30, False, Nothing, 0)

        v_col.EditOnSelect = True
        v_col.Bascule = True


        v_col = Me.gri_Liste.AddColumn(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                                                          "_#0932", "Date"), _
                                      "Date", _
                                      eTextBoxColumnType.TEXT_DATE, _
                                      eDataGridViewTypeSaisie.Aucune, _
                                      110, True, Nothing, 0)

        Me.gri_Liste.Sort(v_col, System.ComponentModel.ListSortDirection.Ascending)


        v_col = Me.gri_Liste.AddColumn(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                                                          "_#3040", "Libellé"), _
                                      "Libelle", _
                                      eTextBoxColumnType.TEXT_STR, _
                                      eDataGridViewTypeSaisie.Aucune, _
                                      100, True, Nothing, 0)


        ' The label column takes the remaining width and cannot be typed into; labels change
        ' through the detail dialog.
        v_col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        v_col.ReadOnly = True


        v_col = Me.gri_Liste.AddColumn(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                                                          "_#3041", "Id_Groupe"), _
                                      "Id_Groupe", _
                                      eTextBoxColumnType.TEXT_LONG, _
                                      eDataGridViewTypeSaisie.Aucune, _
                                      70, True, Nothing, 0)


        ' Id_Groupe is hidden, but it is read as cell 4 to colour each row.
        v_col.Visible = False

        Me.gri_Liste.AddColumn(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                                                          "_#3042", "Groupe"), _
                                      "Groupe", _
                                      eTextBoxColumnType.TEXT_STR, _
                                      eDataGridViewTypeSaisie.Aucune, _
                                      70, True, Nothing, 0)

        'Activation du mode copier coller dans un select 
        Me.gri_Liste.AllowGridManageCopyPasteCut = True

    End Sub

    Private Sub f_Charger_Grille()

    End Sub

#End Region

#Region "Charger Pays"

    ''' <summary>
    ''' Rebuilds cbo_Pays for the year in txt_Annee.Text: one item per Pays_Jours_Feries value and
    ''' an other-country item last. An item whose "&lt;year&gt;-&lt;code&gt;" SysRegistre key holds
    ''' a non-blank value is listed as customized with that key as its value; otherwise its value is
    ''' the plain code. Example: year 2024, code GB, saved list present gives "2024-GB"; otherwise
    ''' "GB".
    ''' </summary>
    Private Sub f_Charger_Pays()

        Me.cbo_Pays.Items.Clear()

        Dim v_Enum As Pays_Jours_Feries
        Dim v_Key As Integer
        Dim v_Description As String
        Dim v_Code As String

        ' Enum.GetValues returns the values in a fixed order, which the callers rely on when they
        ' restore a saved SelectedIndex.
        For Each v_Key In [Enum].GetValues(GetType(Pays_Jours_Feries))

            v_Enum = CType(v_Key, Pays_Jours_Feries)

            v_Description = claEnumAcces.GetDescription(v_Enum)

            v_Code = claEnumAcces.GetTypeValeurDefaut(v_Enum).Value.ToString

            'Prefix Year 
            If Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.JoursFeries, _
                                                         eSousChapitreSysRegistre_Jours_Feries.Calendrier, _
                                                         Me.txt_Annee.Text & "-" & v_Code).ToString.Trim.Length > 0 Then

                Me.cbo_Pays.Items.Add(New cboItem(v_Description & Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3043", " (Personnalisé)"), Me.txt_Annee.Text & "-" & v_Code))

            Else

                Me.cbo_Pays.Items.Add(New cboItem(v_Description, v_Code))

            End If

        Next

        ' The other-country item follows the same rule, using the code CUSTOM.
        If Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.JoursFeries, _
                                                         eSousChapitreSysRegistre_Jours_Feries.Calendrier, _
                                                         Me.txt_Annee.Text & "-CUSTOM").ToString.Trim.Length > 0 Then

            Me.cbo_Pays.Items.Add(New cboItem(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3044", "Autre pays") & Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3043", " (Personnalisé)"), Me.txt_Annee.Text & "-CUSTOM"))

        Else

            Me.cbo_Pays.Items.Add(New cboItem(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3044", "Autre pays"), "CUSTOM"))

        End If

        ' Default country as in Formulaire_Configurer. It matches either the plain code or its
        ' year-prefixed form, so a default country that has been customized is still selected.
        Dim v_strPaysDefaut As String = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.JoursFeries, _
                                                              eSousChapitreSysRegistre_Jours_Feries.Affichage, _
                                                              "pays_selectionner")
        If v_strPaysDefaut = String.Empty Then

            v_strPaysDefaut = Me._oBag.Local.Language

        End If


        If v_strPaysDefaut.ToUpper = "EN" Then

            v_strPaysDefaut = "GB"

        End If

        For j As Integer = 0 To Me.cbo_Pays.Items.Count - 1

            If CType(Me.cbo_Pays.Items(j), cboItem).Valeur = v_strPaysDefaut Or CType(Me.cbo_Pays.Items(j), cboItem).Valeur = Me.txt_Annee.Text & "-" & v_strPaysDefaut Then

                Me.cbo_Pays.SelectedIndex = j

                Exit For

            End If

        Next

    End Sub

#End Region

#Region "Remplir la TreeView Machine"

    ''' <summary>
    ''' Keeps chk_ToutesMachines in step with the tree: unchecking any node clears it, and checking
    ''' a node sets it once every top-level node is checked. _blnActionEnCours stops the resulting
    ''' CheckedChanged from checking or unchecking every machine in turn.
    ''' </summary>
    Private Sub trv_List_AfterCheck(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles trv_List.AfterCheck

        'Cocher - Decocher (SELECTIONNER / DESSELECTIONNER) 

        Dim v_blnIsCheck As Boolean = True
        Dim v_node As TreeNode

        If Me._blnActionEnCours Then Exit Sub

        Me._blnActionEnCours = True

        If Not Me.trv_List.IsNodeChecked(e.Node) Then

            If Me.chk_ToutesMachines.Checked Then Me.chk_ToutesMachines.Checked = False

        Else

            'DETERMINER SI TOUTE LES NŒDS SONT CHECKER / TOUTES LES MACHINES

            For Each v_node In Me.trv_List.Nodes

                ' Only the top-level group nodes are tested here, not the machine nodes under
                ' them.
                If Not Me.trv_List.IsNodeChecked(v_node) Then

                    v_blnIsCheck = False

                    Exit For
                End If

            Next

            If v_blnIsCheck Then Me.chk_ToutesMachines.Checked = True

        End If

        Me._blnActionEnCours = False


    End Sub

    ''' <summary>
    ''' Checking the box checks every machine node and unchecking it unchecks them all; this is
    ''' skipped while the tree handler itself is updating the box.
    ''' </summary>
    Private Sub chk_ToutesMachines_CheckedChanged(sender As Object, e As System.EventArgs) Handles chk_ToutesMachines.CheckedChanged

        If Me._blnActionEnCours Then Exit Sub

        If Me.chk_ToutesMachines.Checked Then
            Me.f_Force_Selection_Machines()

        Else
            Me.f_Force_Selection_Machines(False)

        End If

    End Sub

#End Region

#Region "Actions"

    ''' <summary>
    ''' Captures the target resources just before an action. The list is rebuilt every time, so it
    ''' reflects the tree as it is when the button is clicked.
    ''' </summary>
    Private Sub f_Enregistre_Selection()

        'VIDER LA LISTE POUR ENREGISTRER 

        Me._lstMachineSelectionnee.Clear()

        'AJOUTER LA CASE TOUTE LES MACHINES 
        Me._blnToutSelectionner = Me.chk_ToutesMachines.Checked

        Me.f_ParcoursNode()

    End Sub

    ''' <summary>
    ''' Adds the code of each checked machine node, or of every machine node when the all box is
    ''' ticked. Group nodes carry no Tag and are never added.
    ''' </summary>
    Private Sub f_ParcoursNode()

        Dim nodeRoot As TreeNode
        Dim nodeMachine As TreeNode

        For Each nodeRoot In Me.trv_List.Nodes

            For Each nodeMachine In nodeRoot.Nodes

                'AJOUTER LE CODE DE LA MACHINE UNIQUEMENT SI SELECTIONNER
                If Not nodeMachine.Tag Is Nothing AndAlso (Me.trv_List.IsNodeChecked(nodeMachine) Or Me._blnToutSelectionner) Then

                    Me._lstMachineSelectionnee.Add(CStr(nodeMachine.Tag))

                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Checks or unchecks every machine node, meaning those with a Tag; group nodes are left as
    ''' they are.
    ''' </summary>
    Private Sub f_Force_Selection_Machines(Optional ByVal p_blnForce As Boolean = True)

        Dim nodeRoot As TreeNode
        Dim nodeMachine As TreeNode

        For Each nodeRoot In Me.trv_List.Nodes

            For Each nodeMachine In nodeRoot.Nodes

                'AJOUTER LE CODE DE LA MACHINE UNIQUEMENT SI SELECTIONNER
                If Not nodeMachine.Tag Is Nothing Then

                    If p_blnForce Then

                        Me.trv_List.CheckNode(nodeMachine)

                    Else

                        Me.trv_List.UncheckNode(nodeMachine)

                    End If

                End If

            Next

        Next


    End Sub

    ''' <summary>
    ''' Builds a two-level tree: groups from GROUPE_RESSOURCE ordered by ORDRE, each with its
    ''' resources ordered by ORDRE. Machine nodes show "label   [code]" and keep the resource code
    ''' in Tag for f_ParcoursNode; every node starts checked.
    ''' </summary>
    Private Sub Remplit_TreeView_Machine()

        Dim nodeRoot As TreeNode
        Dim nodeMachine As TreeNode


        Me.trv_List.Nodes.Clear()

        Dim rowSelection() As Data.DataRow
        Dim ligneGroupe As dsRessource0.GROUPE_RESSOURCERow
        Dim ligneMachine As dsRessource0.RESSOURCERow

        'TRIER PAR ORDRE
        rowSelection = Me._oPlanning.dsRessource.GROUPE_RESSOURCE.Select("", "ORDRE ASC", DataViewRowState.CurrentRows)

        For Each ligneGroupe In rowSelection

            nodeRoot = New TreeNode(ligneGroupe.LIB_GROUPE_RESSOURCE)

            nodeRoot.Tag = Nothing

            nodeRoot.Checked = True

            Me.trv_List.Nodes.Add(nodeRoot)

            'TRIER PAR ORDRE
            Dim drFils() As Data.DataRow = _
                            Me._oPlanning.dsRessource.RESSOURCE.Select("COD_GROUPE_RESSOURCE = " & CalreVo.Kernel.SqlTools.PrepareString(ligneGroupe.COD_GROUPE_RESSOURCE), _
                                                                        "ORDRE ASC", DataViewRowState.CurrentRows)

            For Each ligneMachine In drFils

                nodeMachine = New TreeNode(ligneMachine.LIB_RESSOURCE & "   [" & ligneMachine.COD_RESSOURCE & "]")

                nodeMachine.Tag = ligneMachine.COD_RESSOURCE

                nodeMachine.Checked = True

                nodeRoot.Nodes.Add(nodeMachine)

            Next

        Next

    End Sub

#End Region

    ''' <summary>
    ''' Computes the date of Easter Sunday in the Gregorian calendar. Example for 2024: a = 10, b =
    ''' 20, c = 24, d = 4 and e = 5, so jour = 4 + 5 - 0 + 114 = 123, mois = 123 \ 31 = 3 and jour =
    ''' 123 mod 31 + 1 = 31, which gives 31 March 2024.
    ''' </summary>
    Private Function f_Calcul_Paques(ByVal annee As Integer) As DateTime

        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim jour As Integer
        Dim mois As Integer
        Dim v_dateRetour As DateTime


        a = annee Mod 19
        b = annee \ 100
        c = annee Mod 100
        d = (19 * a + b - (b \ 4) - ((b - ((b + 8) \ 25) + 1) \ 3) + 15) Mod 30
        e = (32 + 2 * (b Mod 4 + c \ 4) - d - (c Mod 4)) Mod 7

        ' The +114 makes jour encode month and day together: the month is jour \ 31 (3 or 4) and
        ' the day is jour mod 31 + 1.
        jour = d + e - 7 * ((a + 11 * d + 22 * e) \ 451) + 114

        mois = jour \ 31
        jour = jour Mod 31 + 1

        v_dateRetour = New DateTime(annee, mois, jour)

        Return v_dateRetour

    End Function


#Region "Actions ajouter/supprimer Jour  "

    ''' <summary>
    ''' Marks each checked date as a holiday on the calendar of each selected resource, one
    ''' set_Ferie call per resource and checked row; for example 3 resources and 2 checked days give
    ''' 6 calls. The completion message appears even when nothing was selected.
    ''' </summary>
    Private Sub f_Action_Ajouter_Jours()


        Dim v_date As DateTime
        Dim v_Code As String
        Dim v_row As DataRow

        For Each v_Code In Me._lstMachineSelectionnee

            For Each v_row In Me._dtSource.Rows

                If v_row("Select") Then

                    v_date = v_row("Date")

                    Me._oCtrlCalendrier.set_Ferie(Me._oCtrlCalendrier.get_Calendrier_Ressource(v_Code), v_date, True)

                    Me._blnActualisePlanning = True

                End If
            Next
        Next


        MessageBox.Show(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3153", "Traitement terminé"), _
                        "DirectPlanning 2", _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Same loops as f_Action_Ajouter_Jours but passing False, and only after confirmation;
    ''' answering No changes nothing.
    ''' </summary>
    Private Sub f_Action_Supprimer_Jours()

        Dim v_date As DateTime
        Dim v_Code As String
        Dim v_row As DataRow

        If MessageBox.Show(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3154", "Etes-vous sûr de vouloir supprimer ces jours fériés pour les calendriers sélectionnés ?"), _
                           "DirectPlanning 2", _
                           MessageBoxButtons.YesNo, _
                           MessageBoxIcon.Question) = DialogResult.Yes Then

            For Each v_Code In Me._lstMachineSelectionnee

                For Each v_row In Me._dtSource.Rows

                    If v_row("Select") Then

                        v_date = v_row("Date")

                        Me._oCtrlCalendrier.set_Ferie(Me._oCtrlCalendrier.get_Calendrier_Ressource(v_Code), v_date, False)

                        Me._blnActualisePlanning = True

                    End If
                Next
            Next

            MessageBox.Show(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3153", "Traitement terminé"), _
                            "DirectPlanning 2", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)

        End If

    End Sub

    ''' <summary>
    ''' Clears every holiday of the loaded year on the selected resources, whatever the grid holds.
    ''' It walks each day from 1 January up to, but not including, 1 January of the next year (365
    ''' or 366 passes), and for each resource clears the day only when its category is JT_FERIE.
    ''' </summary>
    Private Sub f_Action_Tout_Supprimer_Jours()

        Dim v_date_Max As DateTime = New DateTime(Me._oAnneeCourante + 1, 1, 1)
        Dim v_date_Min As DateTime = New DateTime(Me._oAnneeCourante, 1, 1)

        Dim v_strCalendrier As String
        Dim v_Code As String

        Dim v_strCat As String


        If MessageBox.Show(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                                  "_#3155", _
                                                  "Etes-vous sûr de vouloir supprimer tous les jours fériés pour les calendriers sélectionnés ?"), _
                           "DirectPlanning 2", _
                           MessageBoxButtons.YesNo, _
                           MessageBoxIcon.Question) = DialogResult.Yes Then

            Do

                For Each v_Code In Me._lstMachineSelectionnee

                    v_strCalendrier = Me._oCtrlCalendrier.get_Calendrier_Ressource(v_Code)

                    ' Reset before every query so a category left over from the previous resource
                    ' or day cannot trigger a removal.
                    v_strCat = String.Empty

                    Me._oCtrlCalendrier.get_Jour_Calendrier(v_strCalendrier, v_date_Min, v_strCat, "", "")

                    If v_strCat = "JT_FERIE" Then

                        Me._oCtrlCalendrier.set_Ferie(v_strCalendrier, v_date_Min, False)

                        Me._blnActualisePlanning = True

                    End If

                Next

                v_date_Min = v_date_Min.AddDays(1)

            Loop While v_date_Min < v_date_Max

            MessageBox.Show(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3153", "Traitement terminé"), _
                            "DirectPlanning 2", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)

        End If

    End Sub

#End Region

#Region "Actions Import/Export"

    ''' <summary>
    ''' Asks for confirmation, writes the current list to the country's file through
    ''' f_Creation_Fichier_Jour, then rebuilds the country list.
    ''' </summary>
    Private Sub f_Action_Ajouter_Fichier()

        If MessageBox.Show("Confirmez-vous la création du fichier de définition des jours pour le pays < " & CType(Me.cbo_Pays.SelectedItem, cboItem).Affichage & " > ?", _
                           "Confirmation", _
                           MessageBoxButtons.YesNo, _
                           MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            Me.f_Creation_Fichier_Jour()

            'Actualise Liste pays
            Me.f_Charger_Pays()

        End If


    End Sub

    Private Sub f_Action_Modifier_Fichier()

        If MessageBox.Show("Confirmez-vous la Modification du fichier de définition des jours pour le pays < " & CType(Me.cbo_Pays.SelectedItem, cboItem).Affichage & " > ?", _
                           "Confirmation", _
                           MessageBoxButtons.YesNo, _
                           MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            Me.f_Creation_Fichier_Jour()

        End If


    End Sub

    ''' <summary>
    ''' After confirmation, deletes the current country's file and rebuilds the country list.
    ''' </summary>
    Private Sub f_Action_Supprimer_Fichier()

        If MessageBox.Show("Confirmez-vous la Modification du fichier de définition des jours pour le pays < " & CType(Me.cbo_Pays.SelectedItem, cboItem).Affichage & " > ?", _
                           "Confirmation", _
                           MessageBoxButtons.YesNo, _
                           MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            Me.f_Suppression_Fichier_Jour()

            'Actualise Liste pays
            Me.f_Charger_Pays()

        End If


    End Sub

#End Region

#Region "Actions Ajouter/Suprimer/Modifier Jour de la liste "

    ''' <summary>
    ''' Deletes the selected rows, only in edit mode. Grid indexes are handled from highest to
    ''' lowest so that removing a row does not shift the indexes still to come; a selection of 1, 3
    ''' and 4 is handled as 4, 3, 1.
    ''' </summary>
    Private Sub f_Action_Supprimer_Jour_Liste()

        If Not Me._blnEnModification OrElse Me.gri_Liste.CurrentSelectionRows Is Nothing Then Exit Sub

        Dim v_Text As String

        If Me.gri_Liste.CurrentSelectionRows.Count = 1 Then

            v_Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3192", "Confirmez-vous la suppression du jour férié sélectionné ?")

        Else

            v_Text = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3202", "Confirmez-vous la suppression des jours fériés sélectionnés ?")

        End If

        Dim v_Titre As String = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1411", "Confirmation")


        If MessageBox.Show(v_Text, v_Titre, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            Dim lst_IndexTotal As New List(Of Integer)

            lst_IndexTotal.AddRange(Me.gri_Liste.CurrentSelectionRows.Values)

            lst_IndexTotal.Sort()

            lst_IndexTotal.Reverse()

            Dim v_IndexLigne As Integer
            Dim v_IdLigne As Integer
            Dim v_rowDataSource() As DataRow

            For Each v_IndexLigne In lst_IndexTotal

                If Me.gri_Liste.RowCount > v_IndexLigne Then

                    If Not Me.gri_Liste.Rows(v_IndexLigne).DataBoundItem Is Nothing Then

                        ' The grid is sorted by date, so the grid index is mapped to its DataRow
                        ' through the Id column rather than used as a table index.
                        v_IdLigne = CType(Me.gri_Liste.Rows(v_IndexLigne).DataBoundItem, DataRowView)("id")

                        v_rowDataSource = Me._dtSource.Select("Id = " & v_IdLigne, "", DataViewRowState.CurrentRows)

                        ' A row is deleted only when exactly one current row has that Id.
                        If v_rowDataSource.Length = 1 Then

                            v_rowDataSource(0).Delete()

                        End If

                    End If

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Opens the detail dialog for a new day, limited to the loaded year and the calendar's groups.
    ''' On OK the new row gets its id from the TableNewRow handler and its group label from
    ''' Liste_Groupes; the dialog is disposed in both cases.
    ''' </summary>
    Private Sub f_Action_Ajouter_Jour_Liste()

        Dim v_frm As New frm_DetailJourFerie(Me._oBag, Me._oPlanning)

        v_frm.Liste_Groupe = Me._xmlClaCalendrier.get_Groupes

        v_frm.Formulaire_Configurer(eModeSaisie.Ajout, Me._oAnneeCourante)

        If v_frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            Dim v_Row As DataRow = Me._dtSource.NewRow()

            v_Row("Libelle") = v_frm.Libelle
            v_Row("Id_Groupe") = v_frm.Groupe
            v_Row("Groupe") = Me._xmlClaCalendrier.Liste_Groupes(v_frm.Groupe).StrLibelle
            v_Row("Date") = v_frm.Date
            v_Row("Select") = v_frm.Checked

            Me._dtSource.Rows.Add(v_Row)

            Me.gri_Liste.Focus()

            Dim v_Ligne As VSDataGridViewRow

            'Selectionner la nouvelle ligne
            For Each v_Ligne In Me.gri_Liste.Rows

                ' The sort may have moved the new row, so it is found again by date and label;
                ' every grid row that matches both is passed to RowSelectionChange.
                If v_Ligne.Cells(2).Value = v_Row("Date") AndAlso v_Ligne.Cells(3).Value = v_Row("Libelle") Then

                    Me.gri_Liste.RowSelectionChange(v_Ligne.Index)

                End If

            Next

            Me.gri_Liste.Refresh()

        End If

        v_frm.Dispose()
        v_frm = Nothing

    End Sub

    ''' <summary>
    ''' Edits the first selected row in the detail dialog and writes the values back only on OK. The
    ''' DataRow is edited directly, so the bound grid shows the change, and the current row is
    ''' selected again afterwards. Layout is suspended meanwhile.
    ''' </summary>
    Private Sub f_Action_Modifier_Jour_Liste()

        Dim v_frm As New frm_DetailJourFerie(Me._oBag, Me._oPlanning)
        Me.SuspendLayout()

        If Not Me.gri_Liste.SelectedRows Is Nothing AndAlso Me.gri_Liste.SelectedRows.Count > 0 Then
            If Me.gri_Liste.IsCurrentCellInEditMode Then

            End If

            v_frm.Liste_Groupe = Me._xmlClaCalendrier.get_Groupes


            Dim v_Row As DataRow = CType(Me.gri_Liste.SelectedRows(0).DataBoundItem, DataRowView).Row
            v_frm.Libelle = v_Row("Libelle")
            v_frm.Groupe = v_Row("Id_Groupe")
            v_frm.Date = v_Row("Date")
            v_frm.Checked = v_Row("Select")

            v_frm.Formulaire_Configurer(eModeSaisie.Modification, Me._oAnneeCourante)

            If v_frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                v_Row("Libelle") = v_frm.Libelle
                v_Row("Id_Groupe") = v_frm.Groupe
                v_Row("Groupe") = Me._xmlClaCalendrier.Liste_Groupes(v_frm.Groupe).StrLibelle
                v_Row("Date") = v_frm.Date
                v_Row("Select") = v_frm.Checked

            End If

            Dim indexCell As Integer

            Me.gri_Liste.RefreshEdit()

            'Focus Current Cell
            Me.gri_Liste.Focus()

            'Selectionner la nouvelle ligne
            indexCell = Me.gri_Liste.CurrentRow.Index
            Me.gri_Liste.ClearSelection()
            Me.gri_Liste.RowSelectionAdd(indexCell)

            Me.gri_Liste.Refresh()

        End If

        Me.ResumeLayout(True)

        v_frm.Dispose()
        v_frm = Nothing

    End Sub

#End Region

    ''' <summary>
    ''' Reloads the grid for the selected combo item. The calendar and table are reset first; then,
    ''' unless _blnActionEnCours is set, a customized item (value with "-") is read from SysRegistre
    ''' and any other item from its XML file. The choice is stored as pays_selectionner without the
    ''' year prefix ("2024-GB" is stored as "GB"), so it still applies after a change of year.
    ''' </summary>
    Private Sub f_Changement_Selection_Pays()

        Dim v_str As String = String.Empty
        Dim v_strFichier As String

        ' The file name is taken before the reset, from the item that is still selected.
        v_strFichier = Me.f_getNomFichierCourant()

        'RAZ 
        Me._xmlClaCalendrier = New claXMLCalendrier
        Me._dtSource.Rows.Clear()

        If Not Me.cbo_Pays.SelectedItem Is Nothing Then

            If Not Me._blnActionEnCours Then

                If CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur.ToString.Contains("-") Then

                    Me.f_Chargement_Registre_Jours(Me.cbo_Pays.SelectedItem.valeur)

                    Me._oPlanning.SysRegistre.f_Set_Valeur_Registre(eChapitreSysRegistre.JoursFeries, eSousChapitreSysRegistre_Jours_Feries.Affichage, "pays_selectionner", CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur.ToString.Replace(Me.txt_Annee.Text & "-", String.Empty), False)

                    Me.btn_Supprimer_Liste.Visible = True
                    Me.btn_Enregistrer.Visible = True

                Else
                    Me.f_Chargement_Fichier_Jours(v_strFichier)

                    Me.btn_Supprimer_Liste.Visible = False

                    Me._oPlanning.SysRegistre.f_Set_Valeur_Registre(eChapitreSysRegistre.JoursFeries, eSousChapitreSysRegistre_Jours_Feries.Affichage, "pays_selectionner", CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur, False)

                End If

            End If

            ' Default groups are ensured whether or not a list was found, so the add and edit
            ' dialogs have groups to offer.
            Me.f_Charger_Groupes()

        End If


        Me.btn_AddFichier.Visible = False
        Me.btn_ModFichier.Visible = True
        Me.btn_SupFichier.Visible = True


        Me.btn_AddGroupe.Visible = False
        Me.btn_ModGroupe.Visible = False
        Me.btn_SupGroup.Visible = False

        Me.cbo_Groupe.Visible = False

        Me.lbl_Fichier.Visible = False

    End Sub

    ''' <summary>
    ''' Deserializes into the current _xmlClaCalendrier. Empty input is ignored and leaves it
    ''' unchanged; input that fails to deserialize replaces it with an empty calendar, so a damaged
    ''' entry loads as an empty list instead of raising.
    ''' </summary>
    Private Sub XMLDeserialise(ByVal p_strSerialisation As String)

        Dim m_xmlClaString As New CalreVo.Kernel.claXmlStream

        If p_strSerialisation.Length > 0 Then

            Try

                m_xmlClaString.Deserialiser(p_strSerialisation, Me._xmlClaCalendrier)

            Catch

                Me._xmlClaCalendrier = New claXMLCalendrier

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Returns the serialized _xmlClaCalendrier, or an empty string if serialization throws; this
    ''' string is what f_Enregistre_Personnalisation stores.
    ''' </summary>
    Private Function XMLSerialise() As String

        Dim m_xmlClaString As New CalreVo.Kernel.claXmlStream
        Dim m_strSerialisation As String

        Try

            m_strSerialisation = m_xmlClaString.Serialiser(Me._xmlClaCalendrier)

        Catch

            m_strSerialisation = String.Empty

        End Try

        Return m_strSerialisation

    End Function

#End Region

#Region "Events"


    Private Sub cbo_Jours_Langues_SelectedIndexChanged(sender As Object, e As System.EventArgs)

        Me.f_Changement_Selection_Pays()

    End Sub

    ''' <summary>
    ''' Each action first takes a snapshot of the checked resources, then applies the checked grid
    ''' rows to them.
    ''' </summary>
    Private Sub btn_Ajouter_Click(sender As System.Object, e As System.EventArgs) Handles btn_Ajouter.Click

        Me.f_Enregistre_Selection()

        Me.f_Action_Ajouter_Jours()


    End Sub

    Private Sub btn_Supprimer_Click(sender As System.Object, e As System.EventArgs) Handles btn_Supprimer.Click

        Me.f_Enregistre_Selection()

        Me.f_Action_Supprimer_Jours()

    End Sub

    Private Sub btn_Tout_Supprimer_Click(sender As System.Object, e As System.EventArgs) Handles btn_Tout_Supprimer.Click

        Me.f_Enregistre_Selection()

        Me.f_Action_Tout_Supprimer_Jours()


    End Sub

    ''' <summary>
    ''' Removes the current country's XML file if it exists; a missing file is not an error.
    ''' </summary>
    Private Sub f_Suppression_Fichier_Jour()

        Dim v_strFichier As String

        v_strFichier = Me.f_getNomFichierCourant()

        If System.IO.File.Exists(v_strFichier) Then

            System.IO.File.Delete(v_strFichier)

        End If

    End Sub

    ''' <summary>
    ''' Writes the current list to the country's file. The header takes the loaded year and the
    ''' combo item, and the day list is rebuilt from _dtSource before f_Serialiser_XML runs, so the
    ''' file matches the grid.
    ''' </summary>
    Private Sub f_Creation_Fichier_Jour()

        Dim v_xmlDoc As Xml.XmlDocument
        Dim v_strFichier As String

        'Creation de la page vide 

        v_xmlDoc = Me.f_Creation_Fichier_Vide

        Me._xmlClaCalendrier.Entete.IntAnnee = Me._oAnneeCourante
        Me._xmlClaCalendrier.Entete.StrDesignation = CType(Me.cbo_Pays.SelectedItem, cboItem).Affichage
        Me._xmlClaCalendrier.Entete.StrPays = CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur

        Dim v_xmlNoeuFils As Xml.XmlNode = Me.f_Recherche_Noeud(v_xmlDoc, "Groups")

        For Each v_intGroup As Integer In Me._xmlClaCalendrier.get_Groupes.Keys

            f_Add_Group(v_xmlDoc, v_xmlNoeuFils, v_intGroup, Me._xmlClaCalendrier.get_Groupes(v_intGroup))

        Next


        v_xmlNoeuFils = Me.f_Recherche_Noeud(v_xmlDoc, "Days")

        For Each v_Row As DataRow In Me._dtSource.Rows

            f_Add_Jour(v_xmlDoc, v_xmlNoeuFils, v_Row("Id"), v_Row("Libelle"), v_Row("Date"), v_Row("Select"), v_Row("Id_Groupe"))

        Next


        'ACTUALISAION DU FICHIER XML

        Me._xmlClaCalendrier.Liste_Jours.Clear()

        Dim v_Jour As claXMLCalendrierJourFerie

        For Each v_Row As DataRow In Me._dtSource.Rows

            v_Jour = New claXMLCalendrierJourFerie


            v_Jour.Id = v_Row("id")
            v_Jour.Id_Group = v_Row("id_groupe")
            v_Jour.Checked = v_Row("select")
            v_Jour.Date = v_Row("date")
            v_Jour.Designation = v_Row("libelle")

            Me._xmlClaCalendrier.Add_Jour(v_Row("id"), v_Jour)


        Next

        v_strFichier = Me.f_getNomFichierCourant()

        'SERIALISER
        Me.f_Enregistre_Fichier(v_strFichier, Me.f_Serialiser_XML)


    End Sub

    ''' <summary>
    ''' Maps the selected item to its file path. A customized value such as "2024-GB" uses the part
    ''' after "-", and a plain value is used whole; the year comes from txt_Annee.Text. With no
    ''' selection it returns an empty string, which File.Exists reports as absent.
    ''' </summary>
    Private Function f_getNomFichierCourant() As String

        If Me.cbo_Pays.SelectedItem IsNot Nothing Then

            If CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur.ToString.Contains("-") Then

                Return Me.f_getNomFichier(CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur.ToString.Split("-"c)(1), Integer.Parse(Me.txt_Annee.Text))

            Else

                Return Me.f_getNomFichier(CStr(CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur), Integer.Parse(Me.txt_Annee.Text))

            End If

        Else

            Return String.Empty

        End If

    End Function


    ''' <summary>
    ''' Example: code GB and year 2024 give &lt;startup
    ''' folder&gt;\Xml\Holidays\2024\Holidays_GB_2024.xml.
    ''' </summary>
    Private Function f_getNomFichier(ByVal p_strCodePays As String, ByVal p_intAnnee As Integer) As String

        Dim v_strFichier As String = IO.Path.Combine(Application.StartupPath, "Xml", "Holidays", CStr(p_intAnnee), "Holidays_" & p_strCodePays & "_" & p_intAnnee & ".xml")

        Return v_strFichier

    End Function

    ''' <summary>
    ''' Replaces the file with p_sData. Any exception, such as a missing folder or denied access,
    ''' makes it return False instead of throwing.
    ''' </summary>
    Private Function f_Enregistre_Fichier(ByVal p_strNomFichier As String, ByRef p_sData As String) As Boolean

        Dim m_StreamWriter As IO.StreamWriter

        Try

            If IO.File.Exists(p_strNomFichier) Then
                IO.File.Delete(p_strNomFichier)
            End If

            m_StreamWriter = IO.File.CreateText(p_strNomFichier)

            m_StreamWriter.Write(p_sData)
            m_StreamWriter.Flush()
            m_StreamWriter.Close()

        Catch ex As Exception

            Return False

        End Try

        Return True

    End Function

    Private Function f_Lit_Fichier(ByVal p_strNomFichier As String) As String

        Dim m_StreamReader As IO.StreamReader
        Dim m_sDonnee As String

        Try

            If IO.File.Exists(Me.f_getNomFichierCourant) Then

                Return String.Empty

            End If

            m_StreamReader = IO.File.OpenText(Me.f_getNomFichierCourant)
            m_sDonnee = m_StreamReader.ReadToEnd()

        Catch ex As Exception

            Return String.Empty

        End Try

        Return m_sDonnee

    End Function

    ''' <summary>
    ''' Returns the first child of the Holidays root named p_strNom, or Nothing when either one is
    ''' missing; only that one level is searched.
    ''' </summary>
    Private Function f_Recherche_Noeud(ByRef p_xml As Xml.XmlDocument, ByVal p_strNom As String) As Xml.XmlNode

        For Each v_xmlHoliday As Xml.XmlNode In p_xml.ChildNodes

            If v_xmlHoliday.Name = "Holidays" Then

                For Each v_xmlElement As Xml.XmlNode In v_xmlHoliday.ChildNodes

                    If v_xmlElement.Name = p_strNom Then

                        Return v_xmlElement

                    End If

                Next

            End If

        Next

        Return Nothing


    End Function

    ''' <summary>
    ''' Builds an empty holiday document: the XML declaration, a Holidays root, and the children
    ''' Declarations (Country, Designation and Year from the combo and the year box), Groups and
    ''' Days, in that order.
    ''' </summary>
    Private Function f_Creation_Fichier_Vide() As Xml.XmlDocument

        Dim v_xmlDoc As Xml.XmlDocument
        Dim v_xmlElmtHoliday As Xml.XmlNode
        Dim v_xmlElmtDesciption As Xml.XmlNode
        Dim v_xmlAttribute As Xml.XmlNode

        v_xmlDoc = New Xml.XmlDocument

        v_xmlDoc.AppendChild(v_xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", "yes"))

        'Noeud Original 
        v_xmlElmtHoliday = v_xmlDoc.CreateNode(Xml.XmlNodeType.Element, "Holidays", "")

        v_xmlDoc.AppendChild(v_xmlElmtHoliday)

        'Premier Grand noeud 
        v_xmlElmtDesciption = v_xmlDoc.CreateNode(Xml.XmlNodeType.Element, "Declarations", "")
        v_xmlElmtHoliday.AppendChild(v_xmlElmtDesciption)
        v_xmlAttribute = v_xmlDoc.CreateNode(Xml.XmlNodeType.Attribute, "Country", "")
        v_xmlAttribute.InnerText = CType(Me.cbo_Pays.SelectedItem, cboItem).Valeur
        v_xmlElmtDesciption.Attributes.Append(v_xmlAttribute)
        v_xmlAttribute = v_xmlDoc.CreateNode(Xml.XmlNodeType.Attribute, "Designation", "")
        v_xmlAttribute.InnerText = CType(Me.cbo_Pays.SelectedItem, cboItem).Affichage
        v_xmlElmtDesciption.Attributes.Append(v_xmlAttribute)
        v_xmlAttribute = v_xmlDoc.CreateNode(Xml.XmlNodeType.Attribute, "Year", "")
        v_xmlAttribute.InnerText = Me.txt_Annee.Text
        v_xmlElmtDesciption.Attributes.Append(v_xmlAttribute)

        ' AppendChild moves a node that is already in the tree, so this second append still leaves
        ' a single Declarations element.
        v_xmlElmtHoliday.AppendChild(v_xmlElmtDesciption)

        'Premier Grand noeud 
        v_xmlElmtDesciption = v_xmlDoc.CreateNode(Xml.XmlNodeType.Element, "Groups", "")

        v_xmlElmtHoliday.AppendChild(v_xmlElmtDesciption)

        'Second Grand NŒud 
        v_xmlElmtDesciption = v_xmlDoc.CreateNode(Xml.XmlNodeType.Element, "Days", "")

        v_xmlElmtHoliday.AppendChild(v_xmlElmtDesciption)

        Return v_xmlDoc

    End Function

    ''' <summary>
    ''' Writes a built-in French list for p_intAnnee. Fixed dates use New DateTime; movable ones are
    ''' offsets from the Easter Sunday returned by f_Calcul_Paques, 39 and 50 days later. Every day
    ''' is checked and placed in group 0.
    ''' </summary>
    Private Sub f_Creation_FichierJour_Francais(ByVal p_intAnnee As Integer)

        Dim v_xmlDoc As Xml.XmlDocument
        Dim v_xmlElmtHoliday As Xml.XmlNode
        Dim v_xmlElmtDesciption As Xml.XmlNode
        Dim v_xmlAttribute As Xml.XmlNode
        Dim v_datePacques As DateTime

        v_datePacques = Me.f_Calcul_Paques(p_intAnnee)

        v_xmlDoc = New Xml.XmlDocument

        v_xmlDoc.AppendChild(v_xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", "yes"))

        'Noeud Original 
        v_xmlElmtHoliday = v_xmlDoc.CreateNode(Xml.XmlNodeType.Element, "Holidays", "")

        v_xmlDoc.AppendChild(v_xmlElmtHoliday)

        'Premier Grand noeud 
        v_xmlElmtDesciption = v_xmlDoc.CreateNode(Xml.XmlNodeType.Element, "Declarations", "")
        v_xmlElmtHoliday.AppendChild(v_xmlElmtDesciption)
        v_xmlAttribute = v_xmlDoc.CreateNode(Xml.XmlNodeType.Attribute, "Country", "")
        v_xmlAttribute.InnerText = "France"
        v_xmlElmtDesciption.Attributes.Append(v_xmlAttribute)
        v_xmlAttribute = v_xmlDoc.CreateNode(Xml.XmlNodeType.Attribute, "Designation", "")
        v_xmlAttribute.InnerText = "Jours fériés français"
        v_xmlElmtDesciption.Attributes.Append(v_xmlAttribute)
        v_xmlAttribute = v_xmlDoc.CreateNode(Xml.XmlNodeType.Attribute, "Year", "")
        v_xmlAttribute.InnerText = p_intAnnee
        v_xmlElmtDesciption.Attributes.Append(v_xmlAttribute)

        'Premier Grand noeud 
        v_xmlElmtDesciption = v_xmlDoc.CreateNode(Xml.XmlNodeType.Element, "Groups", "")

        v_xmlElmtHoliday.AppendChild(v_xmlElmtDesciption)


        'Second Grand NŒud 
        v_xmlElmtDesciption = v_xmlDoc.CreateNode(Xml.XmlNodeType.Element, "Days", "")

        v_xmlElmtHoliday.AppendChild(v_xmlElmtDesciption)

        'AJOUTER LES NOEUDS 
        f_Add_Jour(v_xmlDoc, v_xmlElmtDesciption, "1", "Le Jour de l'an", New DateTime(p_intAnnee, 1, 1), True, 0)
        f_Add_Jour(v_xmlDoc, v_xmlElmtDesciption, "2", "Le lundi de Pâques", v_datePacques, True, 0)
        f_Add_Jour(v_xmlDoc, v_xmlElmtDesciption, "3", "La fête du Travail", New DateTime(p_intAnnee, 5, 1), True, 0)
        f_Add_Jour(v_xmlDoc, v_xmlElmtDesciption, "4", "Fête de la Victoire 1945", New DateTime(p_intAnnee, 5, 8), True, 0)
        f_Add_Jour(v_xmlDoc, v_xmlElmtDesciption, "5", "L'Ascension", v_datePacques.AddDays(39), True, 0)
        f_Add_Jour(v_xmlDoc, v_xmlElmtDesciption, "6", "Le lundi de Pentecôte", v_datePacques.AddDays(50), True, 0)
        f_Add_Jour(v_xmlDoc, v_xmlElmtDesciption, "7", "La fête nationale", New DateTime(p_intAnnee, 7, 14), True, 0)
        f_Add_Jour(v_xmlDoc, v_xmlElmtDesciption, "8", "L'Assomption", New DateTime(p_intAnnee, 8, 15), True, 0)
        f_Add_Jour(v_xmlDoc, v_xmlElmtDesciption, "9", "La Toussaint", New DateTime(p_intAnnee, 11, 1), True, 0)
        f_Add_Jour(v_xmlDoc, v_xmlElmtDesciption, "10", "L'Armistice 1918", New DateTime(p_intAnnee, 11, 11), True, 0)
        f_Add_Jour(v_xmlDoc, v_xmlElmtDesciption, "11", "Noël", New DateTime(p_intAnnee, 12, 25), True, 0)

        ' CreateDirectory does nothing when the year folder already exists, and otherwise creates
        ' it, so Save does not fail for a missing folder.
        IO.Directory.CreateDirectory(Application.StartupPath & "\Xml\Holidays\" & p_intAnnee)

        v_xmlDoc.Save(Application.StartupPath & "\Xml\Holidays\" & p_intAnnee & "\Holidays_" & "French.xml")

    End Sub

    Private Sub cbo_Jours_Langues_RightButtonClick(sender As System.Object, e As System.EventArgs)

        Me.f_Action_Modifier_Fichier()

    End Sub

    ''' <summary>
    ''' Enters edit mode; changes are made in _dtSource and reach SysRegistre only through Save.
    ''' </summary>
    Private Sub tsb_Personaliser_Click(sender As System.Object, e As System.EventArgs) Handles tsb_Personaliser.Click

        Me._blnEnModification = True
        Me.Formulaire_Agencer()

    End Sub

    Private Sub tsb_Supprimer_Click(sender As System.Object, e As System.EventArgs) Handles tsb_Supprimer.Click

        Me.f_Action_Supprimer_Jour_Liste()

    End Sub

    Private Sub btn_Annuler_Click(sender As System.Object, e As System.EventArgs) Handles btn_Annuler.Click

        Me.f_Action_Annuler()

    End Sub

    ''' <summary>
    ''' Discards edits by reloading the list of the selected country, then leaves edit
    ''' mode.
    ''' </summary>
    Private Sub f_Action_Annuler()

        Me.SuspendLayout()

        Me._dtSource.Rows.Clear()

        Me.f_Changement_Selection_Pays()

        Me._blnEnModification = False

        Me.Formulaire_Agencer()


        Me.ResumeLayout(True)

    End Sub

    ''' <summary>
    ''' Stores the customization, leaves edit mode and rebuilds the country list so the item now
    ''' carries its year-prefixed key. The saved index still points to the same country, which is
    ''' then reloaded from SysRegistre.
    ''' </summary>
    Private Sub btn_Enregistrer_Click(sender As System.Object, e As System.EventArgs) Handles btn_Enregistrer.Click

        Me.f_Enregistre_Personnalisation()

        Me._blnEnModification = False

        Me.Formulaire_Agencer()

        Dim index As Integer = Me.cbo_Pays.SelectedIndex

        Me.f_Charger_Pays()

        Me.cbo_Pays.SelectedIndex = index

        Me.f_Changement_Selection_Pays()

    End Sub

    Private Sub tsb_Ajouter_Click(sender As System.Object, e As System.EventArgs) Handles tsb_Ajouter.Click

        Me.f_Action_Ajouter_Jour_Liste()

    End Sub

    Private Sub tsb_Modifier_Click(sender As System.Object, e As System.EventArgs) Handles tsb_Modifier.Click

        Me.f_Action_Modifier_Jour_Liste()

    End Sub

    Private Sub btn_Supprimer_Liste_Click(sender As System.Object, e As System.EventArgs) Handles btn_Supprimer_Liste.Click

        Me.f_Action_Supprimer_Personnalisation()

    End Sub

    ''' <summary>
    ''' Pending edits are dropped by reloading the selected list before the form closes.
    ''' </summary>
    Private Sub btn_Fermer_Click(sender As System.Object, e As System.EventArgs) Handles btn_Fermer.Click

        Me.f_Action_Annuler()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Colours each row by its group id, read from cell 4 (Id_Groupe): 0 pale yellow, 1 the light
    ''' blue of the section titles, 2 white. Other ids and DBNull keep the default style, and header
    ''' positions (index below 0) are skipped.
    ''' </summary>
    Private Sub gri_Liste_CellFormating(ByRef sender As Object, ByRef e As VSDataGridViewCellFormatEventArg) Handles gri_Liste.CellFormating

        If e.RowIndex < 0 Then

        ElseIf Not IsDBNull(Me.gri_Liste.Rows(e.RowIndex).Cells(4).Value) Then
            'Jours sélectionnés 

            Select Case Integer.Parse(Me.gri_Liste.Rows(e.RowIndex).Cells(4).Value)

                Case 0 : e.CellStyle.BackColor = Color.FromArgb(255, 255, 186)

                Case 1 : e.CellStyle.BackColor = Color.FromArgb(214, 228, 244)

                Case 2 : e.CellStyle.BackColor = Color.White

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the menu each time it opens. The selected rows are scanned first: an unchecked row
    ''' offers Cocher and a checked row offers Décocher, so a mixed selection offers both. Edit
    ''' items appear only in edit mode over a data row, and Modifier is enabled only when exactly
    ''' one row is selected.
    ''' </summary>
    Private Sub gri_Liste_ContextMenuShow(ByVal sender As Object, ByVal e As VSDataGridViewContextMenuEventArg) Handles gri_Liste.ContextMenuShow

        Dim v_Selectione As Boolean = False
        Dim v_Deselectione As Boolean = False

        Dim v_Item As ToolStripMenuItem

        e.ContextMenu.Items.Clear()

        If Not Me.gri_Liste.CurrentSelectionRows Is Nothing Then

            '<Select in first>
            For Each v_IndexLigne As Integer In Me.gri_Liste.CurrentSelectionRows.Values

                If Me.gri_Liste.Rows(v_IndexLigne).Cells(1).Value Then

                    v_Deselectione = True

                Else

                    v_Selectione = True

                End If

            Next

            '</Select in first>

        End If

        'GESTION DES MODIFICATIONS 
        If e.RowIndex >= 0 And Me._blnEnModification Then

            e.ContextMenu.Items.Add(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0606", "Nouveau"), My.Resources.Images.calendrier_creer16, AddressOf f_Action_Ajouter_Jour_Liste)

            v_Item = e.ContextMenu.Items.Add(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1401", "Modifier"), My.Resources.Images.calendrier_modifier16, AddressOf f_Action_Modifier_Jour_Liste)

            If Not Me.gri_Liste.CurrentSelectionRows Is Nothing AndAlso Me.gri_Liste.CurrentSelectionRows.Count = 1 Then

                v_Item.Enabled = True

            Else

                v_Item.Enabled = False

            End If

            e.ContextMenu.Items.Add(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1169", "Supprimer"), My.Resources.Images.calendrier_supprimer16, AddressOf f_Action_Supprimer_Jour_Liste)

            If v_Selectione OrElse v_Deselectione Then e.ContextMenu.Items.Add("-")

        End If

        If v_Selectione Then e.ContextMenu.Items.Add(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3203", "Cocher"), Nothing, AddressOf f_Cocher)

        If v_Deselectione Then e.ContextMenu.Items.Add(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3204", "Décocher"), Nothing, AddressOf f_DeCocher)

        e.ContextMenu.Items.Add("-")

        e.ContextMenu.Items.Add(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3205", "Tout sélectionner"), Nothing, AddressOf f_Tout_Selectionner)


    End Sub

    ''' <summary>
    ''' Ticks the Select cell of every selected row.
    ''' </summary>
    Private Sub f_Cocher(ByVal sender As Object, ByVal e As EventArgs)

        If Me.gri_Liste.CurrentSelectionRows Is Nothing Then Exit Sub

        For Each v_IndexLigne As Integer In Me.gri_Liste.CurrentSelectionRows.Values

            Me.gri_Liste.Rows(v_IndexLigne).Cells(1).Value = True

        Next

    End Sub

    Private Sub f_DeCocher(ByVal sender As Object, ByVal e As EventArgs)

        If Me.gri_Liste.CurrentSelectionRows Is Nothing Then Exit Sub

        For Each v_IndexLigne As Integer In Me.gri_Liste.CurrentSelectionRows.Values

            Me.gri_Liste.Rows(v_IndexLigne).Cells(1).Value = False

        Next

    End Sub

    Private Sub f_Tout_Selectionner(ByVal sender As Object, ByVal e As EventArgs)

        Me.gri_Liste.SelectAllRows()

    End Sub

    ''' <summary>
    ''' Outside edit mode a double-click toggles the row's Select cell instead of opening the
    ''' editor.
    ''' </summary>
    Private Sub gri_Liste_DoubleClick(sender As Object, e As VSCellPositionEventArgs) Handles gri_Liste.DoubleClick

        If Me._blnEnModification Then

            Me.f_Action_Modifier_Jour_Liste()

        Else

            Me.gri_Liste.Rows(e.Row).Cells(1).Value = Not Me.gri_Liste.Rows(e.Row).Cells(1).Value

        End If

    End Sub

    ''' <summary>
    ''' Loads a chosen XML file into the grid through f_Chargement_Fichier_Jours, replacing the rows
    ''' shown; nothing is stored until the user saves.
    ''' </summary>
    Private Sub tsb_Import_Xml_Click(sender As System.Object, e As System.EventArgs) Handles tsb_Import_Xml.Click

        Dim v_dlg As FileDialog = New OpenFileDialog

        v_dlg.Filter = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3239", "Fichiers XML (*.xml) | *.XML")

        If v_dlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            Me.f_Chargement_Fichier_Jours(v_dlg.InitialDirectory & v_dlg.FileName)

            MessageBox.Show(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3153", "Traitement terminé"), "DirectPlanning 2")

        End If

    End Sub

    ''' <summary>
    ''' Every selection change reloads the list; f_Changement_Selection_Pays itself skips loading
    ''' while _blnActionEnCours is set.
    ''' </summary>
    Private Sub cbo_Pays_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbo_Pays.SelectedIndexChanged

        Me.f_Changement_Selection_Pays()

    End Sub

    ''' <summary>
    ''' Modifier edits a single row, so it is disabled when more than one row is selected.
    ''' </summary>
    Private Sub gri_Liste_SelectionChanged(sender As Object, e As System.EventArgs) Handles gri_Liste.SelectionChanged

        Dim v_Select As eDataGridViewTypeSelection = Me.gri_Liste.CurrentSelectionType

        If v_Select = eDataGridViewTypeSelection.Row Then

            If Me.gri_Liste.CurrentSelectionRows.Count > 1 Then

                Me.tsb_Modifier.Enabled = False

            Else

                Me.tsb_Modifier.Enabled = True

            End If

        End If

    End Sub

#Region "Touches Clavier"

    'Suppression 
    Private Sub gri_Liste_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles gri_Liste.KeyDown

        '<Selectionner tout>
        If e.KeyCode = Keys.A And e.Control Then

            ' Ctrl+A selects every row.
            Me.gri_Liste.SelectAllRows()

            e.Handled = True

        End If

        ' Delete goes through f_Action_Supprimer_Jour_Liste, which does nothing outside edit mode.
        If e.KeyCode = Keys.Delete Then

            Me.f_Action_Supprimer_Jour_Liste()

            e.Handled = True

        End If

    End Sub

    ''' <summary>
    ''' Escape sets a Cancel result and hides the form; it is neither closed nor disposed here.
    ''' </summary>
    Private Sub frmCalendrierJoursFeries_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then

            Me.DialogResult = Windows.Forms.DialogResult.Cancel

            Me.Hide()

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Exports the grid: it is first copied into _xmlClaCalendrier, then serialized and written to
    ''' the chosen path, and the message shown depends on the result of f_Enregistre_Fichier.
    ''' </summary>
    Private Sub tsb_Export_XML_Click(sender As System.Object, e As System.EventArgs) Handles tsb_Export_XML.Click

        Dim v_dlg As FileDialog = New SaveFileDialog

        v_dlg.DefaultExt = ".XML"
        v_dlg.AddExtension = True
        v_dlg.Filter = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3239", "Fichiers XML (*.xml) | *.XML")

        If v_dlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            Me.f_Enregistre_Donnee_XML()

            If Me.f_Enregistre_Fichier(v_dlg.InitialDirectory & v_dlg.FileName, Me.f_Serialiser_XML) Then

                MessageBox.Show(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3153", "Traitement terminé"), "DirectPlanning 2")

            Else

                MessageBox.Show("L'export du fichier a échoué.", "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

        End If

    End Sub

#End Region
End Class
