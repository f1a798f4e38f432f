Imports CalreVo.Controls

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'une valeur d'un élément technique (table ELEMENT_TECHNIQUE, clé numéro de
    ''' l'élément + code) : code unique dans l'élément, libellé obligatoire. Une valeur portée par
    ''' une tâche ne peut pas être supprimée ; sa suppression emporte les temps de transition, les
    ''' coefficients de cadence et les durées de réglage qui la citent.
    ''' </summary>
    Public Class claAppGestionElementTechnique
        Inherits claAppGestionRoot

#Region "Variables"

        ' Numéro de l'élément dont Action_Gestion_Couleur colore les valeurs
        Private _intNumCouleur As Integer

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsElementTechnique.ELEMENT_TECHNIQUERow
            Get
                Return CType(MyBase.Enregistrement, dsElementTechnique.ELEMENT_TECHNIQUERow)
            End Get
        End Property

        Public ReadOnly Property Code() As String
            Get
                If Enregistrement Is Nothing Then Return String.Empty
                Return Enregistrement.COD_ELEMENT_TECHNIQUE
            End Get
        End Property

        Public ReadOnly Property Libelle() As String
            Get
                If Enregistrement Is Nothing Then Return String.Empty
                Return f_Texte(Enregistrement("LIB_ELEMENT_TECHNIQUE"))
            End Get
        End Property

#End Region

#Region "Chargement"

        Public Overrides Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            f_Normaliser(f_Trouver(p_tabCle))
            Return MyBase.Charger(p_tabCle)
        End Function

        ''' <summary>
        ''' Copie de la valeur (numéro, code) : chargée d'abord si ce n'est pas déjà elle ; la
        ''' copie garde son code jusqu'à ce qu'on lui en donne un autre.
        ''' </summary>
        Public Overrides Function Dupliquer(ByVal ParamArray p_tabParametres() As Object) As Boolean
            If p_tabParametres.Length >= 2 AndAlso Not f_Charger_Cle(New Object() {p_tabParametres(0), p_tabParametres(1)}) Then Return False
            Return MyBase.Dupliquer(p_tabParametres)
        End Function

        ''' <summary>
        ''' Nouvelle valeur (numéro, code) : dernière de l'élément, couleur libre suivante si le
        ''' registre l'attribue automatiquement pour cet élément, blanche sinon.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            Dim l_blnVierge As Boolean = p_oRow.IsNull("COD_ELEMENT_TECHNIQUE")
            MyBase.f_Initialiser_Nouveau(p_oRow, p_tabParametres)
            Dim l_intNum As Integer = f_Entier(p_oRow("NUM_ELEMENT_TECHNIQUE"))
            p_oRow("ORDRE") = f_Ordre_Suivant(Table, f_Filtre("NUM_ELEMENT_TECHNIQUE", l_intNum))
            If l_blnVierge Then p_oRow("COULEUR") = f_Couleur_Nouvelle(SysRegistre.eCleSysRegistre_AttibutionCouleur.ELTCOULEURAUTO, l_intNum - 1)
            f_Initialiser_Valeurs(p_oRow)
        End Sub

#End Region

#Region "Contrôles, enregistrement et suppression"

        ''' <summary>
        ''' L'élément est configuré, le code saisi et unique dans l'élément (erreur 1), le libellé
        ''' saisi (erreur 2).
        ''' </summary>
        Public Overrides Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            p_intErreur = 0
            If Enregistrement IsNot Nothing Then
                If _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUE(Enregistrement.NUM_ELEMENT_TECHNIQUE) Is Nothing Then
                    p_intErreur = 1
                    f_Message("L'élément technique n° " & Enregistrement.NUM_ELEMENT_TECHNIQUE.ToString & " n'est pas configuré.", MessageBoxIcon.Error)
                    Return False
                End If
                Dim l_strCode As String = f_Texte(Enregistrement("COD_ELEMENT_TECHNIQUE")).Trim
                If l_strCode.Length = 0 OrElse (EstNouveau AndAlso Table.Rows.Find(New Object() {Enregistrement.NUM_ELEMENT_TECHNIQUE, l_strCode}) IsNot Nothing) Then
                    p_intErreur = 1
                    f_Message(If(l_strCode.Length = 0, "Le code doit être saisi.", "Le code '" & l_strCode & "' existe déjà."), MessageBoxIcon.Error)
                    Return False
                End If
                If f_Texte(Enregistrement("LIB_ELEMENT_TECHNIQUE")).Trim.Length = 0 Then
                    p_intErreur = 2
                    f_Message("Le libellé doit être saisi.", MessageBoxIcon.Error)
                    Return False
                End If
            End If
            Return MyBase.Valider(p_intErreur)
        End Function

        ''' <summary>
        ''' Supprime la valeur après confirmation, sauf si une tâche la porte.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            Dim l_intNum As Integer = Enregistrement.NUM_ELEMENT_TECHNIQUE
            Dim l_strCode As String = Enregistrement.COD_ELEMENT_TECHNIQUE
            Dim l_strElement As String = f_Filtre("NUM_ELEMENT_TECHNIQUE", l_intNum)
            If Not f_Controler_Usage(f_Nombre_Lignes(_oPlanning.dsTache.TACHE_ELEMENT_TECHNIQUE, l_strElement & " AND " & f_Filtre("COD_ELEMENT_TECHNIQUE", l_strCode)), _
                                     "des tâches portent la valeur '" & l_strCode & "'") Then Return False
            If Not f_Confirmer("Voulez-vous supprimer la valeur '" & l_strCode & " - " & Libelle & "' ?") Then Return False

            f_Supprimer_Lignes(_oPlanning.dsMatriceTransition.MATRICE_TRANSITION, l_strElement & " AND (" & f_Filtre("COD_ELEMENT_TECHNIQUE_PREC", l_strCode) & " OR " & f_Filtre("COD_ELEMENT_TECHNIQUE_SUIV", l_strCode) & ")")
            Dim l_strValeurs As String = "(" & f_Filtre("NUM_ELEMENT_TECHNIQUE_1", l_intNum) & " AND " & f_Filtre("COD_ELEMENT_TECHNIQUE_1", l_strCode) & ") OR (" _
                                         & f_Filtre("NUM_ELEMENT_TECHNIQUE_2", l_intNum) & " AND " & f_Filtre("COD_ELEMENT_TECHNIQUE_2", l_strCode) & ")"
            f_Supprimer_Lignes(_oPlanning.dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCE, l_strValeurs)
            f_Supprimer_Lignes(_oPlanning.dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGE, l_strValeurs)
            Enregistrement.Delete()
            Decharger()
            Return True
        End Function

#End Region

#Region "Couleurs"

        ''' <summary>
        ''' Couleurs des valeurs de l'élément n° p_intNumElement.
        ''' </summary>
        Public Overloads Function Action_Gestion_Couleur(ByVal p_intNumElement As Integer, ByVal p_eTypeAction As VSDBListeCouleur.eTypeActionCouleur) As Boolean
            _intNumCouleur = p_intNumElement
            Return f_Gestion_Couleur_Liste(p_eTypeAction)
        End Function

        Protected Overrides Function f_Filtre_Couleur() As String
            Return f_Filtre("NUM_ELEMENT_TECHNIQUE", _intNumCouleur)
        End Function

#End Region

    End Class

End Namespace
