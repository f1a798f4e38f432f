Imports DirectPlanning.AppLayer

Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm

#Region "Chargement"

    ''' <summary>
    ''' Vrai tant qu'un chargement tient la fenêtre principale gelée (Formulaire_Geler_Application) :
    ''' Main garde l'écran de démarrage jusque-là.
    ''' </summary>
    Public ReadOnly Property Load_UserControl() As Boolean
        Get
            Return _Application_Gelee
        End Get
    End Property

#End Region

#Region "Mise en évidence (ruban)"

    ''' <summary>
    ''' Cible du délégué _dMiseEnEvidence : met en évidence le bouton du ruban sur le fil de
    ''' l'interface (Affiche_MiseEnEvidence).
    ''' </summary>
    Private Sub SetMiseEnEvidence(ByVal p_MiseEnEvidence As Object)
        ' Le délégué (dStatut) est déclaré sur eTabEtat : la valeur reçue est une eMiseEnEvidence
        f_Affiche_MiseEnEvidence(CType(p_MiseEnEvidence, eMiseEnEvidence))
    End Sub

#End Region

#Region "Mise à jour"

    ''' <summary>
    ''' Recherche d'une mise à jour en tâche de fond (option AutoCheckUpdate) : avec
    ''' p_blnAfficheTT, une version plus récente est signalée par une bulle. Rend Vrai si une
    ''' version plus récente existe.
    ''' </summary>
    Private Function Action_Rechercher_Mise_A_Jours_2(ByVal p_blnAfficheTT As Boolean) As Boolean
        Dim l_oVersion As New Version
        Return Recherche_Mise_A_Jour(p_blnAfficheTT, l_oVersion)
    End Function

#End Region

End Class
