' Opens a planning file (.dpl2 or .mdpl2) and shows each table of the planning's DataSet
' properties in its own tab with a grid; the loaded planning can then be saved under a new name. A
' file chosen from the command line or from the dialog is checked by f_Controle_Fichier, which
' stores it in _oclainfo. Action_Charger_Fichier then opens _oclainfo and builds the tabs. After
' that, the table combo switches tabs and the label shows the row count. _ChargementTerminer is
' False while a load runs, so combo selection changes made while the tabs are built do nothing.
' Saving is enabled only after a successful open.
Imports System.Data
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms.DataGridViewAutoSizeColumnsMode

Public Class frm_Visualisator
    Private _oBag As DirectPlanning.claBag
    ''' <summary>
    ''' Holds the opened planning; its DataSet properties feed the tabs, and its FileInfo and
    ''' SysRegistre feed the save.
    ''' </summary>
    Private _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning
    Private _dpFile As DirectPlanning.claFichierDP
    ''' <summary>
    ''' Set only by a successful f_Controle_Fichier and read by Action_Charger_Fichier, so a load
    ''' reopens the last accepted file.
    ''' </summary>
    Private _oclainfo As DirectPlanning.claFileInfo

    Private _strPwd As String
    Private _strUser As String
    ''' <summary>
    ''' False while a load is running, so cbo_Table_SelectedIndexChanged ignores the index changes
    ''' made while tabs are rebuilt.
    ''' </summary>
    Private _ChargementTerminer As Boolean

    ''' <summary>
    ''' One tab per distinct table name, keyed by that name, in the order the tabs were added; it is
    ''' rebuilt on each load.
    ''' </summary>
    Private _ListTabPages As Dictionary(Of String, CalreVo.Controls.VSCustomTabPage)

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        '------------------------------------------------------------------------
        ' Création de l'objet Bag qui permet d'avoir accès à un lot d'objets
        ' utiles pour le programme
        '------------------------------------------------------------------------
        _oBag = New DirectPlanning.claBag

        '-------------------------------------------------------------------
        ' Création de l'objet Planning et injection des 
        ' objets préalablement créés
        '-------------------------------------------------------------------
        _oPlanning = New DirectPlanning.AppLayer.ClaAppPlanning(_oBag)
        ' The licence is initialised before any command-line file can be opened below.
        _oBag.Licence.Initialiser()
        _ChargementTerminer = False
        _ListTabPages = New Dictionary(Of String, CalreVo.Controls.VSCustomTabPage)

        ' Chargement d'un fichier si celui-ci est passé en parametre
        For Each p_strFichier As String In My.Application.CommandLineArgs
            ' The first argument with an accepted extension (checked case-sensitively) that also
            ' passes the check is loaded, and the remaining arguments are ignored.
            If (p_strFichier.EndsWith(".dpl2") Or p_strFichier.EndsWith(".mdpl2")) AndAlso f_Controle_Fichier(p_strFichier) Then
                txt_Fichier.BoxText = p_strFichier
                Action_Charger_Fichier()
                Exit For
            End If

        Next

        _ChargementTerminer = True

    End Sub

    Private Sub txt_Fichier_RightButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Fichier.RightButtonClick
        Action_Recherche_Fichier()
    End Sub

    ''' <summary>
    ''' Reloads the file last accepted by f_Controle_Fichier, with the combo handler muted during
    ''' the load.
    ''' </summary>
    Private Sub txt_Fichier_RightButton2Click() Handles txt_Fichier.RightButton2Click
        _ChargementTerminer = False
        Action_Charger_Fichier()
        _ChargementTerminer = True
    End Sub

    Private Sub txt_Fichier_LeftButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Fichier.LeftButtonClick
        Action_Explorer_Repertoire()
    End Sub

    ''' <summary>
    ''' Only selects and checks a file, because f_Controle_Fichier already stores it and shows its
    ''' path; loading waits for btn_Charger, which is enabled here.
    ''' </summary>
    Private Sub Action_Recherche_Fichier()
        Dim openFileDialog1 As FileDialog
        Dim p_strText As String = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", "Erreur de fichier")
        Dim p_strTextErrFile As String = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", "L'extension du fichier sélectionné n'est pas conforme à celle attendue %1", "(*.dpl2), (*.mdpl2)")

        openFileDialog1 = New OpenFileDialog()

        ' Starts in the folder of the last accepted file, which f_Controle_Fichier saves, or in
        ' the user's documents folder when none is saved.
        If Not String.IsNullOrEmpty(_oBag.UserGlobalSettings.Get_Valeur(DirectPlanning.eUserGlobalSettings.Derniere_Recherche_Fichier_Planning).ToString) Then
            openFileDialog1.InitialDirectory = _oBag.UserGlobalSettings.Get_Valeur(DirectPlanning.eUserGlobalSettings.Derniere_Recherche_Fichier_Planning).ToString
        Else
            openFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If

        openFileDialog1.Filter = "Fichiers DirectPlanning 2 (*.dpl2;*.mdpl2)|*.dpl2;*.mdpl2|Fichiers DPL2 (*.dpl2)|*.dpl2|Modèles MDPL2 (*.mdpl2)|*.mdpl2"
        openFileDialog1.RestoreDirectory = True

        If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' A rejected file leaves btn_Charger in its previous state and keeps the earlier
            ' _oclainfo.
            If Not f_Controle_Fichier(openFileDialog1.FileName) Then
                MessageBox.Show(p_strTextErrFile, p_strText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        btn_Charger.Enabled = True

    End Sub

    ''' <summary>
    ''' Prepares _oclainfo for Action_Charger_Fichier and returns True when the extension is
    ''' accepted. A new claFileInfo replaces the old one only when it returns True.
    ''' The extension match is case-sensitive, so ".DPL2" is rejected. Any exception, for example
    ''' from an invalid path in FileInfo, returns False. The folder is saved so the next dialog
    ''' starts there.
    ''' </summary>
    Private Function f_Controle_Fichier(ByVal p_strFichier As String) As Boolean
        Dim l_oInfo As New DirectPlanning.claFileInfo

        Try

            Select Case IO.Path.GetExtension(p_strFichier)

                Case ".dpl2"
                    l_oInfo.FilePath() = p_strFichier
                    l_oInfo.Est_Fichier() = True
                    ' Plain files clear the credentials, while templates get fixed ones in the
                    ' next case.
                    _strUser = ""
                    _strPwd = ""

                Case ".mdpl2"
                    l_oInfo.FilePath() = p_strFichier
                    l_oInfo.Est_Fichier() = True
                    _strUser = "Admin"
                    _strPwd = "admin"
                Case Else
                    Return False

            End Select

            Dim p_fi As System.IO.FileInfo = New System.IO.FileInfo(p_strFichier)
            _oBag.UserGlobalSettings.Set_Valeur(DirectPlanning.eUserGlobalSettings.Derniere_Recherche_Fichier_Planning, p_fi.DirectoryName)
            txt_Fichier.BoxText = p_strFichier
            _oclainfo = l_oInfo

        Catch ex As Exception
            Return False
        End Try


        Return True
    End Function

    ''' <summary>
    ''' Opens _oclainfo through the planning object and builds the tabs between a suspended and
    ''' resumed layout, with a progress window shown throughout.
    ''' </summary>
    Private Sub Action_Charger_Fichier()
        Dim p_bRetour As Boolean
        Dim CodeRetour As Integer

        Me.SuspendLayout()

        ' Affiche message d'attente
        _oBag.Progression.Titre() = "Chargement"
        _oBag.Progression.ModifierProgression1(0, "Chargement en cours ...")
        _oBag.Progression.Start()

        Try
            ' Old tabs are removed before opening, so a failed open leaves the tab control empty.
            ctlTabControl.TabPages.Clear()

            p_bRetour = _oPlanning.Ouvrir(_oclainfo)

            If p_bRetour Then
                CodeRetour = _oPlanning.CodeRetourOuverture

                ' The tabs must exist before Charger_Informations_Courantes looks up the selected
                ' tab's grid.
                Charger_Onglets_DataSet()
                Charger_Informations_Courantes()

            Else
                'Assurer la fermeture du planning s'il a été ouvert
                _oPlanning.Fermer(False)
            End If

        Catch ex As CalreVo.Kernel.claException
            p_bRetour = False
            If DirectPlanning.claGlobalInfo.ModeTrace Then
                _oBag.Journal.StopChrono("frmMain  : Exit  Planning_Ouvrir")
            End If
            _oBag.Progression.Stop()
            ' Library exceptions are shown as they are; other exceptions are wrapped below so the
            ' same error window can show them, naming the file.
            CalreVo.Kernel.frmErreurSimple.afficherErreur(ex, _oBag.Local.GetText(My.Resources.ID_RES, "_#0445", "Erreur fichier %1", _oclainfo.FileName))

        Catch ex As Exception
            p_bRetour = False
            If DirectPlanning.claGlobalInfo.ModeTrace Then
                _oBag.Journal.StopChrono("frmMain  : Exit  Planning_Ouvrir")
            End If
            _oBag.Progression.Stop()
            Dim p_Execption As CalreVo.Kernel.claException = New CalreVo.Kernel.claException(ex, "")
            CalreVo.Kernel.frmErreurSimple.afficherErreur(p_Execption, _oBag.Local.GetText(My.Resources.ID_RES, "_#0445", "Erreur fichier %1", _oclainfo.FileName))

        End Try

        ' On efface le message d'attente
        _oBag.Progression.Stop()
        Me.ResumeLayout(True)

        ' Saving stays possible only when this load succeeded; a failure disables it even if an
        ' earlier file had loaded.
        btn_Enregistrer.Enabled = p_bRetour
    End Sub

    ''' <summary>
    ''' Uses reflection so every DataSet-derived property of the planning becomes tabs without
    ''' listing them by hand.
    ''' </summary>
    Private Sub Charger_Onglets_DataSet()
        Try
            ' Nettoyage du combo de sélection de la table visualisée
            cbo_Table.ClearKeys()

            _ListTabPages.Clear()

            ' Le code suivant parcours de manière séquentielle chaque propriété de 
            ' l'objet _oPlanning
            For Each p As PropertyInfo In _oPlanning.GetType().GetProperties()
                ' Matches only types whose direct base is DataSet, such as generated typed
                ' datasets. A property declared as plain DataSet has a different base type and is
                ' skipped.
                If p.PropertyType.BaseType Is GetType(DataSet) Then
                    Dim bIgnoreDataset = False
                    Dim bIsDatasetvide = False

                    ' Détection des datasets qui doivent être ignorés
                    ' Liste des attributs d'un dataset
                    For Each c As Attribute In p.GetCustomAttributes(False)

                        ' Si type NonSerializedAttribute, alors la donnée n'est pas persistée
                        If c.GetType() Is GetType(NonSerializedAttribute) Then
                            bIgnoreDataset = True
                            Exit For 'Pas la peine de poursuivre si la donnée n'est pas persistée
                        End If

                        ' Si type DatasetVideAttibut, alors tous les Pages doivent être vides
                        If c.GetType() Is GetType(DirectPlanning.DatasetVideAttibut) Then
                            bIsDatasetvide = True
                            Exit For 'Pas la peine de poursuivre si ce dataset doit être vide
                        End If
                    Next
                    If bIgnoreDataset Then
                        Continue For
                    End If

                    Dim Ds As DataSet = p.GetValue(_oPlanning, Nothing)

                    For Each dt As DataTable In Ds.Tables
                        ' A table name already shown from an earlier DataSet is skipped, so the
                        ' first DataSet to have that name owns the tab.
                        If Not _ListTabPages.ContainsKey(dt.TableName()) Then
                            Dim p_tab As CalreVo.Controls.VSCustomTabPage = New CalreVo.Controls.VSCustomTabPage
                            p_tab.Name = dt.TableName
                            p_tab.Text = dt.TableName
                            ctlTabControl.TabPages.Add(p_tab)
                            Dim datagridview1 As DataGridView = New DataGridView()
                            datagridview1.Name = "dv_" & dt.TableName
                            Dim p_objGrid As TabPage = ctlTabControl.TabPages(dt.TableName)
                            p_objGrid.Controls.Add(datagridview1)
                            ' Binding to the DataSet with a DataMember, rather than to the table
                            ' itself, lets the grid follow that member inside the set.
                            datagridview1.DataSource = Ds
                            datagridview1.DataMember = dt.TableName
                            datagridview1.Dock = DockStyle.Fill
                            datagridview1.Visible = True
                            p_tab.Visible = True
                            ' Column auto-sizing is applied once binding finishes, when the
                            ' columns and rows exist.
                            AddHandler datagridview1.DataBindingComplete, Sub(s, e) CType(s, DataGridView).AutoSizeColumnsMode = AllCells

                            _ListTabPages.Add(p_tab.Text, p_tab)
                            ' Gives the zero-based position of this tab among all the tabs added
                            ' in this load; for example, the third distinct table gets 2.
                            p_tab.OriginalIndex = _ListTabPages.Count - 1
                            cbo_Table.AddKey(p_tab.Text, p_tab.Text)
                        End If
                    Next
                    ' Runs once per DataSet, while _ChargementTerminer is False, so the change
                    ' handler does not react; the first table ends up selected.
                    cbo_Table.SelectedIndex = 0
                    _ListTabPages.Values.ElementAtOrDefault(0).Visible = True
                End If
            Next

        Catch ex As Exception
            ' Action_Charger_Fichier shows the error, naming the file.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Finds the tab whose name equals the combo's selected key, shows its grid's row count and
    ''' gives it focus. The grid is found by the "dv_" name given when it was created.
    ''' </summary>
    Private Sub Charger_Informations_Courantes()
        Dim p_objGrid As Control

        ' Recherche de l'onglet correspondant à la table sélectionnée
        For i As Integer = 0 To _ListTabPages.Values.Count - 1
            With _ListTabPages.Values.ElementAtOrDefault(i)
                If .Name() = cbo_Table.SelectedKey().ToString() Then
                    p_objGrid = .Controls("dv_" + .Name)
                    If p_objGrid IsNot Nothing Then
                        lbl_Informations.Text() = "Nombre d'enregistrements : " + CType(p_objGrid, DataGridView).RowCount.ToString
                    End If
                    .Select()
                    .Focus()

                End If

            End With
        Next
    End Sub

    Private Sub Action_Explorer_Repertoire()

    End Sub

    ''' <summary>
    ''' Builds a claFichierDP from the open planning, fills its header from the planning's registry
    ''' and file info, and writes it to the path the user picks.
    ''' </summary>
    Private Sub Action_Enregistrer_Fichier()
        Dim saveFileDialog1 As FileDialog
        Dim p_dpFile As DirectPlanning.claFichierDP = New DirectPlanning.claFichierDP(_oPlanning)
        Dim p_strTextErrFile As String = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", "L'extension du fichier sélectionné n'est pas conforme à celle attendue %1", "(*.dpl2), (*.mdpl2)")
        Dim p_strText As String = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", "Erreur de fichier")

        saveFileDialog1 = New SaveFileDialog()

        ' Uses the same remembered folder as the open dialog but does not update it.
        If Not String.IsNullOrEmpty(_oBag.UserGlobalSettings.Get_Valeur(DirectPlanning.eUserGlobalSettings.Derniere_Recherche_Fichier_Planning).ToString) Then
            saveFileDialog1.InitialDirectory = _oBag.UserGlobalSettings.Get_Valeur(DirectPlanning.eUserGlobalSettings.Derniere_Recherche_Fichier_Planning).ToString
        Else
            saveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If

        saveFileDialog1.Filter = "Fichiers DirectPlanning 2 (*.dpl2;*.mdpl2)|*.dpl2;*.mdpl2|Fichiers DPL2 (*.dpl2)|*.dpl2|Modèles MDPL2 (*.mdpl2)|*.mdpl2"
        saveFileDialog1.RestoreDirectory = True

        ' Suggests the loaded name with a suffix, for example "Plan.dpl2" becomes
        ' "Plan_corrigé.dpl2".
        saveFileDialog1.FileName = IO.Path.GetFileNameWithoutExtension(_oPlanning.FileInfo.FileName) & "_corrigé" & IO.Path.GetExtension(_oPlanning.FileInfo.FileName)

        If saveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The type comes from the loaded file's extension, compared without regard to case,
            ' not from the name chosen in the dialog. ".dpl2" gives Export ("2") and anything else
            ' gives Modele ("1").
            If IO.Path.GetExtension(_oPlanning.FileInfo.FileName).ToUpper = ".DPL2" Then
                p_dpFile.Type_Fichier = CInt(DirectPlanning.eTypeFichier.Export).ToString
            Else
                p_dpFile.Type_Fichier = CInt(DirectPlanning.eTypeFichier.Modele).ToString
            End If
            ' The title and the version of the base are both read from the Information/Base
            ' chapter of the planning's registry.
            p_dpFile.Titre_Document = _oPlanning.SysRegistre.Get_Valeur_Registre(DirectPlanning.SysRegistre.eChapitreSysRegistre.Information, DirectPlanning.SysRegistre.eSousChapitreSysRegistre_Information.Base, DirectPlanning.SysRegistre.eCleSysRegistre_Information_Base.Titre).ToString
            p_dpFile.Base_Origine = _oPlanning.FileInfo.DataBaseName
            p_dpFile.Machine_Origine = _oPlanning.FileInfo.HostName
            p_dpFile.Version_Base = _oPlanning.SysRegistre.Get_Valeur_Registre(DirectPlanning.SysRegistre.eChapitreSysRegistre.Information, DirectPlanning.SysRegistre.eSousChapitreSysRegistre_Information.Base, DirectPlanning.SysRegistre.eCleSysRegistre_Information_Base.ClasseIdent).ToString
            p_dpFile.Version_Logicielle = Application.ProductVersion
            p_dpFile.Description = _oPlanning.FileInfo.Nom_Courant
            ' In this custom format, "/" is replaced by the current culture's date separator.
            p_dpFile.Date_Creation_Fichier = Now.ToString("dd/MM/yyyy HH:mm")
            p_dpFile.Sauvegarde(saveFileDialog1.FileName)

        End If
    End Sub

    ''' <summary>
    ''' Runs only once loading is done. It makes the tab matching the selected key the current tab,
    ''' then updates the row-count label after the progress window closes.
    ''' </summary>
    Private Sub cbo_Table_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_Table.SelectedIndexChanged
        Dim p_objGrid As CalreVo.Controls.VSCustomTabPage = Nothing

        If _ChargementTerminer Then
            Me.Cursor = Cursors.WaitCursor
            Me.SuspendLayout()

            ' Affiche message d'attente
            _oBag.Progression.Titre() = "Chargement"
            _oBag.Progression.ModifierProgression1(0, "Chargement en cours ...")
            _oBag.Progression.Start()

            ' Sélection de l'onglet correspondant à la table choisie
            For i As Integer = 0 To _ListTabPages.Values.Count - 1
                Dim p_tab As CalreVo.Controls.VSCustomTabPage = _ListTabPages.Values.ElementAtOrDefault(i)
                If p_tab.Name() = cbo_Table.SelectedKey().ToString() Then
                    p_tab.Select()
                    p_tab.Focus()
                    ctlTabControl.SelectedTab() = p_tab
                End If
            Next

            Me.ResumeLayout(True)
            _oBag.Progression.Stop()
            Me.Cursor = Cursors.Default

            Charger_Informations_Courantes()

        End If

    End Sub

    Private Sub btn_Charger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Charger.Click
        ' Mutes the combo handler for the load, then re-enables it so later user selections switch
        ' tabs.
        _ChargementTerminer = False
        Action_Charger_Fichier()
        _ChargementTerminer = True
    End Sub

    Private Sub btn_Enregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Enregistrer.Click
        Action_Enregistrer_Fichier()
    End Sub
End Class
