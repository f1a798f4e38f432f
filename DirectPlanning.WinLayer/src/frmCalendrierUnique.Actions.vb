' Event handlers for the single-calendar form, plus a small holder class for the currently
' selected week and day. Most handlers pass the click straight to the form's f_Action_ and f_Menu_
' routines, which do the real work. Both buttons of the annual-week field key on the same annual
' week code, built from the single calendar's code and _oAnneeCourante. The day-type edit path
' first commits any pending grid edit, then reads the selection from _sDetailSemaineCourante (a
' sDetailSemaineUnique). The legend popup lists the colour code used by the grid.
#Region " Imports "

Imports System.Windows.Forms
Imports CalreVo.Controls
Imports System.Data
Imports CalreVo.Utils
Imports CalreVo.Vst
Imports CalreVo.Vst.Resources

#End Region
  
Partial Public Class frmCalendrierUnique
  Inherits System.Windows.Forms.Form

#Region " Descripteurs "

  ' ---------------------------------------------------------
  ' LES CONTROLEURS
  ' ---------------------------------------------------------

#End Region

#Region " Grille "
#End Region

#Region " SemaineDetail"

#End Region

#Region " Filtrage sur la combo "
  Private Sub txt_Calendrier_Demande_Filtrage(ByRef sender As Object, ByRef e As CalreVo.Controls.VsCodeLibellePicker.eventCodeLibelleFiltrage) Handles txt_Calendrier.Demande_Filtrage


  End Sub

#End Region

#Region " OnClick Barre d'outils CRUD Calendrier "


  Private Sub txt_Calendrier_Selection(ByRef sender As Object, ByVal e As System.EventArgs) Handles txt_Calendrier.Selection

  End Sub


#End Region

#Region " OnClick Barre d'outils SemAnnuelle "


  Private Sub txt_SemaineAnnuelle_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SemaineAnnuelle.RightButtonClick
    Dim l_param As String

    ' Looks up the annual week type for the single calendar and the current year. The modify menu
    ' opens only when the picker, called in mode 1, returns True.
    l_param = _oCtrlCalendriers.getCodeSemaineAnnuelle(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante)
    If f_Affiche_Picker_Semaine_Type(l_param, 1) = True Then
      f_Menu_Modifier_Semaine_Type_Annuelle(l_param)
    End If

  End Sub
#End Region

#Region " OnClick Detail Semaine Modif "

  Private Sub txt_SemaineAnnuelle_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SemaineAnnuelle.LeftButtonClick
    ' Opens the detail view for the same annual week code the right button uses, without going
    ' through the picker first.
    f_Action_Detail_Visu_Semaine_Type(_oCtrlCalendriers.getCodeSemaineAnnuelle(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante))

  End Sub
  Private Sub pic_SemaineHebomadaire_Efface_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_SemaineHebomadaire_Efface.Click
    f_Action_Efface_Semaine_Type()

  End Sub

  Private Sub pic_JourType_Modif_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_JourType_Modif.Click
    ' Moving focus off the grid and calling EndEdit commits any cell still being edited, so
    ' f_Rafraichir_Detail reads the final values into _sDetailSemaineCourante.
    txt_JourType.Select()
    Me.gri_Calendrier.EndEdit()
    f_Rafraichir_Detail()
    ' Efface sets intNumSemaines to -1, so this guard skips the edit when no week is selected.
    If _sDetailSemaineCourante.intNumJour <> -1 AndAlso _
       _sDetailSemaineCourante.intNumSemaines <> -1 Then
      f_Action_Detail_Ajout_Modif_Horaire_Type(_sDetailSemaineCourante.intNumJour)
    End If
  End Sub

  Private Sub txt_SemaineHebdomadaire_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SemaineHebdomadaire.RightButtonClick
    f_Action_Detail_Ajout_Modif_Semaine_Hebdomadaire()
  End Sub


#End Region


#Region "Copier-Effacer"

  Private Sub btn_CopierVers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_CopierVers.Click
    f_Action_Copier_Calendrier_Vers()
  End Sub


#End Region

#Region "Efface Semaine Type  "

  Private Sub pic_Efface_Annuelle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Efface_Annuelle.Click
    f_Action_Efface_Semaine_Type_Annuelle()
  End Sub

#End Region

#Region " Barre d'outils Boutons de gestions "

  Private Sub btn_ts_Actions_Export_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Export.ButtonClick
    Action_Exporte(eTypeExportFichier.Excel)
  End Sub

#End Region

#Region " GESTION DE LA BARRE DE PROGRESSION  "
  ' ====================================================================
  '  GESTION DE LA BARRE DE PROGRESSION 
  ' ====================================================================
  Private Sub gri_Calendrier_ProcessingStep(ByVal sender As Object, ByRef e As CalreVo.Controls.VSProcessingStepEventArgs) Handles gri_Calendrier.ProcessingStep
    ' Each grid processing step checks for a stop request first; setting e.Cancel stops the grid's
    ' processing instead of updating the bar.
    If _oBag.Progression.ArretDemande Then
      e.Cancel = True
    Else
      _oBag.Progression.ModifierProgression1(e.StepPourcent, e.StepText)
    End If
  End Sub

#End Region

#Region " Legende "
  Private Sub tsb_Legende_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsb_Legende.Click
    ' Each GetText call takes the resource id, a text key and a fallback text.
    Dim l_PopupTitre As New frmPopUpMessage(String.Empty, _
                                            _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3210", "Légende des couleurs de la grille"), _
                                            eTypePopUpMessage.Popup)

    Dim l_oLabel As Label
    Dim l_Point As Point

    'Texte
    l_oLabel = l_PopupTitre.AddText(_oBag.Local.GetText(CInt(My.Resources.ID_RES), _
                                                        "_#3218", _
                                                        "Jour type imposé ou exceptionnel"), False, -1)
    ' The three label styles mirror the grid's colour code: bold black for imposed or exceptional
    ' days, plain black for days inherited from the imposed weekly week, and dark gray for days
    ' inherited from the annual week.
    l_oLabel.ForeColor = Color.Black
    l_oLabel.BackColor = Color.White
    l_oLabel.Font = New Font(l_oLabel.Font, FontStyle.Bold)

    l_oLabel = l_PopupTitre.AddText(_oBag.Local.GetText(CInt(My.Resources.ID_RES), _
                                                        "_#3219", _
                                                        "Jour type hérité de la semaine type hebdomadaire imposée"), False, -1)
    l_oLabel.ForeColor = Color.Black
    l_oLabel.BackColor = Color.White

    l_oLabel = l_PopupTitre.AddText(_oBag.Local.GetText(CInt(My.Resources.ID_RES), _
                                                        "_#3220", _
                                                        "Jour type hérité de la semaine type annuelle"), False, -1)
    l_oLabel.ForeColor = Color.DarkGray
    l_oLabel.BackColor = Color.White

    ' Right-aligns the popup 2 pixels inside the grid's right edge, just under the main menu. For
    ' example, with gri_Calendrier.Right = 800 and a popup 300 wide, X = 498. PointToScreen is
    ' needed because the popup is a separate top-level form that is positioned in screen
    ' coordinates.
    l_Point.X = gri_Calendrier.Right - l_PopupTitre.Width - 2
    l_Point.Y = tsm_Principal.Bottom + 2
    l_PopupTitre.Location = Me.PointToScreen(l_Point)
    l_PopupTitre.TopMost = True
    l_PopupTitre.Show(Me)

  End Sub

#End Region


End Class

''' <summary>
''' Holds the current week and day selection on the calendar grid, plus the list of days collected
''' for copying.
''' </summary>
Public Class sDetailSemaineUnique
  Public dteDateDebut As Date
  Public dteDatefin As Date
  Public intNumSemaines As Integer
  Public intNumJour As Int16
  Public strCodeSemainehebdo As String
  Public blnSelectionMultiple As Boolean

  Public strCodeJour As String
  Public strTypeJour As String

  Public tabJours As New List(Of sCopieSemaine)
  Public claJour As claAppGestionJour
  Public _SemaineHebdo As claAppGestionSemaine

  Public Sub New()
    tabJours = New List(Of sCopieSemaine)
    Efface()
  End Sub

  ''' <summary>
  ''' Resets everything to the "nothing selected" state: dates go to Date.MinValue, intNumSemaines
  ''' to -1 and intNumJour to 0. claJour is left as it is.
  ''' </summary>
  Public Sub Efface()

    tabJours.Clear()

    dteDateDebut = Date.MinValue
    dteDatefin = Date.MinValue
    intNumSemaines = -1
    intNumJour = 0
    blnSelectionMultiple = False
    strCodeJour = String.Empty
    strTypeJour = String.Empty
    strCodeSemainehebdo = String.Empty
    _SemaineHebdo = Nothing
  End Sub

  ''' <summary>
  ''' Adds one day, keyed by its day number and week date. If an entry with the same pair is already
  ''' in the list, the call does nothing. The calendar code is not part of the key. For example,
  ''' adding (3, D, "A") and then (3, D, "B") keeps only the "A" entry.
  ''' </summary>
  Public Sub Ajoute_Jour(ByVal p_shtJour As Int16, ByVal p_date As Date, ByVal p_strCal As String)

    Dim oNewJour As sCopieSemaine

    With oNewJour
      .dteDateSemaine = p_date
      .strCodeCalendrier = p_strCal
      .shtNumJour = p_shtJour
    End With

    For Each oOldJour As sCopieSemaine In tabJours
      If oOldJour.shtNumJour = oNewJour.shtNumJour AndAlso _
         oOldJour.dteDateSemaine = oNewJour.dteDateSemaine Then
        Return
      End If
    Next
    tabJours.Add(oNewJour)
  End Sub


End Class
