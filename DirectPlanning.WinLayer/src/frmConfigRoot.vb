Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

''' <summary>
''' Base des fenêtres de configuration : OK enregistre la configuration (Formulaire_Saisie_Enregistrer)
''' et ferme la fenêtre, Annuler ou la croix l'abandonnent. Pas de saisie suivante.
''' </summary>
Public Class frmConfigRoot
    Inherits frmDetailRoot

#Region "Déclarations"
    ' Vrai : OK demande confirmation avant d'enregistrer
    Protected _blnConfirmerEnregistrement As Boolean = False
#End Region

#Region "Constructeurs"
    Public Sub New()
        MyBase.New()
        Masque_Suivant = True
    End Sub

    Public Sub New(ByVal p_oBag As claBag)
        Me.New(p_oBag, Nothing)
    End Sub

    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning, Nothing)
        Masque_Suivant = True
    End Sub
#End Region

#Region "Fermeture"
    ''' <summary>
    ''' OK enregistre (avec confirmation si _blnConfirmerEnregistrement) ; la croix abandonne la
    ''' configuration comme Annuler.
    ''' </summary>
    Protected Overrides Function f_Enregistrer_Saisie(ByVal p_Confirmer As Boolean) As Boolean
        If p_Confirmer Then
            Formulaire_Saisie_Abandonner()
            Return True
        End If
        ' Une configuration enregistrée ferme la fenêtre avec OK (frmConfigGenerale ne le note pas)
        If Not Formulaire_Saisie_Enregistrer(_blnConfirmerEnregistrement) Then Return False
        _SaisieEnregistree = True
        Return True
    End Function
#End Region

End Class
