' Shows where a day type or week type is used, as a tree of week types and calendar years, and
' lets the user open the selected entry. After construction, Formulaire_Configurer must be called.
' It records the entry mode, sets the localized captions and loads the item read-only to fill the
' title and heading. It then builds the tree. Each tree node carries an stTag value in its Tag;
' the find-or-create helpers reuse nodes by comparing these tags, and the selection, double-click
' and button handlers read blnFeuille and blnType from them to choose which detail form to open,
' in the mode stored at configuration.
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports DirectPlanning.AppLayer

Public Class frmCasEmploiCalendrier

#Region "Declaration des Variables  *********************************************************"
    Private _oBag As claBag
    Private _oPlanning As ClaAppPlanning
    Private _TypeEmploi As eTypeEmploi
    Private _strCodeEmploi As String
    ''' <summary>
    ''' Set by Formulaire_Configurer; it chooses the button caption and the mode handed to the
    ''' detail forms.
    ''' </summary>
    Private _ModeSaisie As eModeSaisie

    ''' <summary>
    ''' Value kept in each node's Tag. strCode is a calendar or week type code, or "-1" for the
    ''' day-type heading node. intAnnee, shtMois and shtJour place a year node. blnFeuille marks
    ''' nodes that can be opened, and blnType tells a week type leaf (True) from a calendar year
    ''' leaf (False). Being a structure, a CType from Tag yields a copy, so changing it does not
    ''' alter the node.
    ''' </summary>
    Private Structure stTag
        Public strCode As String
        Public intAnnee As Integer
        Public shtMois As Short
        Public shtJour As Short
        Public blnType As Boolean
        Public blnFeuille As Boolean
    End Structure
#End Region
#Region "Constructeur   *********************************************************************"
    ''' <summary>
    ''' Keeps the shared bag and planning for every management class and detail form this form
    ''' creates; Formulaire_Initialiser must follow InitializeComponent because it uses the
    ''' controls.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As ClaAppPlanning)
        MyBase.New()
        _oBag = p_oBag
        _oPlanning = p_oPlanning

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Initialiser()
    End Sub
#End Region

#Region "Méthodes   *************************************************************************"

#Region "Configuration"
    ''' <summary>
    ''' Must run before the form is shown. The mode is stored first because Formulaire_Localiser
    ''' picks the button caption from it. If the item cannot be loaded, Formulaire_Charger closes
    ''' the form and no tree is built.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_Mode As eModeSaisie, ByVal p_Type As eTypeEmploi, ByVal p_Code As String)
        _ModeSaisie = p_Mode
        '
        Formulaire_Localiser()
        Formulaire_Agencer()
        Formulaire_Charger(p_Type, p_Code)
        '
        _TypeEmploi = p_Type
        _strCodeEmploi = p_Code
    End Sub
#End Region

    ''' <summary>
    ''' Clears the heading and keeps the button disabled until a leaf node is selected.
    ''' </summary>
    Private Sub Formulaire_Initialiser()
        '
        lbl_Commentaire.Text = String.Empty
        ts_btn_Modifier.Enabled = False
        '
        TreeView_Initialiser()
    End Sub

    Private Sub Formulaire_Localiser()
        '
        If _ModeSaisie = eModeSaisie.Consulter Then
            ' The caption follows the mode because the same button opens the detail form read-only
            ' in Consulter mode.
            ts_btn_Modifier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1474", "Consulter")
        Else
            ts_btn_Modifier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1401", "Modifier")
        End If
        btn_Terminer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1058", "Terminer")
    End Sub

    Private Sub Formulaire_Agencer()
        '
    End Sub

    ''' <summary>
    ''' Loads the day or week type read-only just to read its label for the title and heading, then
    ''' releases it and fills the tree. On an unknown code it shows an error, cancels and releases
    ''' the management object, and closes the form without building the tree. Any other type gets no
    ''' heading and is ignored by the tree builder as well.
    ''' </summary>
    Private Sub Formulaire_Charger(ByVal p_Type As eTypeEmploi, ByVal p_Code As String)
        '
        Select Case p_Type
            Case eTypeEmploi.Jour_Type
                Dim oGestJour As New claAppGestionJour(_oBag, _oPlanning)
                oGestJour.Lecture_Seule = True
                If oGestJour.Charger(p_Code) Then
                    lbl_Commentaire.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1487", "Ce jour type est utilisé :")
                    ' The %1 in the caption is filled with the loaded label.
                    Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1488", "Cas d'emploi du jour type « %1 »", oGestJour.Enregistrement.LIB_JOUR_TYPE)
                Else
                    Windows.Forms.MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#1489", "Le jour type n'existe pas."), _
                    _oBag.Local.GetText(My.Resources.ID_RES, "_#1490", "Erreur de chargement"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    oGestJour.Annuler()
                    oGestJour.Decharger()
                    Me.Close()
                    Exit Sub
                End If
                oGestJour.Decharger()
            Case eTypeEmploi.Semaine_Type
                Dim oGestSemaine As New claAppGestionSemaine(_oBag, _oPlanning)
                oGestSemaine.Lecture_Seule = True
                If oGestSemaine.Charger(p_Code) Then
                    lbl_Commentaire.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1491", "Cette semaine type est utilisée :")
                    Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1492", "Cas d'emploi de la semaine type « %1 »", oGestSemaine.Enregistrement.LIB_SEMAINE_TYPE)
                Else
                    Windows.Forms.MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#1493", "La semaine type n'existe pas."), _
                    _oBag.Local.GetText(My.Resources.ID_RES, "_#1490", "Erreur de chargement"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    oGestSemaine.Annuler()
                    oGestSemaine.Decharger()
                    Me.Close()
                    Exit Sub
                End If
                oGestSemaine.Decharger()
        End Select
        '
        TreeView_Charger(p_Type, p_Code)
    End Sub

#Region "Evènements"

    Private Sub frmCasEmploiCalendrier_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is on, so the form gets Escape even while the tree has focus.
        If e.KeyValue = Keys.Escape Then Me.Close()
    End Sub

#End Region


#Region "TreeView"
    Private Sub TreeView_Initialiser()
        trv_Emploi.Nodes.Clear()
    End Sub

    Private Sub TreeView_Charger(ByVal p_Type As eTypeEmploi, ByVal p_Code As String)
        '
        Select Case p_Type
            Case eTypeEmploi.Jour_Type
                TreeView_Charger_JourType(p_Code)
            Case eTypeEmploi.Semaine_Type
                TreeView_Charger_SemaineType(p_Code)
        End Select
    End Sub

    ''' <summary>
    ''' Lists the week types that use the day type. Hebdo week types become openable leaves under a
    ''' "-1" heading node; exceptional week types, whose codes embed a calendar and a date, are
    ''' grouped under one root node per calendar with one leaf per year.
    ''' </summary>
    Private Sub TreeView_Charger_JourType(ByVal p_Code As String)
        Dim oGestJour As New claAppGestionJour(_oBag, _oPlanning)
        Dim oNoeudCalendrier, oNoeudBranche As TreeNode
        '
        oGestJour.Lecture_Seule = True
        oGestJour.Charger(p_Code)
        '
        Dim tabSemaineTypeAssocies As dsCalendrier.SEMAINE_TYPERow() = oGestJour.getListeSemaineEmploi
        Dim strTagPere As stTag = Nothing
        '
        Dim rowParent As TreeNode = trv_Emploi.Nodes.Add("-1", _oBag.Local.GetText(My.Resources.ID_RES, "_#1494", "Dans la semaine type :"))
        strTagPere.strCode = "-1"
        strTagPere.blnFeuille = False
        '
        rowParent.Tag = strTagPere
        rowParent.Expand()
        '
        For Each rowSemaine As dsCalendrier.SEMAINE_TYPERow In tabSemaineTypeAssocies
            Select Case rowSemaine.CATEGORIE_SEMAINE_TYPE
                Case eSemaineType.Hebdo
                    'Directement associée
                    oNoeudBranche = rowParent.Nodes.Add(rowSemaine.COD_SEMAINE_TYPE, rowSemaine.LIB_SEMAINE_TYPE)
                    '
                    Dim strTag As stTag = Nothing
                    strTag.blnType = True
                    strTag.strCode = rowSemaine.COD_SEMAINE_TYPE
                    strTag.blnFeuille = True
                    '
                    oNoeudBranche.Tag = strTag
                Case eSemaineType.Exceptionnelle
                    'Associée par un calendrier'

                    '1) Recherche ou création du noeud CALENDRIER
                    oNoeudCalendrier = f_RechercheNoeudCalendrier(rowSemaine.COD_SEMAINE_TYPE)
                    '
                    '2) Recherche ou création du noeud ANNEE
                    If IsNothing(f_RechercheNoeudAnnee(oNoeudCalendrier, rowSemaine.COD_SEMAINE_TYPE)) Then Exit Sub
            End Select
        Next
        '
        oGestJour.Decharger()
    End Sub


    ''' <summary>
    ''' Shows the calendars and years that use the week type, in two passes: calendar years that
    ''' reference it, then calendar weeks whose FLAG_SEMAINE_TYPE_HEBDO_ACTIVE is set, placed by the
    ''' year of DATE_DEBUT_SEMAINE. Both passes share the find-or-create helpers, so a calendar and
    ''' year found in both give a single node.
    ''' </summary>
    Private Sub TreeView_Charger_SemaineType(ByVal p_Code As String)
        Dim oGestSemaine As New claAppGestionSemaine(_oBag, _oPlanning)
        Dim oNoeudCalendrier As TreeNode
        '
        oGestSemaine.Lecture_Seule = True
        oGestSemaine.Charger(p_Code)
        '
        Dim tabPointeurs() As DataRow = oGestSemaine.getListeCalendrierAnneeEmploi
        Dim rowCalendrierAnnee As dsCalendrier.CALENDRIER_ANNEERow
        '
        For Each rowCalendrierAnnee In tabPointeurs
            '1) Recherche ou création du noeud CALENDRIER
            oNoeudCalendrier = f_RechercheNoeudCalendrierSemaine(rowCalendrierAnnee.COD_CALENDRIER)
            '
            '2) Recherche ou création du noeud ANNEE
            If IsNothing(f_RechercheNoeudAnnee(oNoeudCalendrier, rowCalendrierAnnee.ANNEE)) Then Exit Sub
        Next
        '
        tabPointeurs = oGestSemaine.getListeCalendrierEmploi
        Dim rowCalendrierSemaine As dsCalendrier.CALENDRIER_SEMAINERow
        '
        For Each rowCalendrierSemaine In tabPointeurs
            'Traitement des exceptions et des héritées'
            If rowCalendrierSemaine.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE Then
                '1) Recherche ou création du noeud CALENDRIER
                oNoeudCalendrier = f_RechercheNoeudCalendrierSemaine(rowCalendrierSemaine.COD_CALENDRIER)
                '
                '2) Recherche ou création du noeud ANNEE
                If IsNothing(f_RechercheNoeudAnnee(oNoeudCalendrier, rowCalendrierSemaine.DATE_DEBUT_SEMAINE.Year)) Then Exit Sub

            End If
        Next
        oGestSemaine.Decharger()
    End Sub


#Region "Evènements"

    ''' <summary>
    ''' Enables the button only for leaf nodes; a node without a tag leaves the button as it was.
    ''' </summary>
    Private Sub trv_Emploi_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trv_Emploi.AfterSelect
        '
        Dim strTag As stTag = Nothing
        If Not e.Node.Tag Is Nothing Then
            strTag = CType(e.Node.Tag, stTag)
            If strTag.blnFeuille Then
                ts_btn_Modifier.Enabled = True
            Else
                ts_btn_Modifier.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only leaves open: week type leaves go to the week type form, year leaves to the calendar
    ''' form.
    ''' </summary>
    Private Sub trv_Emploi_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trv_Emploi.DoubleClick
        '
        Dim strTag As stTag = Nothing
        If Not trv_Emploi.SelectedNode Is Nothing AndAlso Not trv_Emploi.SelectedNode.Tag Is Nothing Then
            strTag = CType(trv_Emploi.SelectedNode.Tag, stTag)
            If strTag.blnFeuille Then
                If strTag.blnType Then
                    f_Action_Affiche_Semaine_Type(strTag.strCode, trv_Emploi.SelectedNode)
                Else
                    f_Action_Affiche_Calendrier(strTag, trv_Emploi.SelectedNode)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' No leaf check here, since the button is enabled only while a leaf is selected, as set in
    ''' AfterSelect.
    ''' </summary>
    Private Sub ts_btn_Modifier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ts_btn_Modifier.Click
        '
        f_Action_Modifier(trv_Emploi.SelectedNode)
    End Sub

    Private Sub btn_Terminer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Terminer.Click
        '
        Me.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Finds or adds the root node for the calendar named in an exceptional week type code. For
    ''' CA5-2021-07-12-ST, group 1 gives CA5, which is loaded for its label and compared with each
    ''' root node's strCode. Declared without a return type, it returns an Object holding a TreeNode
    ''' or Nothing.
    ''' </summary>
    Private Function f_RechercheNoeudCalendrier(ByVal p_Code As String)
        '
        Dim oRegex As New Regex("^(CA[0-9]*)\-([0-9]{4})\-([0-9]{2})\-([0-9]{2})\-ST$")
        Dim oGestCalendrier As New claAppGestionCalendrier(_oBag, _oPlanning)
        Dim oNoeud As TreeNode = Nothing
        Dim oMatch As Match = oRegex.Match(p_Code)
        '
        If oMatch.Success Then
            If oGestCalendrier.Charger(oMatch.Groups(1).Value) Then
                '
                For Each oNoeudFille As TreeNode In trv_Emploi.Nodes
                    Dim strTag As stTag = Nothing
                    strTag = CType(oNoeudFille.Tag, stTag)
                    ' The loop does not stop at a match, so if several roots match, the last one
                    ' is kept.
                    If strTag.strCode = oMatch.Groups(1).Value Then
                        oNoeud = oNoeudFille
                    End If
                Next oNoeudFille
                '
                If oNoeud Is Nothing Then
                    ' Added without a key; later lookups go by the tag's strCode.
                    oNoeud = trv_Emploi.Nodes.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#1495", _
                        "Dans le calendrier de « %1 » :", oGestCalendrier.Libelle))
                    '
                    Dim strTag As stTag = Nothing
                    strTag.strCode = oMatch.Groups(1).Value
                    strTag.blnFeuille = False
                    oNoeud.Tag = strTag
                    '
                    oNoeud.Expand()
                End If
                '
            End If
            '
        End If
        Return oNoeud
    End Function
    ''' <summary>
    ''' Same find-or-create as f_RechercheNoeudCalendrier, but for a plain calendar code. The
    ''' calendar coded BaseCalendar is labelled with a localized name instead of its Libelle.
    ''' </summary>
    Private Function f_RechercheNoeudCalendrierSemaine(ByVal p_Code As String)
        '
        Dim oGestCalendrier As New claAppGestionCalendrier(_oBag, _oPlanning)
        Dim oNoeud As TreeNode = Nothing
        '
        If oGestCalendrier.Charger(p_Code) Then
            '
            For Each oNoeudFille As TreeNode In trv_Emploi.Nodes
                Dim strTag As stTag = Nothing
                strTag = CType(oNoeudFille.Tag, stTag)
                If strTag.strCode = p_Code Then
                    oNoeud = oNoeudFille
                End If
            Next oNoeudFille
            '
            If oNoeud Is Nothing Then
                If oGestCalendrier.CodeCalendrier = "BaseCalendar" Then
                    oNoeud = trv_Emploi.Nodes.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#1495", _
                        "Dans le calendrier de « %1 » :", _
                        _oBag.Local.GetText(My.Resources.ID_RES, "_#1486", "Echelle des temps condensée")))
                Else
                    oNoeud = trv_Emploi.Nodes.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#1495", _
                        "Dans le calendrier de « %1 » :", oGestCalendrier.Libelle))
                End If
                '
                Dim strTag As stTag = Nothing
                strTag.strCode = p_Code
                strTag.blnFeuille = False
                oNoeud.Tag = strTag
                '
                oNoeud.Expand()
            End If
            '
        End If
        Return oNoeud
    End Function

    ''' <summary>
    ''' String overload: parses calendar, year, month and day from an exceptional week type code,
    ''' reuses a child of the calendar node with the same code and year, or else adds a leaf. For
    ''' CA5-2021-07-12-ST the new tag gets CA5, 2021, 7 and 12. Returns Nothing when the code does
    ''' not match.
    ''' </summary>
    Private Function f_RechercheNoeudAnnee(ByRef p_NoeudCalendrier As TreeNode, ByVal p_Code As String)
        '
        Dim oRegex As New Regex("^(CA[0-9]*)\-([0-9]{4})\-([0-9]{2})\-([0-9]{2})\-ST$")
        Dim oNoeud As TreeNode = Nothing
        Dim oMatch As Match = oRegex.Match(p_Code)
        '
        If oMatch.Success Then
            For Each oNoeudFille As TreeNode In p_NoeudCalendrier.Nodes
                Dim strTag As stTag = Nothing
                strTag = CType(oNoeudFille.Tag, stTag)
                If strTag.strCode = oMatch.Groups(1).Value And strTag.intAnnee = Integer.Parse(oMatch.Groups(2).Value) Then
                    oNoeud = oNoeudFille
                End If
            Next oNoeudFille
            '
            If oNoeud Is Nothing Then
                ' Every year node shares the key _#0000, so nodes are told apart by their tags,
                ' not by key.
                oNoeud = p_NoeudCalendrier.Nodes.Add("_#0000", _
                    _oBag.Local.GetText(My.Resources.ID_RES, "_#1496", "Pour l'année %1", oMatch.Groups(2).Value))
                '
                Dim strTag As stTag = Nothing
                strTag.blnType = False
                strTag.strCode = oMatch.Groups(1).Value
                strTag.intAnnee = Integer.Parse(oMatch.Groups(2).Value)
                strTag.shtMois = Short.Parse(oMatch.Groups(3).Value)
                strTag.shtJour = Short.Parse(oMatch.Groups(4).Value)
                strTag.blnFeuille = True
                oNoeud.Tag = strTag

            End If
        End If
        Return oNoeud
    End Function

    ''' <summary>
    ''' Integer overload: only the year is compared, since all children of one calendar node share
    ''' its code. A new leaf takes strCode from the calendar node's tag and leaves month and day at
    ''' zero.
    ''' </summary>
    Private Function f_RechercheNoeudAnnee(ByRef p_NoeudCalendrier As TreeNode, ByVal p_Annee As Integer)
        '
        Dim oNoeud As TreeNode = Nothing
        Dim strTag As stTag = Nothing
        '
        For Each oNoeudFille As TreeNode In p_NoeudCalendrier.Nodes
            strTag = CType(oNoeudFille.Tag, stTag)
            If strTag.intAnnee = p_Annee Then
                oNoeud = oNoeudFille
            End If
        Next oNoeudFille
        '
        If oNoeud Is Nothing Then
            oNoeud = p_NoeudCalendrier.Nodes.Add("_#0000", _
                _oBag.Local.GetText(My.Resources.ID_RES, "_#1496", "Pour l'année %1", p_Annee))

            strTag = Nothing
            Dim strTagCal As stTag = CType(p_NoeudCalendrier.Tag, stTag)
            strTag.strCode = strTagCal.strCode
            strTag.intAnnee = p_Annee
            strTag.blnFeuille = True
            oNoeud.Tag = strTag
        End If
        Return oNoeud
    End Function

#End Region

    ''' <summary>
    ''' Opens the detail form matching the node's tag; a node with no tag is ignored.
    ''' </summary>
    Private Sub f_Action_Modifier(ByRef p_Node As TreeNode)
        '
        Dim Tag As stTag = Nothing
        '
        If Not p_Node.Tag Is Nothing Then
            Tag = CType(p_Node.Tag, stTag)
            If Tag.blnType Then
                f_Action_Affiche_Semaine_Type(Tag.strCode, p_Node)
            Else
                f_Action_Affiche_Calendrier(Tag, p_Node)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Consulter is passed on unchanged and every other mode opens the week type form in Modifier.
    ''' After OK, the node text takes the saved label so a rename shows in the tree.
    ''' </summary>
    Private Sub f_Action_Affiche_Semaine_Type(ByVal p_strCode As String, ByRef p_Node As TreeNode)
        '
        Dim frmType As New frmDetailSemaineTypeV2(_oBag, _oPlanning, Nothing)
        '
        Cursor = Cursors.WaitCursor
        If _ModeSaisie = eModeSaisie.Consulter Then
            frmType.Formulaire_Configurer(eModeSaisie.Consulter, p_strCode)
        Else
            frmType.Formulaire_Configurer(eModeSaisie.Modifier, p_strCode)
        End If
        Cursor = Cursors.Default
        '
        If frmType.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If frmType.ClasseGestion.Enregistrement.LIB_SEMAINE_TYPE <> p_Node.Text Then
                p_Node.Text = frmType.ClasseGestion.Enregistrement.LIB_SEMAINE_TYPE
            End If
        End If
        frmType.Dispose()
        '
    End Sub
    ''' <summary>
    ''' Opens the calendar form on 1 January of the node's year, whatever month and day the tag
    ''' holds, in Consulter or else Modifier. The tree is not refreshed afterwards.
    ''' </summary>
    Private Sub f_Action_Affiche_Calendrier(ByVal p_Tag As stTag, ByRef p_Node As TreeNode)
        '
        Dim frmCal As New frmCalendrierUnique(_oBag, _oPlanning)
        '
        Cursor = Cursors.WaitCursor
        If _ModeSaisie = eModeSaisie.Consulter Then
            frmCal.Formulaire_Configurer(eModeSaisie.Consulter, p_Tag.strCode, New Date(p_Tag.intAnnee, 1, 1))
        Else
            frmCal.Formulaire_Configurer(eModeSaisie.Modifier, p_Tag.strCode, New Date(p_Tag.intAnnee, 1, 1))
        End If
        Cursor = Cursors.Default
        '
        frmCal.ShowDialog(Me)
        frmCal.Dispose()
        frmCal = Nothing
    End Sub

#End Region

End Class
