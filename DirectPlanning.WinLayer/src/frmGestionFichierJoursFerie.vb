' A Windows form that edits one holiday file: an XML document whose Holidays root holds a
' Declarations element (Country, Designation and Year attributes) and a Days element, each child
' of which carries a Designation and a Date. The constructor localises the labels, fills the
' country list and builds the DataTable bound to the grid. Formulaire_Configurer must be called
' next: it loads an existing file in modification mode, or otherwise starts from an empty
' skeleton, and copies the document into the table. Saving rebuilds the Days element from the
' table rows, updates the Declarations attributes, writes the file and closes with OK, while
' Cancel closes without writing.
Imports System.IO
Imports System.Xml

Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports CalreVo.Data

Imports NETRONIC.XGantt

Imports DirectPlanning.AppLayer
Imports DirectPlanning.SysLayer
Imports DirectPlanning.AppLayer.VersionVSO3

Public Class frmGestionFichierJoursFerie

    Private _obag As claBag
    Private _oPlanning As ClaAppPlanning
    ' The window icon is made once and shared by every instance, so opening the form again
    ' creates no new icon handle.
    Private Shared _oIconeCalendrier As System.Drawing.Icon
    ''' <summary>
    ''' The document being edited. Formulaire_Configurer sets it, f_Chargement_Fichier and
    ''' f_Recherche_Noeud read it, and f_Action_Enregistrer rewrites and saves it.
    ''' </summary>
    Private _xmlDoc As XmlDocument
    ''' <summary>
    ''' Path of the loaded file. It stays Nothing when the form starts from an empty document, and
    ''' save then builds a path from the year and country.
    ''' </summary>
    Private _strFichier As String
    Private _eModeSaisie As eModeSaisie
    ''' <summary>
    ''' Table bound to the grid. Its rows are the only source of the days written back on save.
    ''' </summary>
    Private _dtSource As DataTable
    Dim _claFerie As claAppGestionFeriesAnneePays

    ''' <summary>
    ''' InitializeComponent must run first because localisation and initialisation touch the
    ''' controls. Formulaire_Initialiser creates _dtSource, which Formulaire_Configurer later clears
    ''' and fills.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As ClaAppPlanning)
        InitializeComponent()
        _obag = p_oBag
        _oPlanning = p_oPlanning
        _claFerie = New claAppGestionFeriesAnneePays(_obag, _oPlanning)
        Me.Formulaire_Localiser()
        Me.Formulaire_Initialiser()
    End Sub

    ''' <summary>
    ''' In Modif mode, an empty or missing path makes the method return at once, so _xmlDoc stays
    ''' Nothing and neither the grid nor the icon is set. Every other mode starts from the skeleton
    ''' built by f_Creation_Xml_Vide.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_ModeSaisie As eModeSaisie, ByVal p_Fichier As String)
        If p_ModeSaisie = eModeSaisie.Modif Then
            If p_Fichier.Trim.Length > 0 Then
                If Not (System.IO.File.Exists(p_Fichier)) Then
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
            ' The reader is closed in Finally so the file is released even when Load throws; the
            ' exception itself still propagates to the caller.
            Dim xmlRead As XmlReader = New XmlTextReader(p_Fichier)
            _xmlDoc = New XmlDocument()
            Try
                _xmlDoc.Load(xmlRead)
            Finally
                xmlRead.Close()
            End Try
            xmlRead = Nothing
            _strFichier = p_Fichier
        Else
            _xmlDoc = f_Creation_Xml_Vide()
        End If

        _eModeSaisie = p_ModeSaisie
        ' The grid is loaded only after _xmlDoc is set, because f_Chargement_Fichier returns early
        ' when the document is Nothing.
        Call f_Charger_Grille()

        If _oIconeCalendrier Is Nothing Then _oIconeCalendrier = Icon.FromHandle(My.Resources.Images.cal_calendrier16.GetHicon)
        Me.Icon = _oIconeCalendrier
        Me.Formulaire_Agencer()
    End Sub

#Region "Gestion du formulaire"

    ''' <summary>
    ''' Localisation du formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Localiser()
        btn_Annuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
        btn_Ok.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1081", "Enregistrer")
        Me.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#3018", "Gestion des jours fériés")

        txt_Annee.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#0807", "Année")
        cbo_Pays.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#3123", "Pays")
        txt_Designation.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#0273", "Désignation")

        ts_btn_Import.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#3124", "Import")
        ts_btn_Export.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#3125", "Export")
    End Sub

    Private Sub Formulaire_Agencer()

    End Sub

    Private Sub f_Charger_Pays()
        cbo_Pays.DisplayMember = "Affichage"
        cbo_Pays.ValueMember = "Valeur"

        Dim itm As cboItem
        ' Only the display text is localised. The value (for example "French") is fixed, and it is
        ' what gets written into the Country attribute and the file name, and what loading matches
        ' against.
        itm = New cboItem(_obag.Local.GetText(My.Resources.ID_RES, "_#3031", "France"), "French")
        cbo_Pays.Items.Add(itm)
        itm = New cboItem(_obag.Local.GetText(My.Resources.ID_RES, "_#3032", "Angleterre"), "England")
        cbo_Pays.Items.Add(itm)
        itm = New cboItem(_obag.Local.GetText(My.Resources.ID_RES, "_#3033", "Allemagne"), "Deutchland")
        cbo_Pays.Items.Add(itm)
        itm = New cboItem(_obag.Local.GetText(My.Resources.ID_RES, "_#3034", "Etats Unis"), "United_States")
        cbo_Pays.Items.Add(itm)
        itm = New cboItem(_obag.Local.GetText(My.Resources.ID_RES, "_#3035", "Italie"), "Italia")
        cbo_Pays.Items.Add(itm)
        itm = New cboItem(_obag.Local.GetText(My.Resources.ID_RES, "_#3036", "Espagne"), "Spain")
        cbo_Pays.Items.Add(itm)

        ' SelectedValue needs a DataSource, so the default country is selected by its index.
        For ia As Integer = 0 To cbo_Pays.Items.Count - 1
            If CType(cbo_Pays.Items(ia), cboItem).Valeur = "French" Then cbo_Pays.SelectedIndex = ia
        Next

    End Sub

    Private Sub f_Configurer_Grille()
        ' The columns are declared as Id, Date and Libelle, but other methods use "id", "date" and
        ' "libelle". DataTable column lookup ignores case when names are unique, so both spellings
        ' reach the same column.
        _dtSource = New DataTable("Jours")
        _dtSource.Columns.Add("Id", GetType(Integer))
        _dtSource.Columns.Add("Date", GetType(DateTime))
        _dtSource.Columns.Add("Libelle", GetType(String))

        gri_Liste.Datasource = _dtSource
        gri_Liste.DataMember = "Jours"
        gri_Liste.RowHeadersVisible = False
        gri_Liste.ReadOnly = False

        Dim col As CalreVo.Controls.VSDataGridViewColumn
        ' The Id column is hidden from the user. Its values come from element names on load, or
        ' from f_Action_Ajouter when a row is added.
        col = gri_Liste.AddColumn(_obag.Local.GetText(My.Resources.ID_RES, "_#3038", "Id"), "Id", CalreVo.Controls.eTextBoxColumnType.Numeric, 60, False, Nothing)
        col.Selectable = False
        col.Visible = False
        col.ReadOnly = False
        gri_Liste.AddColumn(_obag.Local.GetText(My.Resources.ID_RES, "_#0932", "Date"), "Date", CalreVo.Controls.eTextBoxColumnType.Date, CalreVo.Controls.eDataGridViewTypeSaisie.Standard, 110, False, Nothing, 0)

        col = gri_Liste.AddColumn(_obag.Local.GetText(My.Resources.ID_RES, "_#3040", "Libelle"), "Libelle", CalreVo.Controls.eTextBoxColumnType.Cell, CalreVo.Controls.eDataGridViewTypeSaisie.Standard, 150, False, Nothing, 0)
        col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        col.ReadOnly = False

        gri_Liste.AllowGridManageCopyPasteCut = True

        gri_Liste.AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray

    End Sub

    Private Sub Formulaire_Initialiser()
        Call f_Charger_Pays()
        Call f_Configurer_Grille()
    End Sub

    Private Sub btn_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ok.Click
        Call f_Action_Enregistrer()
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Call f_Action_Annuler()
    End Sub

#End Region

#Region "Enregistrer fichier"

    ''' <summary>
    ''' New files go to StartupPath\Xml\Holidays\&lt;year box text&gt;\Holidays_&lt;country
    ''' value&gt;.xml, so choosing Spain gives a file named Holidays_Spain.xml. A loaded file is
    ''' saved back to its own path.
    ''' </summary>
    Private Sub f_Action_Enregistrer()
        Dim bNouveauFichier As Boolean
        Dim strFichier As String

        If _strFichier Is Nothing OrElse _strFichier.Trim.Length = 0 Then
            ' Building the path requires a selected country, since the selected item is cast to
            ' cboItem and its Valeur is read.
            strFichier = System.Windows.Forms.Application.StartupPath & "\Xml\Holidays\" & txt_Annee.BoxText & "\Holidays_" & CType(cbo_Pays.SelectedItem, cboItem).Valeur & ".xml"
            bNouveauFichier = True
        Else
            strFichier = _strFichier
            bNouveauFichier = False
        End If

        Dim xmlNodeElemDecl As XmlNode
        xmlNodeElemDecl = f_Recherche_Noeud("Declarations")

        ' If no Declarations element sits under a top-level Holidays element, the save stops here
        ' and the form stays open.
        If xmlNodeElemDecl Is Nothing Then
            Exit Sub
        End If

        Dim xmlAttribute As XmlAttribute

        For Each xmlAttribute In xmlNodeElemDecl.Attributes
            ' Country and Year are written only for new files, so a loaded file keeps its own
            ' country and year even if the form fields change. Designation is always overwritten.
            If bNouveauFichier = True Then
                If xmlAttribute.Name = "Country" Then
                    xmlAttribute.InnerText = CStr(CType(cbo_Pays.SelectedItem, cboItem).Valeur)
                End If
                If xmlAttribute.Name = "Year" Then
                    xmlAttribute.InnerText = txt_Annee.BoxText
                End If
            End If
            If xmlAttribute.Name = "Designation" Then
                xmlAttribute.InnerText = txt_Designation.BoxText
            End If
        Next

        ' The Days element is expected to sit beside Declarations; f_Creation_Xml_Vide always
        ' creates both.
        xmlNodeElemDecl = f_Recherche_Noeud("Days")
        Dim i As Integer


        ' suppression enfant
        For i = xmlNodeElemDecl.ChildNodes.Count - 1 To 0 Step -1
            xmlNodeElemDecl.RemoveChild(xmlNodeElemDecl.ChildNodes.Item(i))
        Next

        Dim dr As System.Data.DataRow
        Dim s As String

        ' AcceptChanges is never called, so every row is still in the Added state. Delete
        ' therefore removes a row from Rows outright, and this loop never meets a deleted row.
        For Each dr In _dtSource.Rows

            ' XML element names cannot start with a digit, so id 3 is written as element "x_3".
            ' Loading strips "x_" to get "3" back.
            s = CStr(dr("id"))
            If Not (s.StartsWith("x_")) Then
                s = "x_" & s
            End If
            ' A Libelle cell left as DBNull becomes an empty string through Convert.ToString.
            Call f_Add_Jour(_xmlDoc, xmlNodeElemDecl, s, Convert.ToString(dr("Libelle")), CDate(dr("date")))
        Next

        ' Creates the year folder for a new path; an existing folder is left as it is.
        Directory.CreateDirectory(Path.GetDirectoryName(strFichier))
        _xmlDoc.Save(strFichier)

        ' The dialog returns OK only after the file has been written.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub f_Action_Annuler()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

#Region "Gestion XML"

    ''' <summary>
    ''' Builds the skeleton used for a new file. Country and Designation are empty and Year is the
    ''' current year. Because the empty country matches no list item when loaded, the combo keeps
    ''' the "French" default.
    ''' </summary>
    Private Function f_Creation_Xml_Vide() As XmlDocument

        Dim xmlNodeRoot As XmlNode
        Dim xmlElementRoot As XmlNode
        Dim xmlElementDeclarations As XmlNode
        Dim xmlAttribute As XmlNode

        Dim xmlDoc As New XmlDocument

        xmlDoc = New XmlDocument()
        xmlNodeRoot = xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", "yes")
        xmlDoc.AppendChild(xmlNodeRoot)

        xmlElementRoot = xmlDoc.CreateNode(XmlNodeType.Element, "Holidays", "")
        xmlDoc.AppendChild(xmlElementRoot)

        xmlElementDeclarations = xmlDoc.CreateNode(XmlNodeType.Element, "Declarations", "")
        xmlElementRoot.AppendChild(xmlElementDeclarations)

        xmlAttribute = xmlDoc.CreateNode(XmlNodeType.Attribute, "Country", "")
        xmlAttribute.InnerText = ""

        xmlElementDeclarations.Attributes.Append(CType(xmlAttribute, XmlAttribute))

        xmlAttribute = xmlDoc.CreateNode(XmlNodeType.Attribute, "Designation", "")
        xmlAttribute.InnerText = ""

        xmlElementDeclarations.Attributes.Append(CType(xmlAttribute, XmlAttribute))

        xmlAttribute = xmlDoc.CreateNode(XmlNodeType.Attribute, "Year", "")
        xmlAttribute.InnerText = CStr(DateAndTime.Now.Year)

        xmlElementDeclarations.Attributes.Append(CType(xmlAttribute, XmlAttribute))

        xmlElementDeclarations = xmlDoc.CreateNode(XmlNodeType.Element, "Days", "")
        xmlElementRoot.AppendChild(xmlElementDeclarations)

        Return xmlDoc
    End Function

    ''' <summary>
    ''' Appends to p_xmlElement an element named p_Name with Designation and Date attributes. The
    ''' date text is read back with DateTime.Parse on load.
    ''' </summary>
    Private Sub f_Add_Jour(ByRef p_xml As XmlDocument, ByRef p_xmlElement As XmlNode, ByVal p_Name As String, ByVal p_Libelle As String, ByVal p_Date As DateTime)
        Dim xmlNodeElement As XmlNode
        xmlNodeElement = p_xml.CreateNode(XmlNodeType.Element, p_Name, "")

        Dim xmlAttribute As XmlNode
        Dim xmlAttribute1 As XmlNode

        xmlAttribute = p_xml.CreateNode(XmlNodeType.Attribute, "Designation", "")
        xmlAttribute.InnerText = p_Libelle

        xmlAttribute1 = p_xml.CreateNode(XmlNodeType.Attribute, "Date", "")
        xmlAttribute1.InnerText = DateTimeTools.DateTimeToISO(p_Date)

        xmlNodeElement.Attributes.Append(CType(xmlAttribute, XmlAttribute))
        xmlNodeElement.Attributes.Append(CType(xmlAttribute1, XmlAttribute))
        p_xmlElement.AppendChild(xmlNodeElement)

    End Sub

    ''' <summary>
    ''' i is always 0, so the result is always "User_Day_1".
    ''' </summary>
    Private Function f_getCodeJour() As String
        Dim strCodeJour As String = String.Empty
        Dim i As Integer = 0

        strCodeJour = "User_Day_" & CStr(i + 1)

        Return strCodeJour
    End Function

    ''' <summary>
    ''' Searches only the direct children of a top-level Holidays element and returns the first one
    ''' whose name matches. It returns Nothing when the root or the child is absent.
    ''' </summary>
    Private Function f_Recherche_Noeud(ByVal p_Name As String) As XmlNode
        Dim xmlNode As XmlNode

        Dim xmlNodeHold As XmlNode

        For Each xmlNodeHold In _xmlDoc.ChildNodes
            If xmlNodeHold.Name = "Holidays" Then
                For Each xmlNode In xmlNodeHold.ChildNodes
                    If xmlNode.Name = p_Name Then
                        Return xmlNode
                    End If
                Next
            End If
        Next

        Return Nothing
    End Function

#End Region

#Region "Chargement grille"

    ''' <summary>
    ''' The table is cleared first so that configuring the form again does not duplicate rows.
    ''' </summary>
    Private Sub f_Charger_Grille()
        _dtSource.Rows.Clear()

        f_Chargement_Fichier()

    End Sub

    ''' <summary>
    ''' Copies the Declarations attributes into the country, year and designation fields, and each
    ''' Days child into a table row.
    ''' </summary>
    Private Sub f_Chargement_Fichier()
        Dim strPays As String = String.Empty
        Dim intAnnee As Integer
        Dim bErreur As Boolean
        Dim strDesignation As String = String.Empty

        intAnnee = 0
        bErreur = False

        If _xmlDoc Is Nothing Then
            Exit Sub
        End If

        If _xmlDoc.ChildNodes.Count = 0 Then
            Exit Sub
        End If

        Dim xmlNodeHold As XmlNode
        Dim xmlNodeDeclarations As XmlNode
        Dim xmlAttribute As XmlAttribute
        Dim drNew As DataRow

        For Each xmlNodeHold In _xmlDoc.ChildNodes
            If xmlNodeHold.Name = "Holidays" Then
                For Each xmlNodeDeclarations In xmlNodeHold.ChildNodes
                    If xmlNodeDeclarations.Name = "Declarations" Then
                        For Each xmlAttribute In xmlNodeDeclarations.Attributes
                            If xmlAttribute.Name = "Country" Then
                                strPays = xmlAttribute.InnerText
                            End If
                            If xmlAttribute.Name = "Designation" Then
                                strDesignation = xmlAttribute.InnerText
                            End If
                            If xmlAttribute.Name = "Year" Then
                                ' A non-numeric Year sets bErreur, which stops reading the
                                ' attributes and then skips the remaining children of Holidays. If
                                ' Days follows Declarations, no days are loaded, and the year box
                                ' shows 0 because TryParse resets intAnnee on failure.
                                If Not Int32.TryParse(xmlAttribute.InnerText, intAnnee) Then
                                    bErreur = True
                                    Exit For
                                End If
                            End If
                            If bErreur Then
                                Exit For
                            End If
                        Next
                    ElseIf xmlNodeDeclarations.Name = "Days" Then
                        ' oJour is typed Object, so Name and Attributes are resolved late, at run
                        ' time. Replace removes every "x_" in the name, not only the prefix.
                        For Each oJour As Object In xmlNodeDeclarations.ChildNodes
                            drNew = _dtSource.NewRow

                            drNew("id") = oJour.Name.ToString.Replace("x_", "")
                            For Each xmlAttributeJour As XmlAttribute In oJour.Attributes
                                If xmlAttributeJour.Name = "Designation" Then
                                    drNew("libelle") = xmlAttributeJour.InnerText
                                End If
                                If xmlAttributeJour.Name = "Date" Then
                                    drNew("date") = DateTime.Parse(xmlAttributeJour.InnerText)
                                End If
                            Next

                            _dtSource.Rows.Add(drNew)
                        Next

                    End If
                    If bErreur Then
                        Exit For
                    End If
                Next
            End If
        Next

        txt_Annee.Text = CStr(intAnnee)
        txt_Designation.BoxText = strDesignation
        ' If no item matches the stored country, the selection made by f_Charger_Pays is kept.
        For ia As Integer = 0 To cbo_Pays.Items.Count - 1
            If CType(cbo_Pays.Items(ia), cboItem).Valeur = strPays Then
                cbo_Pays.SelectedIndex = ia
                Exit For
            End If
        Next

    End Sub

#End Region

#Region "Gestion grille"

    Private Sub f_Supprime_Jour(ByRef sender As Object, ByRef e As EventArgs)

    End Sub

    Private Sub f_Ajoute_Controle_Jour()

    End Sub

    Private Sub tlb_Ajouter_Click(sender As System.Object, e As System.EventArgs) Handles tlb_Ajouter.Click
        f_Action_Ajouter()
    End Sub

    Private Sub tlb_Supprimer_Click(sender As System.Object, e As System.EventArgs) Handles tlb_Supprimer.Click
        f_Action_Supprimer()
    End Sub

    ''' <summary>
    ''' The new id is one more than the largest current id: ids 1, 2 and 5 give 6. On an empty table
    ''' MAX returns DBNull, so the first id is 1. The date defaults to now and the label is left
    ''' empty.
    ''' </summary>
    Private Sub f_Action_Ajouter()
        Dim dr As DataRow
        dr = _dtSource.NewRow

        Dim ocol As Object
        Dim icmp As Integer

        ocol = _dtSource.Compute("MAX(id)", "")
        If IsDBNull(ocol) Then
            icmp = 1
        Else
            icmp = CInt(ocol) + 1
        End If

        dr.Item("id") = icmp
        dr.Item("date") = DateAndTime.Now
        _dtSource.Rows.Add(dr)
    End Sub

    ''' <summary>
    ''' The grid row index is used as the table row index, which holds while the grid shows the rows
    ''' in table order.
    ''' </summary>
    Private Sub f_Action_Supprimer()
        If gri_Liste.CurrentCell Is Nothing Then
            Exit Sub
        End If

        Dim oCode As Object
        oCode = _dtSource.Rows(gri_Liste.CurrentCell.RowIndex).Item("id")

        ' The row is still in the Added state, so Delete removes it from the table at once.
        _dtSource.Rows(gri_Liste.CurrentCell.RowIndex).Delete()

    End Sub

    ''' <summary>
    ''' The default menu items are replaced. Both entries call the same actions as the toolbar
    ''' buttons, and the delete entry appears only when something is selected.
    ''' </summary>
    Private Sub gri_Liste_ContextMenuShow(sender As System.Object, e As CalreVo.Controls.VSDataGridViewContextMenuEventArg) Handles gri_Liste.ContextMenuShow
        e.ContextMenu.Items.Clear()

        e.ContextMenu.Items.Add(_obag.Local.GetText(My.Resources.ID_RES, "_#3127", "Ajouter un jour férié"), My.Resources.Images.fichier_nouveau16, AddressOf f_Action_Ajouter)

        If gri_Liste.CurrentSelectionType <> eDataGridViewTypeSelection.NoSelection Then
            e.ContextMenu.Items.Add(_obag.Local.GetText(My.Resources.ID_RES, "_#3128", "Supprimer un jour férié"), My.Resources.Images.fichier_nouveau16, AddressOf f_Action_Supprimer)
        End If
    End Sub

#End Region

#Region "Gestion Import/export"

    Private Sub ts_btn_Export_XML_Click(sender As System.Object, e As System.EventArgs) Handles ts_btn_Export_XML.Click

    End Sub

    Private Sub ts_btn_Menu_Export_CSV_Click(sender As System.Object, e As System.EventArgs) Handles ts_btn_Menu_Export_CSV.Click

    End Sub

    Private Sub ts_btn_Export_ICAL_Click(sender As System.Object, e As System.EventArgs) Handles ts_btn_Export_ICAL.Click

    End Sub

    Private Sub ts_btn_Menu_Import_XML_Click(sender As System.Object, e As System.EventArgs) Handles ts_btn_Menu_Import_XML.Click

    End Sub

    Private Sub ts_btn_Menu_Import_CSV_Click(sender As System.Object, e As System.EventArgs) Handles ts_btn_Menu_Import_CSV.Click

    End Sub

    Private Sub ts_btn_Menu_Import_ICAL_Click(sender As System.Object, e As System.EventArgs) Handles ts_btn_Menu_Import_ICAL.Click

    End Sub

#End Region


End Class
