' Shows, for one year, which week type each resource's calendar assigns to every week, in a grid
' with one row per week and two columns per resource. Initialisation first builds a Liste_Semaine
' table inside dsCalendrier, then binds the grid to it, then fills one row per week by querying a
' claAppGestionCalendrier loaded for each resource. Each resource gets a visible code column and a
' hidden _SEM label column. It also gets a DataRelation with that same _SEM name, linking the code
' to SEMAINE_TYPE so the grid can colour cells from COULEUR. The table and its relations are
' removed from the planning's dataset before each rebuild and when the form closes.
Imports CalreVo.Controls

Public Class frmCalendrier


    Private _oBag As claBag
    Private _oPlanning As AppLayer.ClaAppPlanning
    Private _oDtSource As DataTable
    ''' <summary>
    ''' Loaded calendars keyed by COD_RESSOURCE; an entry is added only when its calendar loads, and
    ''' later loads skip codes already present.
    ''' </summary>
    Private _olstClaCalendrier As Dictionary(Of String, claAppGestionCalendrier)
    Private _blnActualisePlanning As Boolean ' Pour savoir s'il faut actualiser le planning
    ''' <summary>
    ''' Swatch images keyed by week type code, consulted by f_Creation_Couleur_Semaine before
    ''' painting a new one.
    ''' </summary>
    Private _olstCouleurSemaine As Dictionary(Of String, Image)

    ''' <summary>
    ''' Only stores the shared objects and creates empty caches; the table and grid are built later
    ''' by Formulaire_Configurer.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByVal p_oPlanning As AppLayer.ClaAppPlanning)

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        _oBag = p_oBag
        _oPlanning = p_oPlanning
        _olstClaCalendrier = New Dictionary(Of String, claAppGestionCalendrier)
        _olstCouleurSemaine = New Dictionary(Of String, Image)

        _blnActualisePlanning = False

    End Sub

    Public ReadOnly Property Actualise_Planning() As Boolean
        Get
            Return _blnActualisePlanning
        End Get
    End Property

    ''' <summary>
    ''' Detaches Liste_Semaine and its _SEM relations from the planning's dsCalendrier before the
    ''' base closing logic runs, so the dataset does not keep this form's table.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' Virer la datatable du dataset si nécessaire
        f_remove_DataTable_Liste_Semaine()

        MyBase.OnClosing(e)

    End Sub


    '----------------------------------------------------------------------------------------------
    ' Spécifs de la classe
    '----------------------------------------------------------------------------------------------

#Region "Spécifs de la classe"

#End Region


    '----------------------------------------------------------------------------------------------
    ' Gestion du formulaire
    '----------------------------------------------------------------------------------------------

#Region "Gestion du formulaire"

    ''' <summary>
    ''' Runs initialisation, then localisation, and returns True.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_ModeSaisie As eModeSaisie) As Boolean

        Formulaire_Initialiser()
        Formulaire_Localiser()

        Return True

    End Function

    ''' <summary>
    ''' Order matters: the year must be set before f_Remplit_DataTable reads it, and the table must
    ''' be in dsCalendrier before the grid binds to the Liste_Semaine member and adds columns named
    ''' after its fields.
    ''' </summary>
    Private Sub Formulaire_Initialiser()

        txt_Annee.Value = Now.Year

        f_Construire_Dataset()
        f_Configurer_Grille()
        f_Remplit_DataTable()

    End Sub

    Private Sub Formulaire_Localiser()



    End Sub

#End Region

    '----------------------------------------------------------------------------------------------
    ' Fonctions privées
    '----------------------------------------------------------------------------------------------

#Region "Fonctions privées"

    ''' <summary>
    ''' Builds one Liste_Semaine row per week of the chosen year, from the calendar's first day up
    ''' to the year boundary, with the week number, dd/MM labels, and the week type code and label
    ''' for every loaded resource calendar.
    ''' </summary>
    Private Sub f_Remplit_DataTable()

        Dim _olocCalendrier As claAppGestionCalendrier = New claAppGestionCalendrier(_oBag, _oPlanning)

        Dim _Annee, _Annee_FIN As Int16
        Dim _dtDebut, _dtFin As Date
        Dim _Num_Sem As Integer = 1
        Dim _Libelle_Du, _Libelle_Au As String
        Dim _Row As DataRow
        Dim _oItem As Windows.Forms.ListViewItem

        Dim _COD_CALENDRIER As String

        _oItem = Nothing

        ' _Annee_FIN is the following year, used to get the week number of an end date that spills
        ' past the year.
        _Annee = Convert.ToInt16(txt_Annee.Value)
        _Annee_FIN = Convert.ToInt16(_Annee + 1)

        ' Charger les calendriers des machines
        f_Chargement_Calendriers()

        ' Boucler sur les semaines de l'année
        _dtDebut = _olocCalendrier.Get1stDayOfYear(_Annee)
        ' The call is used to set _Num_Sem for the first week start; the loop then counts up from
        ' that value.
        _olocCalendrier.GetWeekOfYear(_dtDebut, _Num_Sem, _Annee)
        While True

            ' Libellés
            _Libelle_Du = _oBag.Local.Format(_dtDebut, "dd/MM")
            ' A first week starting in the previous year gets that year appended to its Du label.
            If _dtDebut.Year <> _Annee Then _Libelle_Du &= " " & _dtDebut.Year.ToString
            _dtFin = _dtDebut.AddDays(6)
            _Libelle_Au = _oBag.Local.Format(_dtFin, "dd/MM")
            ' When the week ends in the next year, the Au label gets that year, and the end date's
            ' week number decides what happens. If it is week 1 of the next year, the loop stops
            ' without adding a row. Example: a week from 29/12 to 04/01 whose end falls in week 1
            ' is dropped. Otherwise the row is kept, and the next start, which is already in the
            ' new year, ends the loop below.
            If _dtFin.Year <> _Annee Then
                _Libelle_Au &= " " & _dtFin.Year.ToString

                ' Récupérer le num de semaine de _ddFin, si c'est 1 alors fin de boucle
                _olocCalendrier.GetWeekOfYear(_dtFin, _Num_Sem, _Annee_FIN)
                If _Num_Sem = 1 Then
                    Exit While
                End If
            End If


            ' Remplir l'enregistrement
            _Row = _oDtSource.NewRow()
            _Row("Date") = _dtDebut
            _Row("Num_Sem") = _Num_Sem
            _Row("Du") = _Libelle_Du
            _Row("Au") = _Libelle_Au

            ' Récupérer les enregistrements de semaine
            For Each _COD_CALENDRIER In _olstClaCalendrier.Keys

                Dim oRessource As claAppGestionCalendrier

                oRessource = _olstClaCalendrier.Item(_COD_CALENDRIER)
                If oRessource.EstCharger Then
                    If oRessource.Annees.SetAnneeCourante(_Annee) Then
                        ' Priority: an active exceptional week, then an active weekly type, else
                        ' the year's annual week type, which is also used when the week is not
                        ' found. The code goes in the resource column and the label in its _SEM
                        ' column.
                        If oRessource.Semaines.Find(_dtDebut) Then
                            If oRessource.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = True Then
                                _Row(_COD_CALENDRIER) = oRessource.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE
                                _Row(_COD_CALENDRIER & "_SEM") = oRessource.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.LIB_SEMAINE_TYPE
                            ElseIf oRessource.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True Then
                                _Row(_COD_CALENDRIER) = oRessource.Semaines.Enregistrement.COD_SEMAINE_TYPE_HEBDO
                                _Row(_COD_CALENDRIER & "_SEM") = oRessource.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.LIB_SEMAINE_TYPE
                            Else

                                ' Calendrier généré par le backoffice : assignation de la semaine type annuelle
                                _Row(_COD_CALENDRIER) = oRessource.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE
                                _Row(_COD_CALENDRIER & "_SEM") = oRessource.Annees.Enregistrement.SEMAINE_TYPERow.LIB_SEMAINE_TYPE
                            End If

                        Else

                            ' Calendrier généré par le backoffice : assignation de la semaine type annuelle
                            _Row(_COD_CALENDRIER) = oRessource.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE
                            _Row(_COD_CALENDRIER & "_SEM") = oRessource.Annees.Enregistrement.SEMAINE_TYPERow.LIB_SEMAINE_TYPE
                        End If
                    Else
                        ' When the calendar cannot select the year, both cells are blanked.
                        _Row(_COD_CALENDRIER) = ""
                        _Row(_COD_CALENDRIER & "_SEM") = ""
                    End If

                End If

            Next

            _oDtSource.Rows.Add(_Row)

            ' Cumuler le compte des semaines et passer à la semaine suivante
            _dtDebut = _dtFin.AddDays(1)
            ' Simple increment; _Num_Sem only changes otherwise where GetWeekOfYear is called at
            ' the year boundary.
            _Num_Sem = _Num_Sem + Convert.ToInt16(1)

            ' Test de sortie de boucle
            If _dtDebut.Year <> _Annee Then
                Exit While
            End If

        End While

    End Sub

    ''' <summary>
    ''' Loads only resources not already cached; a resource whose calendar fails to load stays
    ''' uncached and is tried again on the next call.
    ''' </summary>
    Private Sub f_Chargement_Calendriers()

        ' Charger les autres calendriers
        For Each oRssRow As dsRessource0.RESSOURCERow In _oPlanning.dsRessource.RESSOURCE
            Dim oCalRes As claAppGestionCalendrier

            If _olstClaCalendrier.ContainsKey(oRssRow.COD_RESSOURCE) = False Then
                oCalRes = New claAppGestionCalendrier(_oBag, _oPlanning)
                If oCalRes.Charger(oRssRow.COD_CALENDRIER) Then

                    ' Ajouter le calendrier chargé à la liste des ressources calendrier
                    _olstClaCalendrier.Add(oRssRow.COD_RESSOURCE, oCalRes)

                End If

            End If
        Next

    End Sub

    Private Sub f_Configurer_Grille()

        Dim _VSColumn As VSDataGridViewColumn
        Dim p_oSemList As New List(Of VSDataGridViewItemDataSource)

        ' Grille
        Grille_Semaine.Datasource = _oPlanning.dsCalendrier
        Grille_Semaine.DataMember = "Liste_Semaine"

        ' Propriétés diverses
        Grille_Semaine.AllowUserToOrderColumns = False
        Grille_Semaine.SelectionMode = DataGridViewSelectionMode.CellSelect
        Grille_Semaine.ReadOnly = False

        ' Remplir la liste des semaines
        f_Remplit_Liste_Semaines(p_oSemList)

        ' Ajout de la colonne Date
        _VSColumn = Grille_Semaine.AddColumn("Date", "Date", eTextBoxColumnType.tctDate, eDataGridViewTypeSaisie.Manuel, 0, True, Nothing, 1)
        _VSColumn.TextAlignment = StringAlignment.Near
        _VSColumn.Frozen = True
        _VSColumn.Visible = False
        _VSColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        _VSColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        ' Ajout de la colonne Sem
        _VSColumn = Grille_Semaine.AddColumn("Sem", "Num_Sem", eTextBoxColumnType.tctLongValue, eDataGridViewTypeSaisie.Manuel, 25, True, Nothing, 1)
        _VSColumn.TextAlignment = StringAlignment.Center
        _VSColumn.Frozen = True
        _VSColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        _VSColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        ' Ajout de la colonne Du
        _VSColumn = Grille_Semaine.AddColumn("Du", "Du", eTextBoxColumnType.tctSimpleText, eDataGridViewTypeSaisie.Manuel, 40, True, Nothing, 1)
        _VSColumn.TextAlignment = StringAlignment.Near
        _VSColumn.Frozen = True
        _VSColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        _VSColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        ' Ajout de la colonne Au
        _VSColumn = Grille_Semaine.AddColumn("Au", "Au", eTextBoxColumnType.tctSimpleText, eDataGridViewTypeSaisie.Manuel, 40, True, Nothing, 1)
        _VSColumn.TextAlignment = StringAlignment.Near
        _VSColumn.Frozen = True
        _VSColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        _VSColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        ' Resources are added in ORDRE order, as the table columns are. Each gets a visible code
        ' column offering the week list and a hidden _SEM column holding the label.
        For Each p_oRessource As dsRessource0.RESSOURCERow In _oPlanning.dsRessource.RESSOURCE.Select("", "ORDRE", DataViewRowState.CurrentRows)
            _VSColumn = Grille_Semaine.AddColumn(p_oRessource.COD_RESSOURCE, p_oRessource.COD_RESSOURCE, eTextBoxColumnType.tctSimpleText, eDataGridViewTypeSaisie.TypeSaisie1A, 100, False, p_oSemList, 1)
            _VSColumn.BackgroundColorType = VSDataGridViewBackGroundColorType.BlcOneColor
            _VSColumn.BackgroundColorReference = VSDataGridViewBackGroundColorReference.BlcCellule
            ' Cell colour is looked up through the relation named COD_RESSOURCE_SEM, whose parent
            ' SEMAINE_TYPE row supplies COULEUR.
            _VSColumn.BackGroundColorRelationReference = p_oRessource.COD_RESSOURCE & "_SEM"
            _VSColumn.BackgroundColorFieldReference = "COULEUR"
            _VSColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            _VSColumn.AllowUserInput = False
            _VSColumn = Grille_Semaine.AddColumn(p_oRessource.LIB_RESSOURCE, p_oRessource.COD_RESSOURCE & "_SEM", eTextBoxColumnType.tctSimpleText, eDataGridViewTypeSaisie.TypeSaisie1A, 150, True, p_oSemList, 1)
            _VSColumn.Visible = False
            _VSColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

    End Sub

    ''' <summary>
    ''' Fills the choice list from week types whose category is eCategorieSemaine.Ouvee only. Each
    ''' item carries the code as value, a "code : label" text and a colour swatch.
    ''' </summary>
    Private Sub f_Remplit_Liste_Semaines(ByRef p_List As List(Of VSDataGridViewItemDataSource))

        Dim Image As Image

        For Each p_oSemaine As dsCalendrier.SEMAINE_TYPERow In _oPlanning.dsCalendrier.SEMAINE_TYPE

            If p_oSemaine.CATEGORIE_SEMAINE_TYPE = eCategorieSemaine.Ouvee Then

                Image = f_Creation_Couleur_Semaine(p_oSemaine.COD_SEMAINE_TYPE, p_oSemaine.COULEUR)
                p_List.Add(New VSDataGridViewItemDataSource(p_oSemaine.COD_SEMAINE_TYPE, p_oSemaine.COD_SEMAINE_TYPE & " : " & p_oSemaine.LIB_SEMAINE_TYPE, Image, "", -1))

            End If

        Next

    End Sub


    ''' <summary>
    ''' Returns the cached swatch for the code when there is one; otherwise it paints a 16x16 bitmap
    ''' in the given colour. Color.FromArgb reads the Int32 as ARGB, so &amp;HFF00FF00 gives an
    ''' opaque green square.
    ''' </summary>
    Private Function f_Creation_Couleur_Semaine(ByVal p_Code As String, ByVal p_Couleur As Int32) As Image

        Dim Image As Image = New Bitmap(16, 16)
        Dim g As Graphics

        If _olstCouleurSemaine.ContainsKey(p_Code) Then Return _olstCouleurSemaine.Item(p_Code)

        g = Graphics.FromImage(Image)

        Using oBrush As New SolidBrush(Color.FromArgb(p_Couleur))
            g.FillRectangle(oBrush, New Rectangle(0, 0, 16, 16))
        End Using

        g.Flush()
        g.Dispose()

        Return Image

    End Function

    ''' <summary>
    ''' Creates Liste_Semaine with four fixed columns plus a code/label column pair per resource,
    ''' and links each code column to SEMAINE_TYPE through a relation the grid uses for colours.
    ''' </summary>
    Private Sub f_Construire_Dataset()

        Dim p_lstRelation As New List(Of DataRelation)
        Dim p_oRelation As DataRelation

        ' Construction du dataset
        _oDtSource = New DataTable("Liste_Semaine")

        ' Virer la datatable du dataset si nécessaire
        f_remove_DataTable_Liste_Semaine()

        ' Ajout au dataset
        _oPlanning.dsCalendrier.Tables.Add(_oDtSource)

        ' Ajout des colonnes nécessaires
        _oDtSource.Columns.Add("Date", GetType(Date))
        _oDtSource.Columns.Add("Num_Sem", GetType(Int32))
        _oDtSource.Columns.Add("Du", GetType(String))
        _oDtSource.Columns.Add("Au", GetType(String))

        ' Ajout des colonnes de ressources et boucle pour créer les datarelations
        For Each p_oRessource As dsRessource0.RESSOURCERow In _oPlanning.dsRessource.RESSOURCE.Select("", "ORDRE", DataViewRowState.CurrentRows)

            _oDtSource.Columns.Add(p_oRessource.COD_RESSOURCE, GetType(String))
            _oDtSource.Columns.Add(p_oRessource.COD_RESSOURCE & "_SEM", GetType(String))
            ' Labels are capped at 250 characters.
            _oDtSource.Columns.Item(p_oRessource.COD_RESSOURCE & "_SEM").MaxLength = 250

            ' The relation is named like the hidden label column. Its parent is
            ' SEMAINE_TYPE.COD_SEMAINE_TYPE and its child is the resource code column.
            ' createConstraints is False, so codes with no matching week type raise no constraint
            ' errors.
            p_lstRelation.Add(New DataRelation(p_oRessource.COD_RESSOURCE & "_SEM", _oPlanning.dsCalendrier.SEMAINE_TYPE.COD_SEMAINE_TYPEColumn, _oDtSource.Columns.Item(p_oRessource.COD_RESSOURCE), False))

        Next

        ' Ajout des relations au dataset
        For Each p_oRelation In p_lstRelation
            _oPlanning.dsCalendrier.Relations.Add(p_oRelation)
        Next

    End Sub

    ''' <summary>
    ''' Acts only when the table exists. It removes every relation in dsCalendrier whose name ends
    ''' in _SEM, not only this table's, and does so before removing the table, which ADO.NET refuses
    ''' while a relation still uses it.
    ''' </summary>
    Private Sub f_remove_DataTable_Liste_Semaine()

        ' Virer la datatable du dataset si nécessaire
        If _oPlanning.dsCalendrier.Tables.Contains("Liste_Semaine") Then

            ' Virer les relations crées précédemment
            For Index As Integer = _oPlanning.dsCalendrier.Relations.Count - 1 To 0 Step -1

                Dim p_oRelation As DataRelation = _oPlanning.dsCalendrier.Relations.Item(Index)

                If p_oRelation.RelationName.EndsWith("_SEM") Then

                    If _oPlanning.dsCalendrier.Relations.CanRemove(p_oRelation) Then
                        _oPlanning.dsCalendrier.Relations.Remove(p_oRelation)
                    End If

                End If

            Next

            _oPlanning.dsCalendrier.Tables.Remove("Liste_Semaine")
        End If
    End Sub

#End Region


    '----------------------------------------------------------------------------------------------
    ' Evènements
    '----------------------------------------------------------------------------------------------

#Region "Evènements"

    Private Sub txt_Annee_LeftButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Annee.LeftButtonClick

    End Sub

    Private Sub txt_Annee_RightButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Annee.RightButtonClick

    End Sub

    ''' <summary>
    ''' Clicking a fixed column (index 0 to 3) of a data row selects every resource cell of that
    ''' row; header clicks have RowIndex -1 and are ignored.
    ''' </summary>
    Private Sub Grille_Semaine_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grille_Semaine.CellClick

        If e.RowIndex >= 0 AndAlso e.ColumnIndex <= 3 Then

            Grille_Semaine.ClearSelection()
            For Index As Int32 = 4 To Grille_Semaine.ColumnCount - 1
                Grille_Semaine.Rows(e.RowIndex).Cells(Index).Selected = True
            Next

        End If

    End Sub

    Private Sub Grille_Semaine_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grille_Semaine.CellValueChanged

    End Sub

#End Region

    ''' <summary>
    ''' Adds one item naming the clicked area: cell, column header or row header; other hit types
    ''' add nothing.
    ''' </summary>
    Private Sub Grille_Semaine_MenuContextuel(ByVal sender As Object, ByVal e As CalreVo.Controls.VSDataGridViewContextMenuEventArg) Handles Grille_Semaine.ContextMenuShow

        Select Case e.TypeElement
            Case DataGridViewHitTestType.Cell
                e.ContextMenu.Items.Add("Cellules")

            Case DataGridViewHitTestType.ColumnHeader
                e.ContextMenu.Items.Add("Colonne Header")

            Case DataGridViewHitTestType.RowHeader
                e.ContextMenu.Items.Add("Row Cellules")

        End Select

    End Sub

End Class
