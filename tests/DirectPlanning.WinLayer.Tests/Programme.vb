Imports System.IO
Imports System.Reflection
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.WinLayer

''' <summary>
''' Le programme démarré derrière la licence comme le fait Main (le sac, la couche fenêtres,
''' frmMain, Formulaire_Initialiser), puis un planning de démonstration .dpl2 ouvert comme par la
''' ligne de commande ; les outils des tests qui conduisent les travaux par ses fenêtres. Les
''' boîtes de dialogue sont fermées par un minuteur, comme le ferait l'utilisateur, après la
''' saisie que le test y fait.
''' </summary>
Public MustInherit Class ProgrammeTests
    Implements IDisposable

    Protected _strDossier As String = Path.Combine(Path.GetTempPath(), "winlayer-" & Guid.NewGuid.ToString("N"))
    Protected _oBag As claBag
    Protected _oWin As claWinMain
    Protected _frmMain As frmMain
    ' Fenêtres ouvertes pendant une action (nom du type), erreurs levées dans la boucle des messages
    Protected _colFenetres As New List(Of String)
    Protected _colErreurs As New List(Of Exception)

    Protected Sub New(Optional ByVal p_strType As String = "industrie")
        Directory.CreateDirectory(_strDossier)
        AddHandler Application.ThreadException, AddressOf f_Erreur

        ' Comme Main, la licence en moins (elle refuse toujours)
        _oBag = New claBag(Path.Combine(_strDossier, "reglages.xml"))
        _oWin = New claWinMain(_oBag)
        _oWin.Initialiser_Application()
        _frmMain = New frmMain(_oBag)
        _frmMain.WinMain = _oWin
        _frmMain.Formulaire_Initialiser()
        _frmMain.Show()
        Application.DoEvents()

        ' Le planning de démonstration de l'atelier, ouvert comme un fichier donné en argument
        _oWin.Argument_Fichier = Path.Combine(_strDossier, "atelier.dpl2")
        File.Copy(f_Demonstration(p_strType), _oWin.Argument_Fichier)
        f_Repondre(Sub() _frmMain.Fichier_Ouvrir_Par_ArgumentLigneCommande())
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Les fenêtres ouvertes d'abord, la fenêtre principale (et son planning) ensuite
        f_Repondre(Sub()
                       For Each l_oForm As Form In Application.OpenForms.Cast(Of Form).ToList
                           If l_oForm IsNot _frmMain AndAlso Not l_oForm.IsMdiChild AndAlso Not l_oForm.IsDisposed Then l_oForm.Close()
                       Next
                       _frmMain.Close()
                   End Sub)
        RemoveHandler Application.ThreadException, AddressOf f_Erreur
        Try
            Directory.Delete(_strDossier, True)
        Catch ex As IOException
        End Try
    End Sub

#Region "Outils"

    Protected Sub f_Erreur(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        _colErreurs.Add(e.Exception)
    End Sub

    ''' <summary>Le planning de démonstration d'un type (industrie, projet, service), copié à côté du programme.</summary>
    Protected Shared Function f_Demonstration(Optional ByVal p_strType As String = "industrie") As String
        Dim l_strDossier As String = Path.GetDirectoryName(GetType(ProgrammeTests).Assembly.Location)
        Return Directory.GetFiles(Path.Combine(l_strDossier, "Exemples en Francais", p_strType), "*.dpl2")(0)
    End Function

    Protected Shared Function f_Membre(Of T)(ByVal p_oObjet As Object, ByVal p_strNom As String) As T
        Dim l_oType As Type = p_oObjet.GetType
        While l_oType IsNot Nothing
            Dim l_oChamp As FieldInfo = l_oType.GetField(p_strNom, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If l_oChamp IsNot Nothing Then Return CType(l_oChamp.GetValue(p_oObjet), T)
            Dim l_oPropriete As PropertyInfo = l_oType.GetProperty(p_strNom, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If l_oPropriete IsNot Nothing Then Return CType(l_oPropriete.GetValue(p_oObjet, Nothing), T)
            l_oType = l_oType.BaseType
        End While
        Throw New MissingMemberException(p_oObjet.GetType.Name, p_strNom)
    End Function

    ''' <summary>
    ''' Le temps de l'action, chaque nouvelle fenêtre modale (boîtes de message comprises) est notée
    ''' puis fermée après le tic du minuteur, comme par l'utilisateur, jusqu'à ce qu'elle rende la
    ''' main ; les fenêtres non modales ouvertes par l'action sont notées et fermées ensuite.
    ''' </summary>
    Protected Sub f_Repondre(ByVal p_oAction As Action, Optional ByVal p_oDialogue As Action(Of Form) = Nothing)
        Dim l_colAvant As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim l_colNotees As New Dictionary(Of Form, Integer)
        Dim l_colEnSaisie As New HashSet(Of Form)
        Dim l_oMinuteur As New Timer
        l_oMinuteur.Interval = 300
        AddHandler l_oMinuteur.Tick, Sub()
                                         For Each l_oForm As Form In Application.OpenForms.Cast(Of Form).ToList
                                             If l_colAvant.Contains(l_oForm) OrElse Not l_oForm.Modal OrElse l_colEnSaisie.Contains(l_oForm) Then Continue For
                                             If Not l_colNotees.ContainsKey(l_oForm) Then
                                                 l_colNotees(l_oForm) = 0
                                                 _colFenetres.Add(l_oForm.GetType.Name)
                                                 ' La saisie du test dans le dialogue (valeurs, bouton) d'abord,
                                                 ' hors du tic : un dialogue qu'elle ouvre est servi à son tour
                                                 ' (le minuteur ne tique pas pendant son propre tic)
                                                 If p_oDialogue IsNot Nothing Then
                                                     Dim l_oDialogue As Form = l_oForm
                                                     l_colEnSaisie.Add(l_oDialogue)
                                                     l_oDialogue.BeginInvoke(New MethodInvoker(Sub()
                                                                                                  Try
                                                                                                      p_oDialogue(l_oDialogue)
                                                                                                  Catch ex As Exception
                                                                                                      _colErreurs.Add(ex)
                                                                                                  Finally
                                                                                                      l_colEnSaisie.Remove(l_oDialogue)
                                                                                                  End Try
                                                                                              End Sub))
                                                     Continue For
                                                 End If
                                             End If
                                             ' Une fenêtre qui refuse de se fermer (saisie refusée) est
                                             ' fermée ensuite sans validation de ses champs
                                             l_colNotees(l_oForm) += 1
                                             Dim l_oFenetre As Form = l_oForm
                                             If l_colNotees(l_oForm) > 3 Then f_Sans_Validation(l_oFenetre)
                                             l_oFenetre.BeginInvoke(New MethodInvoker(AddressOf l_oFenetre.Close))
                                         Next
                                     End Sub
        l_oMinuteur.Start()
        Try
            p_oAction()
            Application.DoEvents()
        Finally
            l_oMinuteur.Stop()
            l_oMinuteur.Dispose()
        End Try
        For Each l_oForm As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not l_colAvant.Contains(l_oForm) AndAlso l_oForm IsNot _frmMain AndAlso Not l_oForm.IsMdiChild Then
                _colFenetres.Add(l_oForm.GetType.Name)
                l_oForm.Close()
            End If
        Next
    End Sub

    Protected Shared Sub f_Sans_Validation(ByVal p_oControle As Control)
        p_oControle.CausesValidation = False
        For Each l_oEnfant As Control In p_oControle.Controls
            f_Sans_Validation(l_oEnfant)
        Next
    End Sub

    ''' <summary>Clic de l'utilisateur sur le bouton p_strBouton du ruban.</summary>
    Protected Sub f_Cliquer(ByVal p_strBouton As String)
        f_Cliquer_Element(f_Membre(Of RibbonItem)(_frmMain, p_strBouton))
    End Sub

    ''' <summary>Clic sur un élément du ruban (bouton, élément d'une liste déroulante...).</summary>
    Protected Shared Sub f_Cliquer_Element(ByVal p_oElement As RibbonItem)
        GetType(RibbonItem).GetMethod("f_Cliquer", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p_oElement, New Object() {Nothing})
    End Sub

    ''' <summary>Clic sur le bouton ou l'élément de barre d'outils p_strBouton d'une fenêtre.</summary>
    Protected Shared Sub f_Cliquer_Bouton(ByVal p_oForm As Form, ByVal p_strBouton As String)
        Dim l_oBouton As Object = f_Membre(Of Object)(p_oForm, p_strBouton)
        If TypeOf l_oBouton Is ToolStripItem Then
            CType(l_oBouton, ToolStripItem).PerformClick()
        Else
            CType(l_oBouton, Button).PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Vrai si les boutons visibles du bas d'une fiche de saisie (Suivant, OK, Annuler) sont à
    ''' portée de la souris : chacun dans la zone cliente de son panneau et de la fiche, aucun sur
    ''' un autre.
    ''' </summary>
    Protected Shared Function f_Boutons_A_Portee(ByVal p_oForm As Form) As Boolean
        Dim l_colBoutons As List(Of Button) = {"btn_Suivant", "btn_OK", "btn_Annuler"}.Select(Function(n) f_Membre(Of Button)(p_oForm, n)).Where(Function(b) b.Visible).ToList
        For Each l_oBouton As Button In l_colBoutons
            Dim l_rect As Rectangle = l_oBouton.RectangleToScreen(l_oBouton.ClientRectangle)
            Dim l_oParent As Control = l_oBouton
            Do
                l_oParent = l_oParent.Parent
                If Not l_oParent.RectangleToScreen(l_oParent.ClientRectangle).Contains(l_rect) Then Return False
            Loop Until l_oParent Is p_oForm
            If l_colBoutons.Any(Function(b) b IsNot l_oBouton AndAlso b.RectangleToScreen(b.ClientRectangle).IntersectsWith(l_rect)) Then Return False
        Next
        Return l_colBoutons.Count > 0
    End Function

    ''' <summary>Réponse à une boîte de message par son bouton de texte p_strTexte (Yes, No...).</summary>
    Protected Shared Sub f_Repondre_Message(ByVal p_oForm As Form, ByVal p_strTexte As String)
        For Each l_oBouton As Button In p_oForm.Controls.OfType(Of Button).ToList
            If l_oBouton.Text.Replace("&", "") = p_strTexte Then
                l_oBouton.PerformClick()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Le programme lit les fichiers livrés avec lui (modèles, jours fériés...) à côté du programme
    ''' lancé (Application.StartupPath), ici le lanceur des tests : le dossier p_strDossier livré
    ''' avec le programme y est copié le temps de l'action, s'il n'y est pas.
    ''' </summary>
    Protected Shared Sub f_Avec_Dossier_Programme(ByVal p_strDossier As String, ByVal p_oAction As Action)
        Dim l_strSource As String = Path.Combine(Path.GetDirectoryName(GetType(ProgrammeTests).Assembly.Location), p_strDossier)
        Dim l_strCible As String = Path.Combine(Application.StartupPath, p_strDossier)
        Dim l_blnCopie As Boolean = Not Directory.Exists(l_strCible)
        If l_blnCopie Then
            For Each l_strFichier As String In Directory.GetFiles(l_strSource, "*", SearchOption.AllDirectories)
                Dim l_strCopie As String = Path.Combine(l_strCible, l_strFichier.Substring(l_strSource.Length + 1))
                Directory.CreateDirectory(Path.GetDirectoryName(l_strCopie))
                File.Copy(l_strFichier, l_strCopie)
            Next
        End If
        Try
            p_oAction()
        Finally
            If l_blnCopie Then Directory.Delete(l_strCible, True)
        End Try
    End Sub

    Protected ReadOnly Property Planning As ClaAppPlanning
        Get
            Return _frmMain.Planning
        End Get
    End Property

    Protected Function f_Gantt() As frmGanttIndus
        Return _frmMain.MdiChildren.OfType(Of frmGanttIndus).First
    End Function

    Protected Function f_Tache(ByVal p_intId As Integer) As dsTache.TACHERow
        Return Planning.dsTache.TACHE.FindByID_TACHE(p_intId)
    End Function

    Protected Shared Function f_Nb_Taches(ByVal p_oPlanning As ClaAppPlanning) As Integer
        Return p_oPlanning.dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows).Length
    End Function

    ''' <summary>Texte d'une boîte de message (ou titre d'une autre fenêtre).</summary>
    Protected Shared Function f_Texte(ByVal p_oForm As Form) As String
        Dim l_oChamp As FieldInfo = p_oForm.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        If l_oChamp Is Nothing Then Return p_oForm.Text
        Return CStr(l_oChamp.GetValue(p_oForm))
    End Function

    ''' <summary>Choix d'un fichier dans une boîte d'ouverture ou d'enregistrement (False pour une autre fenêtre).</summary>
    Protected Shared Function f_Choisir_Fichier(ByVal p_oForm As Form, ByVal p_strFichier As String) As Boolean
        Dim l_oChamp As FieldInfo = p_oForm.GetType.GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic)
        If l_oChamp Is Nothing OrElse Not TypeOf l_oChamp.GetValue(p_oForm) Is FileDialog Then Return False
        ' Le nom saisi dans la zone du nom de fichier, puis le bouton Ouvrir (ou Enregistrer)
        Dim l_oDialogue As FileDialog = CType(l_oChamp.GetValue(p_oForm), FileDialog)
        f_Membre(Of ComboBox)(l_oDialogue, "fileNameComboBox").Text = p_strFichier
        f_Membre(Of Button)(l_oDialogue, "openSaveButton").PerformClick()
        Return True
    End Function

    ''' <summary>Ligne courante de la liste : celle dont la colonne p_strColonne vaut p_strValeur.</summary>
    Protected Shared Sub f_Selectionner_Ligne(ByVal p_oListe As Form, ByVal p_strColonne As String, ByVal p_strValeur As String)
        Dim l_dv As DataView = f_Membre(Of DataView)(p_oListe, "_dv_Liste")
        Dim l_intLigne As Integer = Enumerable.Range(0, l_dv.Count).First(Function(i) CStr(l_dv(i)(p_strColonne)) = p_strValeur)
        f_Membre(Of DataGrid)(p_oListe, "gri_Liste").CurrentRowIndex = l_intLigne
    End Sub

    ''' <summary>Clic de l'utilisateur sur le bouton de droite d'une zone de saisie.</summary>
    Protected Shared Sub f_Bouton_Droit(ByVal p_oZone As CalreVo.Controls.VSBaseBox)
        Assert.True(p_oZone.Enabled AndAlso p_oZone.RbtnEnabled)
        GetType(CalreVo.Controls.VSBaseBox).GetMethod("OnRightButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p_oZone, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>Événement p_strMethode (OnClick, OnDoubleClick...) d'un contrôle, comme au geste de l'utilisateur.</summary>
    Protected Shared Sub f_Declencher(ByVal p_oControle As Control, ByVal p_strMethode As String)
        GetType(Control).GetMethod(p_strMethode, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p_oControle, New Object() {EventArgs.Empty})
    End Sub

#End Region

End Class
