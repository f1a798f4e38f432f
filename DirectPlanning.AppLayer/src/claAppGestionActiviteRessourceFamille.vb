Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'une famille de machines compatibles d'une opération (ACTIVITE_FAMILLE_RESSOURCE
    ''' du planning) : les machines d'une même famille sont interchangeables pour l'opération.
    ''' Chaque opération a au moins sa famille n° 1, qui ne se supprime pas ; une famille qui
    ''' contient des machines non plus.
    ''' </summary>
    Public Class claAppGestionActiviteRessourceFamille
        Inherits claAppGestionRoot

#Region "Variables"

        ' Opération dont Enregistrements donne les familles
        Private _strCodeActivite As String = String.Empty

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsActiviteFamilleRessource.ACTIVITE_FAMILLE_RESSOURCE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow
            Get
                Return CType(MyBase.Enregistrement, dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow)
            End Get
        End Property

        ''' <summary>
        ''' Familles de l'opération, par numéro.
        ''' </summary>
        Public Function Enregistrements() As dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow()
            Return Array.ConvertAll(f_Lignes(Table, f_Filtre("COD_ACTIVITE", _strCodeActivite), "NUM_FAMILLE_RESSOURCE"), _
                                    Function(r) CType(r, dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow))
        End Function

        ''' <summary>
        ''' Identifiant de la famille n° p_intNumero de l'opération, -1 si elle n'existe pas.
        ''' </summary>
        Public Function getIdentifiantFamille(ByVal p_intNumero As Integer) As Integer
            For Each l_oFamille As dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow In Enregistrements()
                If f_Entier(l_oFamille("NUM_FAMILLE_RESSOURCE")) = p_intNumero Then Return l_oFamille.ID_ACTIVITE_FAMILLE_RESSOURCE
            Next
            Return -1
        End Function

#End Region

#Region "Chargement"

        ''' <summary>
        ''' Prend les familles de l'opération ; sa famille n° 1 est créée si elle manque.
        ''' </summary>
        Friend Sub Charger_Activite(ByVal p_strCodeActivite As String)
            Decharger()
            _strCodeActivite = p_strCodeActivite
            If getIdentifiantFamille(1) = -1 AndAlso Ajouter(p_strCodeActivite) Then Enregistrer()
            Decharger()
        End Sub

        ''' <summary>
        ''' Nouvelle famille de l'opération p_tabParametres(0), numérotée après les autres.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            Dim l_oFamille As dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow = CType(p_oRow, dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow)
            Dim l_intNumero As Integer = 1
            If p_tabParametres.Length > 0 Then _strCodeActivite = f_Texte(p_tabParametres(0))
            For Each l_oAutre As DataRow In Enregistrements()
                l_intNumero = Math.Max(l_intNumero, f_Entier(l_oAutre("NUM_FAMILLE_RESSOURCE")) + 1)
            Next
            Dim l_intId As Integer = 0
            For Each l_oLigne As DataRow In Table.Rows
                Dim l_oId As Object = If(l_oLigne.RowState = DataRowState.Deleted, l_oLigne("ID_ACTIVITE_FAMILLE_RESSOURCE", DataRowVersion.Original), l_oLigne("ID_ACTIVITE_FAMILLE_RESSOURCE"))
                l_intId = Math.Max(l_intId, f_Entier(l_oId))
            Next
            l_oFamille.ID_ACTIVITE_FAMILLE_RESSOURCE = l_intId + 1
            l_oFamille.COD_ACTIVITE = _strCodeActivite
            l_oFamille.NUM_FAMILLE_RESSOURCE = l_intNumero
            l_oFamille.LIB_ACTIVITE_FAMILLE_RESSOURCE = "Famille " & l_intNumero.ToString
        End Sub

#End Region

#Region "Contrôles et suppression"

        ''' <summary>
        ''' La famille appartient à une opération (erreur 1) et porte un libellé (erreur 2).
        ''' </summary>
        Public Overrides Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            p_intErreur = 0
            If Enregistrement IsNot Nothing Then
                If _oPlanning.dsActivite.ACTIVITE.FindByCOD_ACTIVITE(f_Texte(Enregistrement("COD_ACTIVITE"))) Is Nothing Then
                    p_intErreur = 1
                    f_Message("L'opération de la famille n'existe pas.", MessageBoxIcon.Error)
                    Return False
                End If
                If f_Texte(Enregistrement("LIB_ACTIVITE_FAMILLE_RESSOURCE")).Trim.Length = 0 Then
                    p_intErreur = 2
                    f_Message("Le libellé de la famille doit être saisi.", MessageBoxIcon.Error)
                    Return False
                End If
            End If
            Return MyBase.Valider(p_intErreur)
        End Function

        ''' <summary>
        ''' Supprime la famille, sauf la première de l'opération et une famille qui contient des
        ''' machines.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            If f_Entier(Enregistrement("NUM_FAMILLE_RESSOURCE")) = 1 Then
                f_Message("Impossible de supprimer la 1ère famille.", MessageBoxIcon.Exclamation)
                Return False
            End If
            If Not f_Controler_Usage(f_Nombre_Lignes(_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE, f_Filtre("ID_ACTIVITE_FAMILLE_RESSOURCE", Enregistrement.ID_ACTIVITE_FAMILLE_RESSOURCE)), _
                                     "la famille contient des machines") Then Return False
            Enregistrement.Delete()
            Decharger()
            Return True
        End Function

#End Region

    End Class

End Namespace
