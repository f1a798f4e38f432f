' Sets up a user options dialog with a side menu of configuration pages: general settings,
' spreadsheet export, and a page for the current planning when one is open. Choosing a menu index
' builds the matching configuration control, and the constructor shows the general page first. On
' save, each loaded control writes its settings in turn and the save stops at the first failure.
' After that, planning preferences and global user settings are persisted and the dialog is marked
' as saved.
Option Explicit On

Imports DirectPlanning.AppLayer
Imports DirectPlanning.Tools

Public Class frmConfigOptionsUtilisateur
    Inherits frmAdvConfigRoot

#Region "Déclarations "
    ''' <summary>
    ''' Menu indexes returned by _oMenuListe.Add; f_Creation_Controle compares against them to pick
    ''' which control to build.
    ''' </summary>
    Private _intMenuGeneral As Integer
    Private _intMenuExcel As Integer
    Private _intMenuPlanning As Integer
#End Region

#Region "Constructeur"
    Public Sub New(ByRef p_obag As claBag, ByRef p_oPlanning As ClaAppPlanning)

        MyBase.New(p_obag)

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        ' Taille panneau
        Me.pnlListe.Width = 250

        ' mémorisation des informations
        _oPlanning = p_oPlanning


        ' initialisation des menus
        Dim oMenu As MenuItem

        oMenu = New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#1540", "Général"))
        _intMenuGeneral = _oMenuListe.Add(oMenu)
        ' Sélectionner par défaut la première ligne de menu
        Me._oMenuListe.ListeElement(_intMenuGeneral).Actif = True

        oMenu = New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#1559", "Export vers tableur"))
        _intMenuExcel = _oMenuListe.Add(oMenu)

        ' The planning page is added only for an open planning; otherwise _intMenuPlanning keeps
        ' its default of 0.
        If _oPlanning IsNot Nothing Then
            If _oPlanning.Est_Ouvert = True Then
                oMenu = New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#3271", "Pour ce planning"))
                _intMenuPlanning = _oMenuListe.Add(oMenu)
            End If
        End If

        ' Charger le premier contrôle de configuration.
        Me.f_Creation_Controle(_intMenuGeneral)

        ' Set only after the first page has been built.
        _FormulaireCharge = True

        oMenu = Nothing

    End Sub
#End Region

#Region "Localisation"
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()
    End Sub
#End Region

#Region "Gestion des évènements"

    Protected Overrides Function Formulaire_Sauvegarder(ByVal p_Planning As ClaAppPlanning) As Boolean
        ' Reset first so that an early return on a failed control leaves the dialog marked as not
        ' saved.
        Me._SaisieEnregistree = False


        Dim oControle As ctlConfigBase
        For Each oControle In Me._olstConfigControles.Values
            ' The type check is exact. Planning pages save against the current user, and that
            ' user's management class is written straight after. Every other page saves with the
            ' planning alone.
            If oControle.GetType() Is GetType(ctlConfigOptionsPlanning) Then
                With CType(oControle, ctlConfigOptionsPlanning)
                    If Not .Controle_Sauvegarder(p_Planning, p_Planning.Utilisateur_Courant) Then
                        Return False
                    Else
                        p_Planning.Utilisateur_Courant.ClasseGestion.Enregistrer()
                    End If
                End With
            Else ' Cas des contrôles de configuration Générale et Excel.
                ' The first control that refuses to save ends the loop, so later controls,
                ' planning preferences and global settings are not written.
                If Not oControle.Controle_Sauvegarder(p_Planning) Then
                    Return False
                End If
            End If
        Next

        ' Planning-level writes are skipped when no planning is given, but the global user
        ' settings below are saved in both cases.
        If p_Planning IsNot Nothing Then
            p_Planning.f_Dataset_Ressource_Modifier(False)
            ' Enregistrer les préférences utilisateur
            p_Planning.EnregistrerPreferencesUtilisateur()
        End If

        ' Enregistrer les préférences utilisateur
        _oBag.UserGlobalSettings.Save()

        Me._SaisieEnregistree = True
        Return True

    End Function

    ' Récupère le titre formaté à positionner sur la form
    Protected Overrides Function GetTitre() As String
        ' Code_Localisation is the resource key and Titre the fallback text.
        Return _oBag.Local.GetText(My.Resources.ID_RES, Code_Localisation, Titre)
    End Function

#End Region

#Region "Affichage des controles"
    Protected Overrides Function f_Creation_Controle(ByVal p_index As Integer) As Boolean
        Dim bRet As Boolean = True

        ' Layout is suspended on the form and the split container while the new control is created
        ' and shown, then resumed in reverse order.
        Me.SuspendLayout()
        Me.splContenu.SuspendLayout()

        Select Case p_index
            Case Me._intMenuGeneral
                bRet = Me.f_AfficheControle(p_index, New ctlConfigOptionsGeneral(_oBag))
            Case Me._intMenuExcel
                bRet = Me.f_AfficheControle(p_index, New ctlConfigOptionsExcel(_oBag))
            Case Me._intMenuPlanning
                ' The planning control is loaded with the current user's data before it is shown.
                Dim ctl As New ctlConfigOptionsPlanning(_oBag)
                ctl.Controle_Charger(_oPlanning, _oPlanning.Utilisateur_Courant)
                bRet = Me.f_AfficheControle(p_index, ctl)
        End Select

        Me.splContenu.ResumeLayout()
        Me.ResumeLayout()

        Return bRet
    End Function
#End Region

End Class
