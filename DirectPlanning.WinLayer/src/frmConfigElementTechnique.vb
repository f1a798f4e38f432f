''' <summary>
''' Edits up to twenty numbered technical elements of the planning, on top of frmAdvConfigRoot. Each
''' element number gets a menu entry and a ctlConfigElementTechnique editor stored in
''' _olstConfigControles under that 1-based number, while the menu uses the number minus one. Menu
''' texts come from the planning dataset's label for that number, or a "not configured" text when no
''' row exists. Editors raise name and activation events that relabel their menu entry. A successful
''' save through Formulaire_Sauvegarder also clears the planning's history.
''' </summary>
Public Class frmConfigElementTechnique
    Inherits frmAdvConfigRoot

    ''' <summary>
    ''' Element numbers run from 1 to this value, and the menu index for number n is n - 1.
    ''' </summary>
    Private Const _MaxElements As Integer = 20

    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As AppLayer.ClaAppPlanning)
        MyBase.New(p_oBag)
        Me.InitializeComponent()

        _oPlanning = p_oPlanning

        pnlListe.Width = 250

        _blnEnregistrementInverse = True
    End Sub

    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean
        Dim _idx As Integer

        ' The text "Eléments techniques n" is shared under key "_#1062" and serves only as a
        ' placeholder. Formulaire_Localiser overwrites it with the dataset label or the
        ' not-configured text when it runs.
        For _idx = 1 To _MaxElements
            _oMenuListe.Add(New MenuItem(_oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                                             "_#1062", _
                                                             "Eléments techniques " & _idx)))
            Me.f_Creation_Controle(_idx - 1)
        Next _idx

        _oMenuListe.ListeElement(0).Actif = True
        MyBase.Formulaire_Configurer(p_Mode)
        ' Runs again after the base setup for element 1. If _olstConfigControles already holds key
        ' 1, the existing editor is passed back to f_AfficheControle instead of a new one being
        ' built.
        Me.f_Creation_Controle(0)
        _FormulaireCharge = True

        Return True
    End Function

    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        ' Preset to Cancel, and nothing in this method changes it, whatever the outcome of the
        ' save.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        ' If the user answers No, _SaisieEnregistree keeps whatever value it had before this call.
        If p_Confirmer Then
            If MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1530", "Etes-vous sûr de vouloir enregistrer ces valeurs ?"), _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1531", "Configuration des éléments techniques"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                _SaisieEnregistree = Me.Formulaire_Sauvegarder(_oPlanning)
            End If
        Else
            _SaisieEnregistree = Me.Formulaire_Sauvegarder(_oPlanning)
        End If
        If _SaisieEnregistree Then
            ' History is cleared only after a save that succeeded.
            _oPlanning.Historique.Effacer_Tout()
        End If

        Return _SaisieEnregistree
    End Function

    Protected Overrides Sub Formulaire_Localiser()
        Dim _elemTechnique As dsConfigElementTechnique0.CONFIG_ELEMENT_TECHNIQUERow
        Dim _idx As Integer

        MyBase.Formulaire_Localiser()

        Me.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                      "_#2506", _
                                      "Configuration des éléments techniques")
        For _idx = 1 To _MaxElements
            ' The lookup uses the number as a Short key. For example, if no row exists for 7, the
            ' entry reads "Elément technique 7 non configuré".
            _elemTechnique = _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUE(CShort(_idx))
            If _elemTechnique IsNot Nothing Then
                _oMenuListe.ListeElement(_idx - 1).Text = _elemTechnique.LABEL_ELEMENT_TECHNIQUE
            Else
                _oMenuListe.ListeElement(_idx - 1).Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                                             "_#1532", _
                                                             "Elément technique %1 non configuré", _
                                                             CStr(_idx))
            End If
        Next _idx
    End Sub

    Protected Overrides Function f_Creation_Controle(ByVal p_index As Integer) As Boolean
        Dim _ctlTmp As ctlConfigElementTechnique
        Dim _ctlConfig As ctlConfigBase

        ' Layout is suspended on both the form and splContenu. Every return path resumes
        ' splContenu first and then the form.
        Me.SuspendLayout()

        splContenu.SuspendLayout()
        ' p_index is zero-based and the dictionary key is one-based, so index 0 maps to key 1. An
        ' existing key passes Nothing so the stored editor is shown again.
        If _olstConfigControles.ContainsKey(p_index + 1) Then
            _ctlConfig = Nothing
            If Not Me.f_AfficheControle(p_index + 1, _ctlConfig) Then
                splContenu.ResumeLayout()
                Me.ResumeLayout()
                Return False
            End If
        Else
            _ctlConfig = New ctlConfigElementTechnique(_oBag, p_index + 1)
            If Not Me.f_AfficheControle(p_index + 1, _ctlConfig) Then
                splContenu.ResumeLayout()
                Me.ResumeLayout()
                Return False
            End If
        End If

        _ctlTmp = CType(CObj(_olstConfigControles(p_index + 1)), ctlConfigElementTechnique)

        ' This method can run several times for the same editor. Removing each handler before
        ' adding it keeps a single subscription, so one event never updates the menu twice.
        RemoveHandler _ctlTmp.ChangeNom, AddressOf f_ChangeNom
        AddHandler _ctlTmp.ChangeNom, AddressOf f_ChangeNom
        RemoveHandler _ctlTmp.Confirmation, AddressOf f_Confirmation
        AddHandler _ctlTmp.Confirmation, AddressOf f_Confirmation
        RemoveHandler _ctlTmp.Active, AddressOf f_Active
        AddHandler _ctlTmp.Active, AddressOf f_Active

        splContenu.ResumeLayout()
        Me.ResumeLayout()

        Return True
    End Function

    Protected Overrides Function GetTitre() As String
        ' Code_Localisation and Titre supply the resource key and the default text.
        GetTitre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                        Code_Localisation, _
                                        Titre)
    End Function

    Private Sub f_ChangeNom(ByVal p_Num_Entite As Integer, ByVal p_Nom As String)
        ' Numbers beyond the menu count are ignored, for example 21 with 20 entries, but the form
        ' still refreshes. A blank or whitespace-only name falls back to the not-configured text.
        If _oMenuListe.ListeElement.Count >= p_Num_Entite Then
            If p_Nom.Trim.Length > 0 Then
                _oMenuListe.ListeElement(p_Num_Entite - 1).Text = p_Nom
            Else
                _oMenuListe.ListeElement(p_Num_Entite - 1).Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                                             "_#1532", _
                                                             "Elément technique %1 non configuré", _
                                                             CStr(p_Num_Entite))
            End If
        End If
        Refresh()
    End Sub

    Private Sub f_Confirmation(ByRef e As EventConfigConfirmation)
        If TypeOf e.Objet Is Integer AndAlso e.TypeConfirmation = eTypeConfirmation.Effacer Then
        End If
    End Sub

    Private Sub f_Active(ByVal p_Num_Entite As Integer, ByVal p_blnActif As Boolean)
        ' Deactivating an element resets its label. Activating it leaves the current text
        ' unchanged until a ChangeNom event arrives.
        If Not p_blnActif Then
            _oMenuListe.ListeElement(p_Num_Entite - 1).Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                                             "_#1532", _
                                                             "Elément technique %1 non configuré", _
                                                             CStr(p_Num_Entite))
        End If

        Refresh()
    End Sub
End Class
