' Declares the state of the main ribbon window: the ribbon buttons, tabs, panels, separators and
' status-bar labels it shows, Win32 message and SetWindowPos flag constants, user32 imports for
' positioning and activating windows, and the objects and flags its logic keeps between calls.
' Controls and helper objects marked WithEvents can have their events bound to methods of this
' class through Handles clauses, so these fields are the shared state those handlers read and
' write. Background work is held as a Task, a System.Timers.Timer and a WMI event watcher, whose
' work or events can run off the UI thread.
Imports System.ComponentModel
Imports System.Management
Imports System.Threading
Imports CalreVo.Kernel
Imports CalreVo.Kernel.Che
Imports DirectPlanning.AppLayer
Imports System.Xml.Serialization
Imports CalreVo.NSemblance.OutilsErp.BaseFactory.Export
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Friend makes each control reachable from any code in the assembly, and WithEvents lets a
    ''' method of this class subscribe to its events with a Handles clause; reassigning such a field
    ''' moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents rbtEdition_Reporter_A_Plusieurs_heures As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEdition_Reporter_A_Plusieurs_Jours As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEdition_Reporter_A_Plusieurs_Semaines As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEdition_Dupliquer_24h00 As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEdition_Dupliquer_48h00 As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEdition_Dupliquer_1_Sem As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEdition_Dupliquer_2_Sem As System.Windows.Forms.RibbonButton
    Friend WithEvents rspEdition_Dupliquer_Separator_1 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents rbtEdition_Dupliquer_Une_Date As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEdition_Dupliquer_Plusieurs_Heures As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEdition_Dupliquer_Plusieurs_Jours As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEdition_Dupliquer_Plusieurs_Semaines As System.Windows.Forms.RibbonButton
    Friend WithEvents rbt_Selectionner As System.Windows.Forms.RibbonButton
    Friend WithEvents rbt_Planifier_Taches As System.Windows.Forms.RibbonButton
    Friend WithEvents rbt_Deplanifier_Taches As System.Windows.Forms.RibbonButton
    Friend WithEvents rbt_Terminer_Taches As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtAller_navigation As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtAller_vue_globale As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonSeparator21 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents rbtPlanification_Sans_Calage As System.Windows.Forms.RibbonButton
    Friend WithEvents rpl_Affichage_Affichage As System.Windows.Forms.RibbonPanel
    Friend WithEvents rbtAffichage_Actualise As System.Windows.Forms.RibbonButton
    Friend WithEvents tss_Message As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tss_Indicateurs As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents rbt_Statut_Journal As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEdition_Dupliquer_Endroit As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtAPropos As System.Windows.Forms.RibbonTab
    Friend WithEvents rbp_APropos As System.Windows.Forms.RibbonPanel
    Friend WithEvents rbt_APropos_Utilisateur As System.Windows.Forms.RibbonButton
    Friend WithEvents rbt_APropos_Documentation As System.Windows.Forms.RibbonButton
    Friend WithEvents rbt_APropos_APropos As System.Windows.Forms.RibbonButton
    Friend WithEvents rbt_APropos_Recherche As System.Windows.Forms.RibbonButton
    Friend WithEvents tss_Affichage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents rbtCalendrier_Echelle As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtCalendriers_Sep As RibbonSeparator
    Friend WithEvents rbtCalendriers_Lots As RibbonButton
    Friend WithEvents rbtCalendriers_Calendrier_Generale As RibbonButton
    Friend WithEvents rbtCalendriers_Calendrier_Detail As RibbonButton
    Friend WithEvents RibbonSeparator1 As RibbonSeparator
    Friend WithEvents RibbonSeparator6 As RibbonSeparator
    Friend WithEvents rtb_Calendrier As RibbonTab
    Friend WithEvents rbsDonness_JF As RibbonSeparator
    Friend WithEvents rbtCalendriers_JF As RibbonButton
    Friend WithEvents ApplicationIdle1 As Winforms.Components.ApplicationIdle
    Friend WithEvents tss_Version As ToolStripStatusLabel

    'Champs de la classe '
    Private Const WM_NCACTIVATE As Integer = &H86
    ''' <summary>
    ''' These values equal the Win32 message identifiers, so they can be compared with Message.Msg
    ''' when overriding WndProc; changing one would stop that message from being recognised.
    ''' </summary>
    Private Const WM_ERASEBKGND As Integer = &H14
    Private Const WM_ACTIVATEAPP As Integer = &H1C
    Private Const WM_ACTIVATE As Integer = &H6
    Private Const WM_POWERBROADCAST As Integer = &H218

    ''' <summary>
    ''' Nom de la liste de rercherche des tâches courantes 
    ''' </summary>
    ''' <remarks></remarks>
    Private Const RECHERCHE_COURANTE As String = "_Dt_RechercheCourante"

    ''' <summary>
    ''' Holding the Task lets the form check whether earlier background work has finished, or wait
    ''' on it, before starting more; it is Nothing until a Task is assigned.
    ''' </summary>
    Private _trhMAJ As Task

    ''' <summary>
    ''' Gestion SetWindowPos 
    ''' </summary>
    ''' <remarks></remarks>
    <Runtime.InteropServices.DllImport("user32.dll")>
    Public Shared Function SetWindowPos(ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As UInteger) As Boolean
    End Function

    ''' <summary>
    ''' ExactSpelling makes the marshaller bind to the exact export name without trying A or W
    ''' suffixes; the CharSet setting has no effect here since neither function takes strings.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32.dll", ExactSpelling:=True, CharSet:=Runtime.InteropServices.CharSet.Auto)>
    Public Shared Function GetActiveWindow() As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("user32.dll", ExactSpelling:=True, CharSet:=Runtime.InteropServices.CharSet.Auto)>
    Public Shared Function SetActiveWindow(ByVal p_Hwnd As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Bit flags for the uFlags argument of SetWindowPos, combined with Or; for example SWP_NOSIZE
    ''' Or SWP_NOMOVE Or SWP_NOACTIVATE gives &amp;H13, which leaves size, position and activation
    ''' unchanged so only the Z-order moves.
    ''' </summary>
    Private Const SWP_NOSIZE As UInteger = &H1
    Private Const SWP_NOMOVE As UInteger = &H2
    Private Const SWP_SHOWWINDOW As UInteger = &H40
    Private Const SWP_NOACTIVATE As UInteger = &H10

    ''' <summary>
    ''' Shared, so the process holds one such reference for all frmMain objects; it stays Nothing
    ''' until assigned.
    ''' </summary>
    Private Shared s_DefInstance As frmMain

    Private _oBag As claBag
    Private _oLocal As ClaLocalisation
    Private _oWinMain As claWinMain
    ''' <summary>
    ''' WithEvents on these objects lets the form react to events they raise; assigning Nothing to
    ''' the field detaches those handlers.
    ''' </summary>
    Private WithEvents _oPlanning As ClaAppPlanning
    Private WithEvents _frmGantt As frmGanttIndus '05082013
    Private _oclaEvidence As claAppEvidence '15092014

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread unless SynchronizingObject is
    ''' set, so code it runs that touches controls must marshal back to the UI thread.
    ''' </summary>
    Private _TimerGeneral As System.Timers.Timer '15072013 Traite les taches pour planifier

    'Pour passer en revue combobox XGantt '15072013

    'Declare la collection qui va contenir les composants du combobox

    Private Const PREFIXE_MENU_DOCRECENTS As String = "mnu_DocRecent_"

    'contextes
    Private _TypeContexte As eTypeContexte
    Private _IndexContexte As Integer

    Private _frmRechercheTaches As frmDetailListeParametrable
    Private _frmListeTaches As frmDetailListeParametrable

    Private WithEvents _claTraitement As claTraitement

    Private _strNotifications As String '27/06/2016

    ''' <summary>
    ''' Boolean fields start False, so each of these flags reads as not set until code assigns it.
    ''' </summary>
    Private _blnTraitementEnCours As Boolean

    Private _blnActionDefaireRefaire As Boolean

    Private _strNomListeRechercheCourante As String

    Private _blnIdle As Boolean

    ''' <summary>
    ''' ManagementEventWatcher delivers EventArrived on a background thread after Start and keeps
    ''' its WMI subscription until Stop is called, so it should be stopped before the form goes
    ''' away.
    ''' </summary>
    Private _eventWatcher As ManagementEventWatcher

    Private _blnAlerteCouleur As Boolean

End Class
