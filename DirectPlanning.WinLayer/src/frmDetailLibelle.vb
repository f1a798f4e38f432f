' Drives a dialog that views, creates, duplicates or edits one entry's label in a lookup table;
' only the work-unit table is handled. Formulaire_Configurer_Libelle stores the table and id,
' resolves the label column, lays out and localises the form, then loads, blanks or duplicates the
' entry. On save, Formulaire_Saisie_Enregistrer may ask for confirmation, then validates the text
' (trimmed, non-empty, not already used) before adding or updating the row in the planning
' dataset. After a save it refreshes the parent list.
Option Explicit On 

Imports System.Windows.Forms

Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports CalreVo.DirectPlan.Kernel
Imports CalreVo.DirectPlan.Data
Imports CalreVo.Kernel

Public Class frmDetailLibelle

    ''' <summary>
    ''' Row being edited. It is found by code when loading, or created by InitNewRow on add, and
    ''' stays Nothing in creation until the save builds it.
    ''' </summary>
    Private _RowModif As DataRow

    ''' <summary>
    ''' Name of the label column, resolved during configuration; loading, change detection and
    ''' writing all read it, so configuration must run first.
    ''' </summary>
    Private _ColonneLibelle As String
    Private _FormulaireModifie As Boolean

    Private _AppActivite As claAppGestionActivite

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning, ByVal p_frmListeParent As frmListeRoot)
        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        ' Limits the label to 200 characters before any validation runs.
        txt_Lib.MaxLength = 200

        ' Only the work-unit table gets its own caption; any other value keeps whatever the base
        ' class set.
        Select Case _TableLibelles
            Case eTableLibelles.UniteOeuvre
                txt_Lib.LabelText = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1570", "Nom de l'Unité d'œuvre")
        End Select

    End Sub

    Public Overrides Function Formulaire_Configurer_Libelle(ByVal p_Mode As eModeSaisie, _
            ByVal p_TableLibelles As eTableLibelles, _
            ByVal p_Id As Integer) As Boolean

        Formulaire_Configurer(p_Mode)

        _TableLibelles = p_TableLibelles
        _IdModif = p_Id

        ' Any table other than work units returns False here, before layout, so the form is never
        ' marked as loaded.
        Select Case _TableLibelles
            Case eTableLibelles.UniteOeuvre
                _AppActivite = New claAppGestionActivite(_oBag, _oPlanning)

                _ColonneLibelle = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.LIB_UNITE_OEUVREColumn.ColumnName

                Me.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1571", "Détail") & " " _
                                & _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1382", "Unité d'œuvre")

            Case Else
                Return False
        End Select

        ' Layout and localisation run before filling the field, so a consultation form is already
        ' read-only and labelled when text appears.
        Formulaire_Agencer()
        Formulaire_Localiser()

        ' Creation starts from an empty field, duplication copies an existing entry, and every
        ' other mode loads the entry with p_Id.
        If _ModeSaisie = eModeSaisie.Creation Then
            Formulaire_Saisie_Initialiser()
        ElseIf _ModeSaisie = eModeSaisie.Duplication Then
            Formulaire_Saisie_Dupliquer(p_Id)
        Else
            Formulaire_Saisie_Charger(p_Id)
        End If

        _FormulaireCharge = True

        Return True

    End Function

    Protected Overrides Sub Formulaire_Agencer()
        If _ModeSaisie = eModeSaisie.Consultation Then
            txt_Lib.ReadOnly = True
        End If
    End Sub

    Protected Overrides Sub Formulaire_Saisie_Initialiser()
        txt_Lib.BoxText = ""
        txt_Lib.Focus()
    End Sub

    'Réalise un duplicata de la sélection en cours
    Protected Overrides Sub Formulaire_Saisie_Dupliquer(ByVal p_Code As Object)

        ' The source entry is loaded first so its label is in the text box when DuplicateLibelle
        ' is called.
        Formulaire_Saisie_Charger(p_Code)

        Select Case _TableLibelles
            Case eTableLibelles.UniteOeuvre
                With _oPlanning.dsUniteOeuvre.UNITE_OEUVRE
                    .DuplicateLibelle(txt_Lib.BoxText)
                End With
        End Select

        ' Switching to creation makes the save add a new row instead of overwriting the source
        ' row.
        _ModeSaisie = eModeSaisie.Creation
        txt_Lib.Focus()

    End Sub

    Protected Overrides Sub Formulaire_Saisie_Charger(ByVal p_strCodeUniteOeuvre As Object)

        Select Case _TableLibelles
            Case eTableLibelles.UniteOeuvre
                ' The id is converted to text to look up the code; if no row matches, the text box
                ' keeps its previous content.
                _RowModif = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.FindByCOD_UNITE_OEUVRE(CStr(p_strCodeUniteOeuvre))
        End Select

        If _RowModif Is Nothing Then
            Exit Sub
        End If

        txt_Lib.BoxText = CStr(_RowModif.Item(_ColonneLibelle))
        txt_Lib.Focus()

    End Sub

    ''' <summary>
    ''' Returns True when the user declines to save or the save succeeds, and False when validation
    ''' rejects the text; with p_Confirmer False no question is asked.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        Dim l_RowModif_Modifie As Boolean = False

        If p_Confirmer = True Then
            ' Creation always counts as a change, so the confirmation question is always shown for
            ' a new entry.
            If _ModeSaisie = eModeSaisie.Creation Then
                l_RowModif_Modifie = True
            Else
                Select Case _TableLibelles
                    Case eTableLibelles.UniteOeuvre
                        l_RowModif_Modifie = UniteOeuvre_Row_Modifie()
                End Select
            End If
            If l_RowModif_Modifie = True Then
                Dim strReponse As String = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1560", "Voulez-vous enregistrer les modifications apportées ?")
                ' Answering No returns True without validating or writing anything.
                If MessageBox.Show(Me, strReponse, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Return True
                End If
            End If
        End If

        If Formulaire_Saisie_Valider() = True Then

            If _ModeSaisie = eModeSaisie.Creation Then
                UniteOeuvre_Ajouter_Row()
            Else
                UniteOeuvre_Modifier_Row()
            End If

            _SaisieEnregistree = True
            _frmListeParent.Formulaire_Raffraichir_Liste()

            Return True
        End If

        Return False

    End Function

    Private Function Formulaire_Saisie_Valider() As Boolean

        Dim strMsg As String
        Dim bCodeExiste As Boolean
        Dim iCodeId As Integer

        ' The trimmed text is written back into the box, so the stored label never keeps outer
        ' spaces.
        txt_Lib.BoxText = Trim(txt_Lib.BoxText)

        If txt_Lib.BoxText.Length = 0 Then
            strMsg = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1572", "Le champ '%1' doit être saisi", txt_Lib.LabelText)

            MessageBox.Show(Me, strMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            txt_Lib.Focus()
            Return False
        End If

        ' The uniqueness check receives 0 when creating and the edited entry's id otherwise,
        ' passed as text.
        If _ModeSaisie = eModeSaisie.Creation Then
            iCodeId = 0
        Else
            iCodeId = _IdModif
        End If

        Select Case _TableLibelles
            Case eTableLibelles.UniteOeuvre
                bCodeExiste = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.ExistsLibelle(txt_Lib.BoxText, iCodeId.ToString())
        End Select

        If bCodeExiste = True Then
            strMsg = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1573", "Le libellé '%1' existe déjà", txt_Lib.BoxText)

            MessageBox.Show(Me, strMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            txt_Lib.Focus()
            Return False
        End If

        Return True

    End Function

#Region " Exécution des modifications "

    ''' <summary>
    ''' The new row is filled before AddUNITE_OEUVRERow adds it to the table, so it enters the table
    ''' already carrying its label.
    ''' </summary>
    Private Sub UniteOeuvre_Ajouter_Row()

        _RowModif = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.InitNewRow()

        UniteOeuvre_Modifier_Row()

        _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.AddUNITE_OEUVRERow(CType(_RowModif, dsUniteOeuvre.UNITE_OEUVRERow))

    End Sub

    ''' <summary>
    ''' In modification mode this depends on _RowModif having been loaded; a missing row would fail
    ''' here.
    ''' </summary>
    Private Sub UniteOeuvre_Modifier_Row()

        _RowModif.Item(_ColonneLibelle) = txt_Lib.BoxText

    End Sub

    Private Function UniteOeuvre_Row_Modifie() As Boolean

        ' Compares the stored value with the untrimmed box text: stored "Heure" against "Heure "
        ' counts as a change and triggers the question, and validation then trims it.
        If _RowModif.Item(_ColonneLibelle) <> txt_Lib.BoxText Then
            Return True
        End If

        Return False

    End Function

#End Region

End Class
