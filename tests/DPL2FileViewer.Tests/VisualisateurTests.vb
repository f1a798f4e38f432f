Imports System.IO
Imports System.Reflection
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.SysRegistre

''' <summary>
''' Jobs du visualisateur (frm_Visualisator) sur un .dpl2 écrit par le code d'export du programme
''' à partir d'un planning créé par Nouveau et Creation_Enregistrements_Base : V1 choisir le
''' fichier, V2 charger et parcourir ses tables, V3 enregistrer une copie corrigée. Les boîtes de
''' dialogue de fichier et de message sont répondues par un minuteur, comme le ferait
''' l'utilisateur.
''' </summary>
Public Class VisualisateurTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder and file.
    ''' </summary>
    Private _strDossier As String = Path.Combine(Path.GetTempPath(), "viewer-" & Guid.NewGuid.ToString("N"))
    Private _strFichier As String
    ''' <summary>
    ''' The texts of the message boxes closed by f_Repondre are kept here, so tests can assert which
    ''' messages appeared.
    ''' </summary>
    Private _colMessages As New List(Of String)

    ''' <summary>
    ''' The fixture is a new industry planning with its base records, the title "Atelier" and tasks
    ''' 1 to 3. Later tests rely on that title and on exactly three tasks.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(_strDossier)
        Dim l_oBag As New claBag(Path.Combine(_strDossier, "reglages.xml"))
        Dim l_oPlanning As New ClaAppPlanning(l_oBag)
        l_oPlanning.Nouveau(eTypePlanning.Industrie)
        l_oPlanning.Creation_Enregistrements_Base()
        l_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.Titre, "Atelier")
        For l_intId As Integer = 1 To 3
            Dim l_oTache As dsTache.TACHERow = l_oPlanning.dsTache.TACHE.NewTACHERow
            l_oTache.ID_TACHE = l_intId
            l_oTache.LIB_TACHE = "Tâche " & l_intId
            l_oPlanning.dsTache.TACHE.AddTACHERow(l_oTache)
        Next
        _strFichier = Path.Combine(_strDossier, "atelier.dpl2")
        ' Export comme le fait la sauvegarde de secours du programme
        File.Move(l_oPlanning.Enregistrer_BackupErreur(), _strFichier)
    End Sub

    ''' <summary>
    ''' Every form the test left open is closed first; then the folder is deleted with its contents.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each l_oForm As Form In Application.OpenForms.Cast(Of Form).ToList
            l_oForm.Close()
        Next
        Directory.Delete(_strDossier, True)
    End Sub

#Region "Outils"

    ''' <summary>
    ''' A property is looked up first, public or not; otherwise a non-public field is used. Designer
    ''' controls and private members such as _oBag are read this way. If neither exists, GetField
    ''' returns Nothing and the call throws.
    ''' </summary>
    Private Shared Function f_Membre(Of T)(ByVal p_oForm As Object, ByVal p_strNom As String) As T
        Dim l_oPropriete As PropertyInfo = p_oForm.GetType.GetProperty(p_strNom, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If l_oPropriete IsNot Nothing Then Return CType(l_oPropriete.GetValue(p_oForm, Nothing), T)
        Return CType(p_oForm.GetType.GetField(p_strNom, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(p_oForm), T)
    End Function

    Private Shared Sub f_Cliquer(ByVal p_oForm As Object, ByVal p_strGestionnaire As String)
        ' A private handler is invoked as a click would call it: the form as sender and empty
        ' event args.
        p_oForm.GetType.GetMethod(p_strGestionnaire, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p_oForm, New Object() {p_oForm, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Répond à la prochaine boîte de dialogue de fichier avec p_strFichier, et ferme les boîtes
    ''' de message en notant leur texte, le temps de l'action p_oAction.
    ''' </summary>
    Private Sub f_Repondre(ByVal p_strFichier As String, ByVal p_oAction As Action)
        ' A Windows Forms Timer ticks through the message loop, and a modal dialog pumps its own
        ' loop. That lets the dialog be answered from the same thread that opened it.
        Dim l_oMinuteur As New Timer
        l_oMinuteur.Interval = 200
        AddHandler l_oMinuteur.Tick, Sub()
                                         For Each l_oForm As Form In Application.OpenForms.Cast(Of Form).ToList
                                             ' The system message box and file dialog are
                                             ' recognised by their form type names.
                                             If l_oForm.GetType.Name = "MessageBoxForm" Then
                                                 _colMessages.Add(String.Join(" ", l_oForm.Controls.Cast(Of Control).Select(Function(c) c.Text)) & " " & l_oForm.Text)
                                                 l_oForm.Close()
                                             ElseIf l_oForm.GetType.Name = "DialogForm" AndAlso p_strFichier IsNot Nothing Then
                                                 ' The first combo box that is not a drop-down list
                                                 ' takes the file name; the accept button then
                                                 ' confirms it.
                                                 l_oForm.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = p_strFichier
                                                 ' The file is cleared, so a second dialog opened
                                                 ' during the same action is not answered with the
                                                 ' same path.
                                                 p_strFichier = Nothing
                                                 l_oForm.AcceptButton.PerformClick()
                                             End If
                                         Next
                                     End Sub
        l_oMinuteur.Start()
        Try
            p_oAction()
        Finally
            ' Stopping in Finally keeps a failing action from leaving the timer running, where it
            ' would close dialogs later in the run.
            l_oMinuteur.Stop()
        End Try
    End Sub

    Private Function f_Visualisateur() As DPL2_File_Viewer.frm_Visualisator
        Dim l_oForm As New DPL2_File_Viewer.frm_Visualisator
        l_oForm.WindowState = FormWindowState.Normal
        l_oForm.Show()
        ' DoEvents lets the form finish showing before its controls are read through reflection.
        Application.DoEvents()
        Return l_oForm
    End Function

    ' V1 : le fichier choisi par la boîte de dialogue
    Private Sub f_Choisir(ByVal p_oForm As DPL2_File_Viewer.frm_Visualisator, ByVal p_strFichier As String)
        ' The handler of the text box's right button opens the file dialog.
        f_Repondre(p_strFichier, Sub() f_Cliquer(p_oForm, "txt_Fichier_RightButtonClick"))
    End Sub

#End Region

    <Fact>
    Public Sub V1_le_fichier_choisi_est_controle_et_rend_le_chargement_possible()
        Dim l_oForm As DPL2_File_Viewer.frm_Visualisator = f_Visualisateur()
        Dim l_strAutre As String = Path.Combine(_strDossier, "notes.txt")
        File.WriteAllText(l_strAutre, "notes")

        ' A plain text file is refused: the load button stays disabled and a message containing
        ' "Erreur de fichier" is shown.
        f_Choisir(l_oForm, l_strAutre)
        Assert.False(f_Membre(Of Button)(l_oForm, "btn_Charger").Enabled)
        Assert.Contains(_colMessages, Function(m) m.Contains("Erreur de fichier"))

        f_Choisir(l_oForm, _strFichier)
        Assert.True(f_Membre(Of Button)(l_oForm, "btn_Charger").Enabled)
        Assert.Equal(_strFichier, f_Membre(Of CalreVo.Controls.VSTextBox)(l_oForm, "txt_Fichier").BoxText)
        ' The folder of the accepted file is stored in the user settings as the last search
        ' folder.
        Assert.Equal(_strDossier, f_Membre(Of claBag)(l_oForm, "_oBag").UserGlobalSettings.Get_Valeur(eUserGlobalSettings.Derniere_Recherche_Fichier_Planning))
    End Sub

    <Fact>
    Public Sub V2_chaque_table_du_fichier_a_son_onglet_et_le_choix_d_une_table_montre_son_nombre_de_lignes()
        Dim l_oForm As DPL2_File_Viewer.frm_Visualisator = f_Visualisateur()
        f_Choisir(l_oForm, _strFichier)
        f_Cliquer(l_oForm, "btn_Charger_Click")

        Dim l_colTables As New HashSet(Of String)
        ' The expected tab names are every table of every typed DataSet exposed by ClaAppPlanning.
        ' The HashSet drops names repeated across datasets, and both sides are sorted so tab order
        ' does not matter.
        For Each l_oPropriete As PropertyInfo In GetType(ClaAppPlanning).GetProperties
            If l_oPropriete.PropertyType.BaseType IsNot GetType(DataSet) Then Continue For
            For Each l_oTable As DataTable In CType(Activator.CreateInstance(l_oPropriete.PropertyType), DataSet).Tables
                l_colTables.Add(l_oTable.TableName)
            Next
        Next
        Dim l_oOnglets As TabControl = f_Membre(Of TabControl)(l_oForm, "ctlTabControl")
        Assert.Equal(l_colTables.OrderBy(Function(x) x), l_oOnglets.TabPages.Cast(Of TabPage).Select(Function(p) p.Name).OrderBy(Function(x) x))

        ' Choix de la table TACHE dans la liste : son onglet et ses 3 lignes
        f_Membre(Of CalreVo.Controls.VSComboBox)(l_oForm, "cbo_Table").SelectedKey = "TACHE"
        ' DoEvents lets the selection handlers run before the selected tab is checked.
        Application.DoEvents()
        Assert.Same(l_oOnglets.TabPages("TACHE"), l_oOnglets.SelectedTab)
        Dim l_oGrille As DataGridView = CType(l_oOnglets.TabPages("TACHE").Controls("dv_TACHE"), DataGridView)
        ' The new-row placeholder is excluded; the 3 rows are the tasks added in the constructor.
        Assert.Equal(3, l_oGrille.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
        ' The label is compared with RowCount rather than 3, so it holds whether or not the grid
        ' shows a new-row placeholder.
        Assert.Equal("Nombre d'enregistrements : " & l_oGrille.RowCount.ToString, f_Membre(Of Label)(l_oForm, "lbl_Informations").Text)
    End Sub

    <Fact>
    Public Sub V3_la_copie_corrigee_garde_la_modification_faite_dans_la_grille()
        Dim l_oForm As DPL2_File_Viewer.frm_Visualisator = f_Visualisateur()
        f_Choisir(l_oForm, _strFichier)
        f_Cliquer(l_oForm, "btn_Charger_Click")
        Dim l_oOnglets As TabControl = f_Membre(Of TabControl)(l_oForm, "ctlTabControl")
        l_oOnglets.SelectedTab = l_oOnglets.TabPages("TACHE")
        Application.DoEvents()
        Dim l_oGrille As DataGridView = CType(l_oOnglets.TabPages("TACHE").Controls("dv_TACHE"), DataGridView)
        ' The row is found by its label instead of its index, since the grid's row order is not
        ' asserted.
        Dim l_oLigne As DataGridViewRow = l_oGrille.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("LIB_TACHE").Value) = "Tâche 2")
        l_oLigne.Cells("LIB_TACHE").Value = "Tâche 2 corrigée"
        ' EndEdit commits the cell edit to the bound row before saving.
        l_oGrille.EndEdit()

        Dim l_strCopie As String = Path.Combine(_strDossier, "atelier_corrigé.dpl2")
        f_Repondre(l_strCopie, Sub() f_Cliquer(l_oForm, "btn_Enregistrer_Click"))

        ' The copy is reopened through a new planning, so the checks read the saved file rather
        ' than the form's memory.
        Dim l_oPlanning As New ClaAppPlanning(New claBag(Path.Combine(_strDossier, "reglages.xml")))
        Dim l_oInfo As New claFileInfo
        l_oInfo.FilePath = l_strCopie
        l_oInfo.Est_Fichier = True
        Assert.True(l_oPlanning.Ouvrir(l_oInfo))
        Assert.Equal("2", l_oPlanning.FichierExport.Type_Fichier)
        Assert.Equal("Atelier", l_oPlanning.FichierExport.Titre_Document)
        Assert.Equal("Tâche 2 corrigée", l_oPlanning.dsTache.TACHE.FindByID_TACHE(2).LIB_TACHE)
        Assert.Equal(3, l_oPlanning.dsTache.TACHE.Rows.Count)
    End Sub

    <Fact>
    Public Sub V1_la_boite_de_dialogue_annulee_ne_rend_pas_le_chargement_possible()
        Dim l_oForm As DPL2_File_Viewer.frm_Visualisator = f_Visualisateur()

        ' L'utilisateur ferme la boîte de dialogue sans choisir de fichier
        Dim l_oMinuteur As New Timer
        ' The dialog is closed without accepting, as a cancel would leave it.
        l_oMinuteur.Interval = 200
        AddHandler l_oMinuteur.Tick, Sub()
                                         For Each l_oDialogue As Form In Application.OpenForms.Cast(Of Form).ToList
                                             If l_oDialogue.GetType.Name = "DialogForm" Then l_oDialogue.Close()
                                         Next
                                     End Sub
        l_oMinuteur.Start()
        Try
            f_Cliquer(l_oForm, "txt_Fichier_RightButtonClick")
        Finally
            l_oMinuteur.Stop()
        End Try

        Assert.False(f_Membre(Of Button)(l_oForm, "btn_Charger").Enabled)
    End Sub

    <Fact>
    Public Sub V3_le_fichier_recharge_apres_l_enregistrement_de_la_copie_est_le_fichier_charge()
        Dim l_oForm As DPL2_File_Viewer.frm_Visualisator = f_Visualisateur()
        f_Choisir(l_oForm, _strFichier)
        f_Cliquer(l_oForm, "btn_Charger_Click")
        f_Repondre(Path.Combine(_strDossier, "atelier_corrigé.dpl2"), Sub() f_Cliquer(l_oForm, "btn_Enregistrer_Click"))

        ' Charger de nouveau : le fichier affiché revient avec ses 3 tâches
        f_Repondre(Nothing, Sub() f_Cliquer(l_oForm, "btn_Charger_Click"))
        Dim l_oOnglets As TabControl = f_Membre(Of TabControl)(l_oForm, "ctlTabControl")
        Assert.NotNull(l_oOnglets.TabPages("TACHE"))
        ' The planning held by the form still has three tasks, and saving stays possible after the
        ' reload.
        Assert.Equal(3, f_Membre(Of ClaAppPlanning)(l_oForm, "_oPlanning").dsTache.TACHE.Rows.Count)
        Assert.True(f_Membre(Of Button)(l_oForm, "btn_Enregistrer").Enabled)
    End Sub

End Class
