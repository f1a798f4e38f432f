Imports CalreVo.Controls
Imports Xunit

''' <summary>
''' VsCodeLibellePicker in a form, on a table of resources, as the task forms use it; and the
''' three-state tree of the selection forms.
''' </summary>
Public Class VsCodeLibellePickerTests

#Region "Formulaire"

    ''' <summary>
    ''' Test form that holds one picker bound to a four-row RESSOURCE table, with a plain TextBox as
    ''' a second child; the tests type into the picker, validate the form and click its button
    ''' through the helpers below.
    ''' </summary>
    Private Class frmPicker
        Inherits Form

        ''' <summary>
        ''' Public field, so the tests can attach handlers to the picker's events and call SetCode,
        ''' GetCode and GetLibelle on it directly.
        ''' </summary>
        Public Picker As New VsCodeLibellePicker
        ''' <summary>
        ''' Source handed to the picker; it holds only the RESSOURCE table built in the constructor.
        ''' </summary>
        Public DataSet As New DataSet

        Public Sub New()
            ' The picker finds its data by name, so the table and column names set on it below
            ' must match the ones added here exactly.
            Dim oTable As DataTable = DataSet.Tables.Add("RESSOURCE")
            oTable.Columns.Add("COD_RESSOURCE", GetType(String))
            oTable.Columns.Add("LIB_RESSOURCE", GetType(String))
            oTable.Columns.Add("COULEUR", GetType(Integer))
            oTable.Columns.Add("NUM", GetType(Integer))
            ' Three rows have NUM = 1 and pass Filtre_Permanent; X01 has NUM = 2, so it is in the
            ' table but outside the filter. Two codes begin with "P" and one with "T": typing "t"
            ' names a single row, while "P" matches two rows.
            oTable.Rows.Add("P01", "Presse", &HFF0000, 1)
            oTable.Rows.Add("P02", "Presse lourde", &HFF00, 1)
            oTable.Rows.Add("T01", "Tour", &HFF, 1)
            oTable.Rows.Add("X01", "Hors filtre", 0, 2)

            Me.Size = New Size(500, 120)
            With Picker
                .Source = DataSet
                .Table = "RESSOURCE"
                .Colonne_Code = "COD_RESSOURCE"
                .Colonne_Libelle = "LIB_RESSOURCE"
                .Nom_Colonne_Couleur = "COULEUR"
                .Affiche_Couleur = True
                ' A DataTable filter expression; the tests expect it to limit both the codes
                ' accepted when typed and the rows of the picker grid, and to reach a form picker
                ' as FiltreGrille.
                .Filtre_Permanent = "NUM = 1"
                .Label_Texte = "Machine"
                .BoxLeft = 120
                .RbtnVisible = True
                .LbtnVisible = True
                .Size = New Size(480, 21)
            End With
            Me.Controls.Add(Picker)
            ' Placed at Top 40, below the 21-pixel-high picker, so the two controls do not
            ' overlap.
            Me.Controls.Add(New TextBox With {.Top = 40})
        End Sub

        ''' <summary>The code box of the picker (the editable box).</summary>
        Public ReadOnly Property BoiteCode() As TextBox
            Get
                ' The picker holds more than one TextBox; the code box is taken to be the first
                ' one that is not read-only. First throws if every TextBox is read-only.
                Return Picker.Controls.OfType(Of TextBox).First(Function(b) Not b.ReadOnly)
            End Get
        End Property

        ''' <summary>Types a code in the box and leaves it.</summary>
        Public Sub Saisir(ByVal p_strCode As String)
            ' Setting Text runs no validation. ValidateChildren then runs the Validating/Validated
            ' cycle of the form's children, which is where the picker looks the typed code up, as
            ' when a user leaves the box.
            BoiteCode.Text = p_strCode
            Me.ValidateChildren()
        End Sub

        Public Sub Ouvrir_Picker()
            ' The button is found by its caption "..."; First throws if no button has that
            ' caption.
            Picker.Controls.OfType(Of Button).First(Function(b) b.Text = "...").PerformClick()
        End Sub
    End Class

    ''' <summary>Picker of a form: records how the control configured it and chooses T01.</summary>
    Private Class PickerTest
        Implements IfrmPickerCodeLib

        ''' <summary>
        ''' Each Ajoute_Option call adds "code:filter", and each Ajoute_Filtre_Code_Libelle call
        ''' adds "F" + code + ":" + default code filter, in call order, so a test can compare the
        ''' whole sequence.
        ''' </summary>
        Public Options As New List(Of String)
        ''' <summary>
        ''' Set by Formulaire_Configurer. A test resets it to False to find out whether a later
        ''' click reached this picker.
        ''' </summary>
        Public Configure As Boolean = False
        ''' <summary>
        ''' Filled in by the control before it shows the picker; the tests read the table name,
        ''' filter, initial code and title back after the dialog returns.
        ''' </summary>
        Public Property ds_ListeCodes As DataSet Implements IfrmPickerCodeLib.ds_ListeCodes
        Public Property Nom_DataTable As String Implements IfrmPickerCodeLib.Nom_DataTable
        Public Property Nom_Colonne_Code As String Implements IfrmPickerCodeLib.Nom_Colonne_Code
        Public Property Nom_Colonne_Libelle As String Implements IfrmPickerCodeLib.Nom_Colonne_Libelle
        Public Property Titre_Colonne_Code As String Implements IfrmPickerCodeLib.Titre_Colonne_Code
        Public Property Titre_Colonne_Libelle As String Implements IfrmPickerCodeLib.Titre_Colonne_Libelle
        Public Property Largeur_Colonne_Code As Integer Implements IfrmPickerCodeLib.Largeur_Colonne_Code
        Public Property FiltreGrille As String Implements IfrmPickerCodeLib.FiltreGrille
        Public Property Titre As String Implements IfrmPickerCodeLib.Titre
        Public Property Code_Initial As String Implements IfrmPickerCodeLib.Code_Initial
        Public Property Location As Point Implements IfrmPickerCodeLib.Location
        Public Property Options_Visible As Boolean Implements IfrmPickerCodeLib.Options_Visible
        Public Property SelectionMultiplePermise As Boolean Implements IfrmPickerCodeLib.SelectionMultiplePermise
        Public Property SelectionLibelle As Boolean Implements IfrmPickerCodeLib.SelectionLibelle
        Public Property Autorise_Ajout As Boolean Implements IfrmPickerCodeLib.Autorise_Ajout
        Public Property Code_Choisi As String() Implements IfrmPickerCodeLib.Code_Choisi
        Public Property Libelle_Choisi As String() Implements IfrmPickerCodeLib.Libelle_Choisi
        ''' <summary>
        ''' Declared only to satisfy the interface; this class never raises them.
        ''' </summary>
        Public Event Ajoute_Element(ByRef sender As Object, ByRef e As EventArgs) Implements IfrmPickerCodeLib.Ajoute_Element
        Public Event Duplique_Element(ByRef sender As Object, ByRef e As CodeEventArg) Implements IfrmPickerCodeLib.Duplique_Element

        Public Sub Formulaire_Configurer() Implements IfrmPickerCodeLib.Formulaire_Configurer
            Configure = True
        End Sub
        Public Sub Codes_Filtrer_Liste() Implements IfrmPickerCodeLib.Codes_Filtrer_Liste
        End Sub
        Public Function Ajoute_Option(p_intCode As Integer, p_strLabel As String, p_blnEtat As Boolean, Optional p_strFiltre As String = "", Optional p_strRelationFiltreLier As String = "", Optional p_strColonneLier As String = "", Optional p_strFiltreLier As String = "") As Boolean Implements IfrmPickerCodeLib.Ajoute_Option
            Options.Add(p_intCode & ":" & p_strFiltre)
            Return True
        End Function
        Public Function Ajoute_Label(p_strLabel As String) As Boolean Implements IfrmPickerCodeLib.Ajoute_Label
            Return True
        End Function
        Public Function Ajoute_Filtre_Code_Libelle(p_intCode As Integer, p_strLabel As String, p_strNomChampCodeFiltrage As String, p_strNomChampLibFiltrage As String, p_strLibelleChampCode As String, p_strLibelleChampLibelle As String, Optional p_strFiltreCodeDefaut As String = "", Optional p_strFiltreLibelleDefaut As String = "", Optional p_strFiltreOptionnel As String = "") As Boolean Implements IfrmPickerCodeLib.Ajoute_Filtre_Code_Libelle
            Options.Add("F" & p_intCode & ":" & p_strFiltreCodeDefaut)
            Return True
        End Function
        Public Function Nouvel_Element(p_strCode As String, p_strLabel As String) As Boolean Implements IfrmPickerCodeLib.Nouvel_Element
            Return True
        End Function
        ''' <summary>
        ''' Shows nothing and ignores Owner: it sets the choice to T01/Tour and returns OK as if a
        ''' user had picked that row. What the test observes is how the control handles an OK
        ''' result.
        ''' </summary>
        Public Function ShowDialog(ByRef Owner As Object) As DialogResult Implements IfrmPickerCodeLib.ShowDialog
            Code_Choisi = New String() {"T01"}
            Libelle_Choisi = New String() {"Tour"}
            Return DialogResult.OK
        End Function
    End Class

#End Region

    ''' <summary>
    ''' SetCode changes the code without raising events. A typed code raises Avant_Changement_Code
    ''' and then Changement_Code, and e.blnCancel set in the first handler stops the change.
    ''' </summary>
    <Fact>
    Public Sub Saisie_D_Un_Code_Cherche_Le_Libelle_Et_Previent_Le_Formulaire()
        Using oForm As frmPicker = f_Ouvrir(New frmPicker)
            Dim lstEvenements As New List(Of String)
            Dim blnRefuser As Boolean = False
            ' The lambda reads blnRefuser each time it runs, so setting the local to True later
            ' changes its answer without attaching another handler.
            AddHandler oForm.Picker.Avant_Changement_Code, Sub(ByRef s As Object, ByRef e As VsCodeLibellePicker.eventCancelCodeLibelle)
                                                               lstEvenements.Add("avant " & e.Code)
                                                               e.blnCancel = blnRefuser
                                                           End Sub
            AddHandler oForm.Picker.Changement_Code, Sub(ByRef s As Object, ByRef e As EventArgs) lstEvenements.Add("change " & CType(s, VsCodeLibellePicker).GetCode)

            oForm.Picker.SetCode("P02")
            Assert.Equal("Presse lourde", oForm.Picker.GetLibelle)
            Assert.Empty(lstEvenements)

            ' The only code of the table starting with "t" is taken, whatever the case.
            oForm.Saisir("t")
            Assert.Equal("T01", oForm.Picker.GetCode)
            Assert.Equal("Tour", oForm.Picker.GetLibelle)
            Assert.Equal(New String() {"avant T01", "change T01"}, lstEvenements.ToArray)

            ' Several codes start with "P", and X01 is outside the permanent filter: nothing changes.
            For Each strSaisie As String In New String() {"P", "X01"}
                oForm.Saisir(strSaisie)
                Assert.Equal("T01", oForm.Picker.GetCode)
                Assert.Equal("T01", oForm.BoiteCode.Text)
            Next

            ' The form refuses the change.
            blnRefuser = True
            ' Typed in lower case, the entry still reaches Avant_Changement_Code as "P01". Since
            ' the handler cancels, no "change" entry follows it and the code stays T01.
            oForm.Saisir("p01")
            Assert.Equal("T01", oForm.Picker.GetCode)
            Assert.Equal("avant P01", lstEvenements.Last)
        End Using
    End Sub

    ''' <summary>
    ''' The "..." button raises NouveauCodeLibellePicker, where the form puts its own picker and
    ''' options in place, then Demande_Filtrage for extra filters. The control passes the table, the
    ''' permanent filter, the current code and the title to that picker, calls
    ''' Formulaire_Configurer, and takes the code chosen on OK.
    ''' </summary>
    <Fact>
    Public Sub Bouton_Ouvre_Le_Picker_Du_Formulaire_Avec_Options_Et_Filtres()
        Using oForm As frmPicker = f_Ouvrir(New frmPicker)
            Dim oPicker As New PickerTest
            Dim blnFiltrage As Boolean = False
            AddHandler oForm.Picker.NouveauCodeLibellePicker, Sub(ByRef s As Object, e As EventArgs)
                                                                  With CType(s, VsCodeLibellePicker)
                                                                      .Picker = oPicker
                                                                      .SupprimmeOption(-1)
                                                                      ' The expected list {"1:NUM = 1", "F2:G1"} shows
                                                                      ' that this option reaches the picker before the
                                                                      ' filter added in Demande_Filtrage.
                                                                      .Ajoute_Option(1, "Compatibles", True, "NUM = 1")
                                                                  End With
                                                              End Sub
            AddHandler oForm.Picker.Demande_Filtrage, Sub(ByRef s As Object, ByRef e As VsCodeLibellePicker.eventCodeLibelleFiltrage)
                                                          blnFiltrage = True
                                                          CType(s, VsCodeLibellePicker).Ajoute_Filtre_Code_Libelle(2, "Groupe", "COD_GROUPE", "LIB_GROUPE", "Code", "Libellé", "G1")
                                                      End Sub
            oForm.Picker.SetCode("P01")
            oForm.Picker.TitrePicker = "Liste des machines"
            oForm.Ouvrir_Picker()

            Assert.True(blnFiltrage)
            Assert.True(oPicker.Configure)
            Assert.Equal("RESSOURCE", oPicker.Nom_DataTable)
            Assert.Equal("NUM = 1", oPicker.FiltreGrille)
            Assert.Equal("P01", oPicker.Code_Initial)
            Assert.Equal("Liste des machines", oPicker.Titre)
            Assert.Equal(New String() {"1:NUM = 1", "F2:G1"}, oPicker.Options.ToArray)
            ' T01 here comes from PickerTest.ShowDialog, not from anything typed.
            Assert.Equal("T01", oForm.Picker.GetCode)
            Assert.Equal("Tour", oForm.Picker.GetLibelle)

            ' A read-only control does not open its picker.
            oForm.Picker.ReadOnly = True
            oPicker.Configure = False
            oForm.Ouvrir_Picker()
            Assert.False(oPicker.Configure)
        End Using
    End Sub

    ''' <summary>
    ''' No handler supplies a picker here, so the control opens its own form implementing
    ''' IfrmPickerCodeLib. That dialog blocks Ouvrir_Picker, so a WinForms timer, which ticks on the
    ''' UI thread while the dialog's message loop runs, fills it in and closes it.
    ''' </summary>
    <Fact>
    Public Sub Picker_Standard_Liste_La_Table_Filtree()
        Using oForm As frmPicker = f_Ouvrir(New frmPicker)
            Dim lstLignes As New List(Of Integer)
            Dim oMinuterie As New Timer With {.Interval = 50}
            AddHandler oMinuterie.Tick, Sub()
                                            Dim oFenetre As Form = Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(f) TypeOf f Is IfrmPickerCodeLib)
                                            ' Ticks that come before the dialog is open return
                                            ' without stopping, so the timer keeps polling.
                                            If oFenetre Is Nothing Then Return
                                            ' Stopped first so that a later tick, while the dialog
                                            ' is still open, does not run the steps a second time.
                                            oMinuterie.Stop()
                                            Dim oListe As DataGridView = oFenetre.Controls.OfType(Of DataGridView).First
                                            lstLignes.Add(oListe.Rows.Count)
                                            ' Typing "lourde" into the dialog's first TextBox
                                            ' filters the grid on the label: 3 rows before, 1
                                            ' after (Presse lourde).
                                            oFenetre.Controls.OfType(Of TextBox).First.Text = "lourde"
                                            lstLignes.Add(oListe.Rows.Count)
                                            ' The one remaining row is selected and OK is clicked,
                                            ' so the picker reads P02 back.
                                            oListe.Rows(0).Selected = True
                                            oFenetre.Controls.OfType(Of FlowLayoutPanel).SelectMany(Function(p) p.Controls.OfType(Of Button)).First(Function(b) b.Text = "OK").PerformClick()
                                        End Sub
            oMinuterie.Start()
            oForm.Ouvrir_Picker()
            oMinuterie.Dispose()

            ' The three rows of the permanent filter, then the one whose label holds "lourde".
            Assert.Equal(New Integer() {3, 1}, lstLignes.ToArray)
            Assert.Equal("P02", oForm.Picker.GetCode)
            Assert.Equal("Presse lourde", oForm.Picker.GetLibelle)
        End Using
    End Sub

    ''' <summary>
    ''' Checking a parent checks its children, and AfterCheck fires for the children first and then
    ''' the parent. Unchecking one child unchecks the parent, and a BeforeCheck handler can cancel a
    ''' change.
    ''' </summary>
    <Fact>
    Public Sub Arbre_A_Trois_Etats_Coche_Les_Enfants_Et_Met_A_Jour_Les_Parents()
        Using oForm As New Form, oArbre As New VSTriStateTreeview
            oForm.Controls.Add(oArbre)
            Dim oGroupe As TreeNode = oArbre.Nodes.Add("Presses")
            Dim oP1 As TreeNode = oGroupe.Nodes.Add("P01")
            Dim oP2 As TreeNode = oGroupe.Nodes.Add("P02")
            oForm.Show()
            Application.DoEvents()
            Dim lstCoches As New List(Of String)
            ' Records each node's text with its state as read when its AfterCheck fires.
            AddHandler oArbre.AfterCheck, Sub(s As Object, e As TreeViewEventArgs) lstCoches.Add(e.Node.Text & "=" & oArbre.IsNodeChecked(e.Node))

            oArbre.CheckNode(oGroupe)
            Assert.True(oArbre.IsNodeChecked(oP1) AndAlso oArbre.IsNodeChecked(oP2))
            ' 3 = the group plus its two children.
            Assert.Equal(3, oArbre.GetNodeCheckedCount)
            Assert.Equal(New String() {"P01=True", "P02=True", "Presses=True"}, lstCoches.ToArray)

            ' One child unchecked: the group is partly checked, so not checked.
            lstCoches.Clear()
            oArbre.UncheckNode(oP2)
            Assert.False(oArbre.IsNodeChecked(oGroupe))
            ' Only P01 remains checked; the group, now partly checked, does not count.
            Assert.Equal(1, oArbre.GetNodeCheckedCount)
            Assert.Equal(New String() {"P02=False", "Presses=False"}, lstCoches.ToArray)

            ' BeforeCheck may refuse a change.
            AddHandler oArbre.BeforeCheck, Sub(s As Object, e As TreeViewCancelEventArgs) e.Cancel = (e.Node Is oP1)
            ' The handler cancels only for P01, so this uncheck is refused and P01 stays checked.
            oArbre.UncheckNode(oP1)
            Assert.True(oArbre.IsNodeChecked(oP1))
        End Using
    End Sub

End Class
