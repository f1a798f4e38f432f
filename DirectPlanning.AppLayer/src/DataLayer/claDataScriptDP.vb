Imports System.IO
Imports CalreVo.Data

Namespace DirectPlanning.DataLayer

    ''' <summary>
    ''' Scripts des bases DirectPlanning sur la connexion donnée (DataConnection) : création,
    ''' suppression et nouveau nom d'une base (connexion sur master), création de sa structure
    ''' (par claDataScript, à partir du fichier de structure livré avec le programme), écriture
    ''' d'un mode d'affichage. Chaque opération réussie avance la progression (AddProgression).
    ''' </summary>
    Public Class claDataScriptDP
        Inherits claDataScript

#Region "Variables"

        ' Structure des bases (tables, colonnes et clés), relative au dossier du programme
        Private Shared ReadOnly cst_FICHIER_STRUCTURE As String = Path.DirectorySeparatorChar & Path.Combine("DataInitServer", "Structure", "DirectPlanning.xml")

#End Region

#Region "Evènements"

        ' Les évènements de claDataScript ne peuvent être levés que par elle
        Public Event AddProgression()

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' Script des bases du programme de p_oBag ; le fichier de structure doit être livré dans
        ''' le dossier du programme.
        ''' </summary>
        Public Sub New(ByVal p_oBag As claBag)
            MyBase.New()
            Fichier_Modele = cst_FICHIER_STRUCTURE
        End Sub

#End Region

#Region "Bases"

        ''' <summary>
        ''' Crée la base vide p_strNomBase sur le serveur de la connexion (master).
        ''' </summary>
        Public Overrides Function Creation_Base(ByVal p_strNomBase As String) As Boolean
            Return f_Executer(claRequete.Creation_Base(p_strNomBase), DataConnection)
        End Function

        ''' <summary>
        ''' Supprime la base p_strNomBase du serveur de la connexion (master).
        ''' </summary>
        Public Function Suppression_Base(ByVal p_strNomBase As String) As Boolean
            Return f_Executer(claRequete.Suppression_Base(p_strNomBase), DataConnection)
        End Function

        ''' <summary>
        ''' Donne le nom p_strNouveauNom à la base p_strNomBase (connexion sur master).
        ''' </summary>
        Public Function Renommer_Base(ByVal p_strNomBase As String, ByVal p_strNouveauNom As String) As Boolean
            Return f_Executer(claRequete.Renommer_Base(p_strNomBase, p_strNouveauNom), DataConnection)
        End Function

        ''' <summary>
        ''' Ecrit le mode d'affichage p_oMode dans la base de p_oConnexion (celle du script si
        ''' Nothing).
        ''' </summary>
        Public Function Creation_Mode_Affichage(ByVal p_oConnexion As claDataConnection, ByVal p_oMode As dsModeAffichage.MODE_AFFICHAGERow) As Boolean
            Return f_Executer(claRequete.Insertion(p_oMode.Table), If(p_oConnexion, DataConnection), p_oMode)
        End Function

        Private Function f_Executer(ByVal p_oRequete As claRequete, ByVal p_oConnexion As claDataConnection, Optional ByVal p_oLigne As DataRow = Nothing) As Boolean
            If Not p_oRequete.Executer(p_oConnexion, p_oLigne) Then
                LastError = p_oRequete.ErrorMsg
                Return False
            End If
            LastError = String.Empty
            RaiseEvent AddProgression()
            Return True
        End Function

#End Region

    End Class

End Namespace
