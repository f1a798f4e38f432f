' Shows a read-only grid with one row per resource, giving its calendar code and the name of the
' week type that calendar uses in a chosen year. The constructor sets the inherited list flags and
' builds an in-memory table. It hands that table to the base list through _dsSource and
' _strMapping. Formulaire_Configurer then sets the year and fills the table. Changing the year in
' the text box or with the previous/next buttons refills the table for that year. Opening a
' calendar shows frmCalendrierUnique modally, reloads the list after a change and records the
' change in Actualise_Planning for the caller.
Imports DirectPlanning.AppLayer
Imports CalreVo.Tools
Imports CalreVo.DataGridView
Imports DirectPlanning.Enumerations

''' <summary>
''' Builds on frmAdvListeRoot by setting its protected flags in the constructor and overriding
''' Formulaire_Localiser, Formulaire_Generer_ListeChamp and Action_Modifier.
''' </summary>
Public Class frmListeCalendriers
    Inherits DirectPlanning.WinLayer.frmAdvListeRoot

    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning)
        InitializeComponent()

        ' Configuration des droits spécifiques

        _blnAfficheBoutonOrdre = False

        ' Liste sans gestion des éléments en consultation
        _blnGestionInactif = False

        ' Formulaire opéré en mode consultation
        _blnModeConsultation = True

        ' Pas de mode suppression
        _blnSuppression = False
        _blnAfficheBoutonSupprimer = False

        _blnChangementOrdre = False

        ' gestion d'un mode selection de formulaire : pas d'ouverture du formulaire modal de gestion calendriers
        _blnModeSelection = True

        _blnActualisePlanning = False
        _blnActionEnCours = False

        ' Start on the current year so the text box is never blank; Formulaire_Configurer may
        ' replace it with the year of the requested date.
        _oAnneCourante = Now.Year
        txt_Annee.Text = CStr(_oAnneCourante)

        _oBag = p_oBag
        _strMapping = "Liste_Calendrier"
        _dsCalendrierTemp = New DataSet("Calendrier")
        _dsCalendrierTemp.Tables.Add("Liste_Calendrier")
        ' The columns must exist before the first f_Remplir_Datatable call, which writes to them
        ' by name.
        Call f_Initialise_DataTable()

        ' Gestion de la couleur
        _ColumnIdx_Couleur = -1

        ' recherche taches
        _IdxColonneCode = 0
        _NomColonneCode = "COD_CALENDRIER"
        _strFiltre = String.Empty
        _strNomColonneFiltre = String.Empty
        ' ORDRE is declared as Integer in f_Initialise_DataTable, so ordering by it is numeric (2
        ' before 10) rather than textual.
        _strTri = "ORDRE"

        _dsSource = _dsCalendrierTemp

        'Affectation des couleurs de la barre d'outils
        ts_bar_Calendriers.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(244, Byte), Integer))

        Call Formulaire_Initialiser()

    End Sub

    Private _dsCalendrierTemp As DataSet
    Private _oAnneCourante As Integer
    Private _blnActualisePlanning As Boolean
    Private _blnActionEnCours As Boolean

    ' The window icon is made once and shared by every instance, so opening the form again
    ' creates no new icon handle.
    Private Shared _oIconeListe As System.Drawing.Icon

    Public ReadOnly Property Actualise_Planning() As Boolean
        Get
            Return _blnActualisePlanning
        End Get
    End Property

    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        ' A global planning labels the button with the fixed word "machine"; otherwise the
        ' resource name is read from the system registry.
        If _oPlanning.Type_Planning = eTypePlanning.e_Global Then
            ts_btn_Calendrier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0078", "Calendrier %1", New String() {"machine"}).ToUpperFirstLetter

        Else

            ts_btn_Calendrier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3241", "Calendrier '%1'", New String() {_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.e_General, eSousChapitreSysRegistre_General.e_UnMoins1_Ressource, eCleSysRegistre_Ressource.e_Nom)})
        End If

        ts_pop_Liste_Modifier.Text = Me.ts_btn_Calendrier.Text
        ts_pop_Liste_Modifier.Image = My.Resources.Images.cal_calendrier16
        ts_pop_Recherche_Taches.Visible = False
        ts_pop_sep_taches.Visible = False

        ts_btn_CalendrierEchelle.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3129", "Calendrier de l'échelle des temps condensée.", New String() {}) ' "Calendrier de l'échelle des temps condensée"

        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3130", "Liste des calendriers", New String() {})
        btn_Fermer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer", New String() {})

        lbl_Annee.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1473", "Année :", New String() {})

        If _oIconeListe Is Nothing Then _oIconeListe = System.Drawing.Icon.FromHandle(My.Resources.Images.liste_calendriers16.GetHicon)
        Me.Icon = _oIconeListe

    End Sub

    ''' <summary>
    ''' A DateTime parameter left as Nothing holds DateTime.MinValue, which the test below turns
    ''' into today; the list is filled only after the base configuration succeeds.
    ''' </summary>
    Public Overloads Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, Optional ByVal p_dteVisu As DateTime = Nothing) As Boolean

        If Not MyBase.Formulaire_Configurer(p_Mode) Then
            Return False
        End If

        btn_Selectionner.Visible = False
        ts_pop_Liste_Modifier.Text = ts_btn_Calendrier.Text
        ts_pop_Liste_Modifier.Image = My.Resources.Images.cal_calendrier16

        If p_dteVisu = Nothing Then p_dteVisu = Now
        _oAnneCourante = p_dteVisu.Year
        txt_Annee.Text = CStr(_oAnneCourante)

        Call f_Remplir_Datatable()

        Return True
    End Function

    ''' <summary>
    ''' Places the resource code, resource label, section and week type columns at positions 0 to 3.
    ''' In service mode their titles come from the registry instead of fixed texts.
    ''' </summary>
    Protected Overrides Function Formulaire_Generer_ListeChamp() As Boolean
        Dim lColonne As Colonne

        If MyBase.Formulaire_Generer_ListeChamp() Then

            lColonne = _tabListeColonnes.Find("COD_RESSOURCE")
            If _oPlanning.Mode_Service Then
                lColonne.strTitre = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.e_General, eSousChapitreSysRegistre_General.e_UnMoins1_Ressource, eCleSysRegistre_Ressource.e_Code)
            Else
                lColonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#1741", "Code machine", New String() {})
            End If
            lColonne.intWidth = 90
            lColonne.blnModifiable = False
            lColonne.blnAutoSize = False

            _IdxColonneCode = 0
            _tabListeColonnes.Set_Ordre_Colonne(lColonne, 0)
            lColonne.blnVisible = True

            lColonne = _tabListeColonnes.Find("LIB_RESSOURCE")
            If _oPlanning.Mode_Service Then
                lColonne.strTitre = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.e_General, eSousChapitreSysRegistre_General.e_UnMoins1_Ressource, eCleSysRegistre_Ressource.e_Libelle)
            Else
                lColonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#1742", "Libellé machine", New String() {})
            End If

            lColonne.intWidth = 150
            lColonne.blnModifiable = False
            lColonne.blnAutoSize = True

            _tabListeColonnes.Set_Ordre_Colonne(lColonne, 1)
            lColonne.blnVisible = True

            lColonne = _tabListeColonnes.Find("LIB_SECTION")
            lColonne.intWidth = 150
            If _oPlanning.Mode_Service Then
                lColonne.strTitre = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.e_General, eSousChapitreSysRegistre_General.e_UnMoins1_Ressource, eCleSysRegistre_Ressource.e_Groupe_ressource)
            Else
                lColonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0197", "Libellé section", New String() {})
            End If
            _tabListeColonnes.Set_Ordre_Colonne(lColonne, 2)
            lColonne.blnVisible = True
            lColonne.blnAutoSize = True
            lColonne.blnFiltreVisible = False


            lColonne = _tabListeColonnes.Find("LIB_SEMAINE")
            lColonne.intWidth = 150
            lColonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#3131", "Semaine type annuelle", New String() {})
            _tabListeColonnes.Set_Ordre_Colonne(lColonne, 3)
            lColonne.blnVisible = True
            lColonne.blnAutoSize = True
            lColonne.blnFiltreVisible = False

            _IdxColonneCode = 4

        End If

        Return True

    End Function


    ''' <summary>
    ''' Every column except ORDRE is added untyped, so those columns hold strings.
    ''' </summary>
    Private Sub f_Initialise_DataTable()
        Dim tblCalendrier As DataTable
        tblCalendrier = _dsCalendrierTemp.Tables("Liste_Calendrier")

        tblCalendrier.Columns.Add("ORDRE", GetType(Integer))
        tblCalendrier.Columns.Add("COD_RESSOURCE")
        tblCalendrier.Columns.Add("COD_CALENDRIER")
        tblCalendrier.Columns.Add("LIB_RESSOURCE")
        tblCalendrier.Columns.Add("LIB_SECTION")
        tblCalendrier.Columns.Add("LIB_SEMAINE")
    End Sub

    ''' <summary>
    ''' Rebuilds the table from scratch for _oAnneCourante. One calendar manager is reused for all
    ''' resources by loading and unloading it on each pass.
    ''' </summary>
    Private Sub f_Remplir_Datatable()
        Dim tblCalendrier As DataTable
        Dim rRessource As dsRessource0.RESSOURCERow
        Dim lRow As DataRow
        Dim i As Integer

        Dim mCal As claAppGestionCalendrier    ' classe de gestion
        tblCalendrier = _dsCalendrierTemp.Tables("Liste_Calendrier")

        ' Créer un objet temporaire pour gérer les calendriers 
        mCal = New claAppGestionCalendrier(_oBag, _oPlanning)
        mCal.Lecture_Seule = True

        tblCalendrier.Rows.Clear()

        ' An empty filter and sort return every current row of RESSOURCE, leaving out deleted
        ' rows.
        Dim ligne() As DataRow = _oPlanning.dsRessource.RESSOURCE.Select("", "", DataViewRowState.CurrentRows)
        For i = 0 To ligne.Length - 1


            rRessource = CType(ligne(i), dsRessource0.RESSOURCERow)

            lRow = tblCalendrier.NewRow

            ' If the calendar cannot be loaded, the new row is still added with all columns empty,
            ' so the grid keeps one row per resource.
            If mCal.Charger(rRessource.COD_CALENDRIER) Then

                lRow("ORDRE") = rRessource.ORDRE
                lRow("COD_RESSOURCE") = rRessource.COD_RESSOURCE
                lRow("COD_CALENDRIER") = rRessource.COD_CALENDRIER
                lRow("LIB_RESSOURCE") = rRessource.LIB_RESSOURCE
                ' The section label is read through the resource's parent row in its resource
                ' group.
                lRow("LIB_SECTION") = rRessource.GROUPE_RESSOURCERow.LIB_GROUPE_RESSOURCE

                ' When the year cannot be made current in this calendar, the week type cell is set
                ' to an empty string rather than left DBNull.
                If mCal.Annees.SetAnneeCourante(_oAnneCourante) Then
                    lRow("LIB_SEMAINE") = mCal.Annees.Enregistrement.SEMAINE_TYPERow.LIB_SEMAINE_TYPE
                Else
                    lRow("LIB_SEMAINE") = String.Empty
                End If

            End If

            tblCalendrier.Rows.Add(lRow)
            ' Unloading after each resource clears the manager before the next Charger call.
            mCal.Decharger()

        Next

        ' The status bar is refreshed after the table has been refilled.
        Call Formulaire_Raffraichir_Barre_Status()

    End Sub

    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean, ByVal p_Code As Object)

        Dim mFormulaire As frmCalendrierUnique
        Dim lCurrentRow As Integer

        ' The row index is kept so the same position can be selected again once the list is
        ' refilled.
        lCurrentRow = Ligne_Courante()

        ' Stops a second dialog from opening while one is running; the Finally block clears the
        ' flag even if an exception is thrown.
        If _blnActionEnCours Then Return
        _blnActionEnCours = True

        Try
            Me.Cursor = Cursors.WaitCursor
            mFormulaire = New frmCalendrierUnique(_oBag, _oPlanning)

            ' The dialog opens on 1 January of the displayed year, for example 2025-01-01 when the
            ' year box shows 2025.
            mFormulaire.Formulaire_Configurer(_ModeSaisie, CType(p_Code, String), New DateTime(_oAnneCourante, 01, 01))
            Me.Cursor = Cursors.Default

            mFormulaire.ShowDialog()

            ' Only a change reported by the dialog triggers a reload, after which the previous row
            ' index is selected again.
            If CBool(mFormulaire.Actualise_Planning) = True Then
                Call f_Remplir_Datatable()
                gri_Liste.Select(lCurrentRow)
            End If

            ' Accumulated over the dialogs, so Actualise_Planning reflects any edit made since the list opened.
            _blnActualisePlanning = _blnActualisePlanning OrElse CBool(mFormulaire.Actualise_Planning)
        Finally
            Me.Cursor = Cursors.Default
            If mFormulaire IsNot Nothing Then mFormulaire.Dispose()
            mFormulaire = Nothing
            _blnActionEnCours = False
        End Try

    End Sub

    Private Sub ts_btn_Calendrier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_Calendrier.Click
        ' Opens the calendar of the row selected in the grid.
        Call Action_Modifier(False, Grille_Get_Code_Courant)
    End Sub

    Private Sub ts_btn_CalendrierEchelle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_CalendrierEchelle.Click
        ' Opens the dialog on the fixed code "BaseCalendar" whatever row is selected.
        Call Action_Modifier(False, "BaseCalendar")
    End Sub


    Private Sub frmListeCalendriers_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Centres the year panel horizontally. With a form width of 801 and a panel width of 200,
        ' the result 300.5 is rounded by CType to 300 (to even).
        pan_Annee.Left = CType((Me.Width - pan_Annee.Width) / 2, Integer)
    End Sub

    ''' <summary>
    ''' Validated fires once the text box loses focus. Text that is not an integer restores the last
    ''' valid year without reloading.
    ''' </summary>
    Private Sub txt_Annee_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Annee.Validated
        Dim lAnnee As Integer
        If Not Integer.TryParse(txt_Annee.Text, lAnnee) Then
            txt_Annee.Text = CStr(_oAnneCourante)
            Return
        End If
        _oAnneCourante = lAnnee
        Call f_Remplir_Datatable()
        ' Selects the first row only when the refilled table has rows.
        If _dsSource.Tables(_strMapping).Rows.Count > 0 Then gri_Liste.Select(0)

    End Sub

    Private Sub btn_Annee_Suiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annee_Suiv.Click
        ' Steps the year shown in the box, for example from 2024 to 2025, then reloads the list
        ' for that year.
        txt_Annee.Text = CStr(Integer.Parse(txt_Annee.Text) + 1)
        _oAnneCourante = Integer.Parse(txt_Annee.Text)
        Call f_Remplir_Datatable()
        If _dsSource.Tables(_strMapping).Rows.Count > 0 Then gri_Liste.Select(0)
    End Sub

    Private Sub btn_Annee_Prec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annee_Prec.Click
        ' Same as the next-year button but one year back, for example from 2024 to 2023.
        txt_Annee.Text = CStr(Integer.Parse(txt_Annee.Text) - 1)
        _oAnneCourante = Integer.Parse(txt_Annee.Text)
        Call f_Remplir_Datatable()
        If _dsSource.Tables(_strMapping).Rows.Count > 0 Then gri_Liste.Select(0)
    End Sub

End Class
