' Membres écrits à la main des datasets typés (le code généré est dans dsX.Designer.vb) : accès
' indexé aux colonnes numérotées (DONNEE_PARAM_n, LABEL_PARAM_n, TYPE_PARAM_n...), nouvelles
' lignes initialisées, recherches et comptes utilisés par les formulaires.

Namespace DirectPlanning

#Region "Colonnes numérotées"

    ''' <summary>Accès indexé aux colonnes numérotées d'une ligne (NOM_1 à NOM_n).</summary>
    Friend Module modColonnesNumerotees

        ''' <summary>Valeur de la colonne p_strPrefixe &amp; p_intIndex ; chaîne vide si elle est nulle.</summary>
        Friend Function f_Lire(ByVal p_oLigne As DataRow, ByVal p_strPrefixe As String, ByVal p_intIndex As Integer) As Object
            Dim l_oValeur As Object = p_oLigne(p_strPrefixe & p_intIndex.ToString)
            If l_oValeur Is DBNull.Value Then Return String.Empty
            Return l_oValeur
        End Function

        Friend Sub f_Ecrire(ByVal p_oLigne As DataRow, ByVal p_strPrefixe As String, ByVal p_intIndex As Integer, ByVal p_oValeur As Object)
            If p_oValeur Is Nothing Then p_oValeur = DBNull.Value
            p_oLigne(p_strPrefixe & p_intIndex.ToString) = p_oValeur
        End Sub

        ''' <summary>
        ''' Plus grande valeur entière de la colonne, lignes supprimées comprises (leur valeur
        ''' d'origine), pour qu'un nouvel identifiant n'en reprenne aucune ; 0 pour une table vide.
        ''' </summary>
        Friend Function f_Maximum(ByVal p_oColonne As DataColumn) As Integer
            Dim l_intMax As Integer = 0
            For Each l_oLigne As DataRow In p_oColonne.Table.Rows
                Dim l_oValeur As Object
                If l_oLigne.RowState = DataRowState.Deleted Then
                    l_oValeur = l_oLigne(p_oColonne, DataRowVersion.Original)
                Else
                    l_oValeur = l_oLigne(p_oColonne)
                End If
                If l_oValeur IsNot DBNull.Value AndAlso CInt(l_oValeur) > l_intMax Then l_intMax = CInt(l_oValeur)
            Next
            Return l_intMax
        End Function

        ''' <summary>Lignes courantes (non supprimées) de la table.</summary>
        Friend Function f_Courantes(ByVal p_oTable As DataTable) As DataRow()
            Return p_oTable.Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)
        End Function

        ''' <summary>
        ''' Vrai si une ligne courante porte le libellé p_strLibelle dans p_oColLibelle (casse et
        ''' espaces ignorés), hors la ligne dont p_oColCle vaut p_oCleExclue.
        ''' </summary>
        Friend Function f_Libelle_Existe(ByVal p_oColLibelle As DataColumn, ByVal p_strLibelle As String, ByVal p_oColCle As DataColumn, ByVal p_oCleExclue As Object) As Boolean
            Dim l_strLibelle As String = If(p_strLibelle, String.Empty).Trim
            For Each l_oLigne As DataRow In f_Courantes(p_oColLibelle.Table)
                If l_oLigne(p_oColLibelle) Is DBNull.Value Then Continue For
                If Not String.Equals(CStr(l_oLigne(p_oColLibelle)).Trim, l_strLibelle, StringComparison.CurrentCultureIgnoreCase) Then Continue For
                If p_oCleExclue IsNot Nothing AndAlso CStr(l_oLigne(p_oColCle)) = CStr(p_oCleExclue) Then Continue For
                Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Libellé libre dérivé de p_strLibelle pour une copie : "libellé (2)", "libellé (3)"...
        ''' </summary>
        Friend Function f_Libelle_Copie(ByVal p_oColLibelle As DataColumn, ByVal p_strLibelle As String) As String
            Dim l_strBase As String = If(p_strLibelle, String.Empty).Trim
            Dim l_intNumero As Integer = 2
            Do While f_Libelle_Existe(p_oColLibelle, l_strBase & " (" & l_intNumero.ToString & ")", p_oColLibelle, Nothing)
                l_intNumero += 1
            Loop
            Return l_strBase & " (" & l_intNumero.ToString & ")"
        End Function

    End Module

#End Region

#Region "Données paramétrables"

    Partial Public Class dsRessource
        Partial Public Class RESSOURCERow
            ''' <summary>Donnée paramétrable n° p_intIndex (1 à 10) de la ressource.</summary>
            Public Property DONNEE_PARAM(ByVal p_intIndex As Integer) As String
                Get
                    Return CStr(f_Lire(Me, "DONNEE_PARAM_", p_intIndex))
                End Get
                Set(ByVal value As String)
                    f_Ecrire(Me, "DONNEE_PARAM_", p_intIndex, value)
                End Set
            End Property

            ''' <summary>Réglage de la ressource pour l'élément technique p_intNumElement, ou Nothing.</summary>
            Public Function GetRESSOURCE_NUM_ELEMENT_TECHNIQUE(ByVal p_intNumElement As Integer) As RESSOURCE_ELEMENT_TECHNIQUERow
                For Each l_oLigne As RESSOURCE_ELEMENT_TECHNIQUERow In GetRESSOURCE_ELEMENT_TECHNIQUERows()
                    If l_oLigne.RowState <> DataRowState.Deleted AndAlso l_oLigne.NUM_ELEMENT_TECHNIQUE = p_intNumElement Then Return l_oLigne
                Next
                Return Nothing
            End Function
        End Class

        Partial Public Class RESSOURCEDataTable
            ''' <summary>Ressources (non supprimées) qui utilisent le calendrier p_strCodeCalendrier.</summary>
            Public Function FindByCodCalendrier(ByVal p_strCodeCalendrier As String) As RESSOURCERow()
                Return CType(Me.Select(COD_CALENDRIERColumn.ColumnName & " = '" & p_strCodeCalendrier.Replace("'", "''") & "'", _
                                       ORDREColumn.ColumnName, DataViewRowState.CurrentRows), RESSOURCERow())
            End Function
        End Class
    End Class

    Partial Public Class dsTache
        Partial Public Class TACHERow
            ''' <summary>Donnée paramétrable n° p_intIndex (1 à 10) de la tâche.</summary>
            Public Property DONNEE_PARAM(ByVal p_intIndex As Integer) As String
                Get
                    Return CStr(f_Lire(Me, "DONNEE_PARAM_", p_intIndex))
                End Get
                Set(ByVal value As String)
                    f_Ecrire(Me, "DONNEE_PARAM_", p_intIndex, value)
                End Set
            End Property
        End Class
    End Class

    Partial Public Class dsEntite
        Partial Public Class ENTITERow
            ''' <summary>Donnée paramétrable n° p_intIndex (1 à 10) de l'entité.</summary>
            Public Property DONNEE_PARAM(ByVal p_intIndex As Integer) As String
                Get
                    Return CStr(f_Lire(Me, "DONNEE_PARAM_", p_intIndex))
                End Get
                Set(ByVal value As String)
                    f_Ecrire(Me, "DONNEE_PARAM_", p_intIndex, value)
                End Set
            End Property
        End Class
    End Class

    Partial Public Class dsTacheMarqueur
        Partial Public Class TACHE_MARQUEURRow
            ''' <summary>Donnée paramétrable n° p_intIndex (1 à 10) du marqueur de la tâche.</summary>
            Public Property DONNEE_PARAM(ByVal p_intIndex As Integer) As String
                Get
                    Return CStr(f_Lire(Me, "DONNEE_PARAM_", p_intIndex))
                End Get
                Set(ByVal value As String)
                    f_Ecrire(Me, "DONNEE_PARAM_", p_intIndex, value)
                End Set
            End Property
        End Class
    End Class

#End Region

#Region "Configuration des zones paramétrables"

    Partial Public Class dsConfigEntite
        Partial Public Class CONFIG_ENTITERow
            ''' <summary>Libellé de la zone paramétrable n° p_intIndex (1 à 10).</summary>
            Public Property LABEL_PARAM(ByVal p_intIndex As Integer) As String
                Get
                    Return CStr(f_Lire(Me, "LABEL_PARAM_", p_intIndex))
                End Get
                Set(ByVal value As String)
                    f_Ecrire(Me, "LABEL_PARAM_", p_intIndex, value)
                End Set
            End Property

            ''' <summary>Type (eNumTypeZone) de la zone paramétrable n° p_intIndex (1 à 10).</summary>
            Public Property TYPE_PARAM(ByVal p_intIndex As Integer) As Integer
                Get
                    Return CInt(f_Lire(Me, "TYPE_PARAM_", p_intIndex))
                End Get
                Set(ByVal value As Integer)
                    f_Ecrire(Me, "TYPE_PARAM_", p_intIndex, value)
                End Set
            End Property
        End Class
    End Class

    Partial Public Class dsConfigMarqueur
        Partial Public Class CONFIG_MARQUEURRow
            ''' <summary>Libellé de la zone paramétrable n° p_intIndex (1 à 10) du marqueur.</summary>
            Public Property LABEL_PARAM(ByVal p_intIndex As Integer) As String
                Get
                    Return CStr(f_Lire(Me, "LABEL_PARAM_", p_intIndex))
                End Get
                Set(ByVal value As String)
                    f_Ecrire(Me, "LABEL_PARAM_", p_intIndex, value)
                End Set
            End Property

            ''' <summary>Type (eNumTypeZone) de la zone paramétrable n° p_intIndex (1 à 10) du marqueur.</summary>
            Public Property TYPE_PARAM(ByVal p_intIndex As Integer) As Integer
                Get
                    Return CInt(f_Lire(Me, "TYPE_PARAM_", p_intIndex))
                End Get
                Set(ByVal value As Integer)
                    f_Ecrire(Me, "TYPE_PARAM_", p_intIndex, value)
                End Set
            End Property
        End Class
    End Class

#End Region

#Region "Modes d'affichage"

    Partial Public Class dsModeAffichageRessource
        Partial Public Class MODE_AFFICHAGE_RESSOURCEDataTable
            ''' <summary>
            ''' Codes des groupes (p_ePortee = Groupe) ou des ressources (Ressource) retenus par le
            ''' mode d'affichage p_intIdModeAffichage.
            ''' </summary>
            Public Function GetCodByModeAffichage(ByVal p_intIdModeAffichage As Integer, ByVal p_ePortee As ePorteeRessource) As ArrayList
                Dim l_oCodes As New ArrayList
                For Each l_oLigne As MODE_AFFICHAGE_RESSOURCERow In Me
                    If l_oLigne.RowState = DataRowState.Deleted Then Continue For
                    If l_oLigne.ID_MODE_AFFICHAGE = p_intIdModeAffichage AndAlso l_oLigne.TYPE_GROUPE_OU_RESSOURCE = p_ePortee Then
                        l_oCodes.Add(l_oLigne.COD_GROUPE_OU_RESSOURCE)
                    End If
                Next
                Return l_oCodes
            End Function
        End Class
    End Class

#End Region

#Region "Nouvelles lignes, recherches et comptes"

    Partial Public Class dsUniteOeuvre
        Partial Public Class UNITE_OEUVREDataTable
            ''' <summary>
            ''' Nouvelle unité d'oeuvre, non ajoutée : code et libellé vides, ordre p_intOrdre (à
            ''' défaut, après la dernière).
            ''' </summary>
            Public Function InitNewRow(Optional ByVal p_intOrdre As Integer = -1) As UNITE_OEUVRERow
                Dim l_oLigne As UNITE_OEUVRERow = NewUNITE_OEUVRERow()
                l_oLigne.COD_UNITE_OEUVRE = String.Empty
                l_oLigne.LIB_UNITE_OEUVRE = String.Empty
                l_oLigne.ORDRE = If(p_intOrdre >= 0, p_intOrdre, f_Maximum(ORDREColumn) + 1)
                Return l_oLigne
            End Function

            ''' <summary>Vrai si une autre unité (code différent de p_strCodeExclu) porte ce libellé.</summary>
            Public Function ExistsLibelle(ByVal p_strLibelle As String, ByVal p_strCodeExclu As String) As Boolean
                Return f_Libelle_Existe(LIB_UNITE_OEUVREColumn, p_strLibelle, COD_UNITE_OEUVREColumn, p_strCodeExclu)
            End Function

            ''' <summary>Libellé libre pour la copie d'une unité.</summary>
            Public Function DuplicateLibelle(ByVal p_strLibelle As String) As String
                Return f_Libelle_Copie(LIB_UNITE_OEUVREColumn, p_strLibelle)
            End Function
        End Class
    End Class

    Partial Public Class dsListeParametrable
        Partial Public Class LISTE_PARAMETRABLEDataTable
            ''' <summary>Nouvelle liste, non ajoutée, avec un nouvel identifiant, après la dernière.</summary>
            Public Function InitNewRow() As LISTE_PARAMETRABLERow
                Return InitNewRowAt(f_Maximum(ORDREColumn) + 1)
            End Function

            ''' <summary>
            ''' Nouvelle liste, non ajoutée, à l'ordre p_intOrdre : les listes de même ordre ou
            ''' au-delà sont décalées d'un rang.
            ''' </summary>
            Public Function InitNewRowAt(ByVal p_intOrdre As Integer) As LISTE_PARAMETRABLERow
                For Each l_oListe As LISTE_PARAMETRABLERow In f_Courantes(Me)
                    If l_oListe.ORDRE >= p_intOrdre Then l_oListe.ORDRE += 1
                Next
                Dim l_oLigne As LISTE_PARAMETRABLERow = NewLISTE_PARAMETRABLERow()
                l_oLigne.ID_LISTE_PARAMETRABLE = f_Maximum(ID_LISTE_PARAMETRABLEColumn) + 1
                l_oLigne.LIB_LISTE_PARAMETRABLE = String.Empty
                l_oLigne.SERIALIZE = String.Empty
                l_oLigne.ORDRE = p_intOrdre
                Return l_oLigne
            End Function

            ''' <summary>Vrai si une autre liste (identifiant différent de p_intIdExclu) porte ce libellé.</summary>
            Public Function ExistsLibelle(ByVal p_strLibelle As String, ByVal p_intIdExclu As Integer) As Boolean
                Return f_Libelle_Existe(LIB_LISTE_PARAMETRABLEColumn, p_strLibelle, ID_LISTE_PARAMETRABLEColumn, p_intIdExclu)
            End Function

            ''' <summary>Libellé libre pour la copie d'une liste.</summary>
            Public Function DuplicateLibelle(ByVal p_strLibelle As String) As String
                Return f_Libelle_Copie(LIB_LISTE_PARAMETRABLEColumn, p_strLibelle)
            End Function
        End Class
    End Class

    Partial Public Class dsModeAffichage
        Partial Public Class MODE_AFFICHAGEDataTable
            ''' <summary>Nouveau mode d'affichage, non ajouté, avec un nouvel identifiant, après le dernier.</summary>
            Public Function InitNewRow() As MODE_AFFICHAGERow
                Dim l_oLigne As MODE_AFFICHAGERow = NewMODE_AFFICHAGERow()
                l_oLigne.ID_MODE_AFFICHAGE = f_Maximum(ID_MODE_AFFICHAGEColumn) + 1
                l_oLigne.LIB_MODE_AFFICHAGE = String.Empty
                l_oLigne.ORDRE = f_Maximum(ORDREColumn) + 1
                Return l_oLigne
            End Function

            ''' <summary>Vrai si un autre mode (identifiant différent de p_intIdExclu) porte ce libellé.</summary>
            Public Function ExistsLibelle(ByVal p_strLibelle As String, ByVal p_intIdExclu As Integer) As Boolean
                Return f_Libelle_Existe(LIB_MODE_AFFICHAGEColumn, p_strLibelle, ID_MODE_AFFICHAGEColumn, p_intIdExclu)
            End Function
        End Class
    End Class

    Partial Public Class dsModeAffichageRessource
        Partial Public Class MODE_AFFICHAGE_RESSOURCEDataTable
            ''' <summary>Nouveau groupe ou ressource retenu par un mode d'affichage, non ajouté.</summary>
            Public Function InitNewRow(ByVal p_intIdModeAffichage As Integer, ByVal p_ePortee As ePorteeRessource, ByVal p_strCode As String) As MODE_AFFICHAGE_RESSOURCERow
                Dim l_oLigne As MODE_AFFICHAGE_RESSOURCERow = NewMODE_AFFICHAGE_RESSOURCERow()
                l_oLigne.ID_MODE_AFFICHAGE = p_intIdModeAffichage
                l_oLigne.TYPE_GROUPE_OU_RESSOURCE = p_ePortee
                l_oLigne.COD_GROUPE_OU_RESSOURCE = p_strCode
                Return l_oLigne
            End Function
        End Class
    End Class

    Partial Public Class dsConfigEntite
        Partial Public Class CONFIG_ENTITEDataTable
            ''' <summary>Configuration vide, non ajoutée, de l'entité n° p_intNumEntite.</summary>
            Public Function InitNewRow(ByVal p_intNumEntite As Integer) As CONFIG_ENTITERow
                Dim l_oLigne As CONFIG_ENTITERow = NewCONFIG_ENTITERow()
                l_oLigne.NUM_ENTITE = p_intNumEntite
                l_oLigne.LABEL_ENTITE = String.Empty
                l_oLigne.LABEL_COD_ENTITE = String.Empty
                l_oLigne.LABEL_LIB_ENTITE = String.Empty
                Return l_oLigne
            End Function

            ''' <summary>Libellé du code de l'entité n° p_intNumEntite (vide si elle n'est pas configurée).</summary>
            Public Function GetLabelCode(ByVal p_intNumEntite As Integer) As String
                Dim l_oLigne As CONFIG_ENTITERow = FindByNUM_ENTITE(p_intNumEntite)
                If l_oLigne Is Nothing OrElse l_oLigne.RowState = DataRowState.Deleted OrElse l_oLigne.IsLABEL_COD_ENTITENull Then Return String.Empty
                Return l_oLigne.LABEL_COD_ENTITE
            End Function
        End Class
    End Class

    Partial Public Class dsConfigMarqueur
        Partial Public Class CONFIG_MARQUEURDataTable
            ''' <summary>Configuration vide, non ajoutée, du marqueur n° p_intNumMarqueur.</summary>
            Public Function InitNewRow(ByVal p_intNumMarqueur As Integer) As CONFIG_MARQUEURRow
                Dim l_oLigne As CONFIG_MARQUEURRow = NewCONFIG_MARQUEURRow()
                l_oLigne.NUM_MARQUEUR = p_intNumMarqueur
                l_oLigne.LABEL_MARQUEUR = String.Empty
                Return l_oLigne
            End Function
        End Class
    End Class

    Partial Public Class dsEntite
        Partial Public Class ENTITEDataTable
            ''' <summary>Libellé de l'entité (p_intNumEntite, p_strCode), vide si elle n'existe pas.</summary>
            Public Function GetLibelle(ByVal p_intNumEntite As Integer, ByVal p_strCode As String) As String
                Dim l_oLigne As ENTITERow = FindByNUM_ENTITECOD_ENTITE(p_intNumEntite, p_strCode)
                If l_oLigne Is Nothing OrElse l_oLigne.RowState = DataRowState.Deleted OrElse l_oLigne.IsLIB_ENTITENull Then Return String.Empty
                Return l_oLigne.LIB_ENTITE
            End Function

            ''' <summary>Vrai si aucune entité n° p_intNumEntite n'a de donnée dans la zone p_intNumZone.</summary>
            Public Function ZoneParametrableVide(ByVal p_intNumEntite As Integer, ByVal p_intNumZone As Integer) As Boolean
                For Each l_oLigne As ENTITERow In f_Courantes(Me)
                    If l_oLigne.NUM_ENTITE = p_intNumEntite AndAlso l_oLigne.DONNEE_PARAM(p_intNumZone).Trim.Length > 0 Then Return False
                Next
                Return True
            End Function
        End Class
    End Class

    Partial Public Class dsGroupeRessource
        Partial Public Class GROUPE_RESSOURCEDataTable
            ''' <summary>Libellé du groupe de ressources p_strCode, vide s'il n'existe pas.</summary>
            Public Function GetLibelle(ByVal p_strCode As String) As String
                Dim l_oLigne As GROUPE_RESSOURCERow = FindByCOD_GROUPE_RESSOURCE(p_strCode)
                If l_oLigne Is Nothing OrElse l_oLigne.RowState = DataRowState.Deleted OrElse l_oLigne.IsLIB_GROUPE_RESSOURCENull Then Return String.Empty
                Return l_oLigne.LIB_GROUPE_RESSOURCE
            End Function
        End Class
    End Class

    Partial Public Class dsActiviteRessource
        Partial Public Class ACTIVITE_RESSOURCEDataTable
            ''' <summary>Vrai si une activité est rattachée à la ressource p_strCodeRessource.</summary>
            Public Function ExistsActiviteByRessource(ByVal p_strCodeRessource As String) As Boolean
                For Each l_oLigne As ACTIVITE_RESSOURCERow In f_Courantes(Me)
                    If l_oLigne.COD_RESSOURCE = p_strCodeRessource Then Return True
                Next
                Return False
            End Function
        End Class
    End Class

    Partial Public Class dsActivite
        Partial Public Class ACTIVITEDataTable
            ''' <summary>Nombre d'activités non supprimées.</summary>
            Public ReadOnly Property CurrentRowsCount() As Integer
                Get
                    Return f_Courantes(Me).Length
                End Get
            End Property
        End Class
    End Class

    Partial Public Class dsRessource
        Partial Public Class RESSOURCEDataTable
            ''' <summary>Nombre de ressources non supprimées.</summary>
            Public Function GetRowCount() As Integer
                Return f_Courantes(Me).Length
            End Function
        End Class
    End Class

    Partial Public Class dsTache
        Partial Public Class TACHEDataTable
            ''' <summary>Nombre de tâches non supprimées.</summary>
            Public Function GetCurrentRowsCount() As Integer
                Return f_Courantes(Me).Length
            End Function

            ''' <summary>
            ''' Nouvelle tâche, non ajoutée : identifiant p_intIdTache (à défaut, le suivant du
            ''' plus grand), textes vides, tâche à planifier.
            ''' </summary>
            Public Function InitNewRow(ByVal p_intIdTache As Integer) As TACHERow
                Dim l_oLigne As TACHERow = NewTACHERow()
                l_oLigne.ID_TACHE = If(p_intIdTache > 0, p_intIdTache, f_Maximum(ID_TACHEColumn) + 1)
                l_oLigne.ID_TACHE_ERP = String.Empty
                l_oLigne.LIB_TACHE = String.Empty
                l_oLigne.FLAG_TACHE_A_PLANIFIER = True
                Return l_oLigne
            End Function
        End Class

        Partial Public Class TACHE_ELEMENT_TECHNIQUEDataTable
            ''' <summary>Nouvel élément technique p_intNumElement de la tâche p_intIdTache, non ajouté.</summary>
            Public Function InitNewRow(ByVal p_intNumElement As Integer, ByVal p_intIdTache As Integer) As TACHE_ELEMENT_TECHNIQUERow
                Dim l_oLigne As TACHE_ELEMENT_TECHNIQUERow = NewTACHE_ELEMENT_TECHNIQUERow()
                l_oLigne.NUM_ELEMENT_TECHNIQUE = p_intNumElement
                l_oLigne.ID_TACHE = p_intIdTache
                l_oLigne.COD_ELEMENT_TECHNIQUE = String.Empty
                Return l_oLigne
            End Function
        End Class

        Partial Public Class TACHERow
            ''' <summary>Code de l'entité n° p_intNumEntite de la tâche.</summary>
            Public Property COD_ENTITE(ByVal p_intNumEntite As Integer) As String
                Get
                    Return CStr(f_Lire(Me, "COD_ENTITE_", p_intNumEntite))
                End Get
                Set(ByVal value As String)
                    f_Ecrire(Me, "COD_ENTITE_", p_intNumEntite, value)
                End Set
            End Property

            ''' <summary>Code de l'élément technique n° p_intNumElement de la tâche (vide s'il n'y en a pas).</summary>
            Public ReadOnly Property COD_ELEMENT_TECHNIQUE(ByVal p_intNumElement As Integer) As String
                Get
                    For Each l_oElement As TACHE_ELEMENT_TECHNIQUERow In GetTACHE_ELEMENT_TECHNIQUERows()
                        If l_oElement.RowState <> DataRowState.Deleted AndAlso l_oElement.NUM_ELEMENT_TECHNIQUE = p_intNumElement _
                           AndAlso Not l_oElement.IsCOD_ELEMENT_TECHNIQUENull Then Return l_oElement.COD_ELEMENT_TECHNIQUE
                    Next
                    Return String.Empty
                End Get
            End Property
        End Class
    End Class

    Partial Public Class dsLien
        Partial Public Class LIENDataTable
            ''' <summary>Nouveau lien p_intSource -> p_intDestination de type p_intType, non ajouté.</summary>
            Public Function InitNewRow(ByVal p_intSource As Integer, ByVal p_intDestination As Integer, ByVal p_intType As Integer) As LIENRow
                Dim l_oLigne As LIENRow = NewLIENRow()
                l_oLigne.ID_TACHE_SOURCE = p_intSource
                l_oLigne.ID_TACHE_DESTINATION = p_intDestination
                l_oLigne.TYPE_LIEN = p_intType
                Return l_oLigne
            End Function

            ''' <summary>Liens (non supprimés) qui partent de la tâche p_intIdTache.</summary>
            Public Function FindByID_TACHE_SOURCE(ByVal p_intIdTache As Integer) As LIENRow()
                Return CType(Me.Select(ID_TACHE_SOURCEColumn.ColumnName & " = " & p_intIdTache.ToString, String.Empty, DataViewRowState.CurrentRows), LIENRow())
            End Function

            ''' <summary>Liens (non supprimés) qui arrivent à la tâche p_intIdTache.</summary>
            Public Function FindByID_TACHE_DESTINATION(ByVal p_intIdTache As Integer) As LIENRow()
                Return CType(Me.Select(ID_TACHE_DESTINATIONColumn.ColumnName & " = " & p_intIdTache.ToString, String.Empty, DataViewRowState.CurrentRows), LIENRow())
            End Function
        End Class
    End Class

    Partial Public Class dsTacheMarqueur
        Partial Public Class TACHE_MARQUEURDataTable
            ''' <summary>Marqueurs (non supprimés) de la tâche p_intIdTache.</summary>
            Public Function FindByID_TACHE(ByVal p_intIdTache As Integer) As TACHE_MARQUEURRow()
                Return CType(Me.Select(ID_TACHEColumn.ColumnName & " = " & p_intIdTache.ToString, NUM_MARQUEURColumn.ColumnName, DataViewRowState.CurrentRows), TACHE_MARQUEURRow())
            End Function

            ''' <summary>Vrai si le marqueur p_intNumMarqueur est posé et actif sur la tâche p_intIdTache.</summary>
            Public Function IsActif(ByVal p_intIdTache As Integer, ByVal p_intNumMarqueur As Integer) As Boolean
                Dim l_oLigne As TACHE_MARQUEURRow = FindByID_TACHENUM_MARQUEUR(p_intIdTache, p_intNumMarqueur)
                Return l_oLigne IsNot Nothing AndAlso l_oLigne.RowState <> DataRowState.Deleted AndAlso l_oLigne.FLAG_ACTIF
            End Function
        End Class
    End Class

    Partial Public Class dsListeChamp
        Partial Public Class LISTECHAMPDataTable
            ''' <summary>Nouveau champ p_strFieldName, non ajouté, libellé et parent vides.</summary>
            Public Function InitNewRow(ByVal p_strFieldName As String) As LISTECHAMPRow
                Dim l_oLigne As LISTECHAMPRow = NewLISTECHAMPRow()
                l_oLigne.FieldName = p_strFieldName
                l_oLigne.LongName = String.Empty
                l_oLigne.JoinParent = String.Empty
                l_oLigne.id_Style = 0
                Return l_oLigne
            End Function

            ''' <summary>Libellé du champ p_strFieldName, vide s'il n'existe pas.</summary>
            Public Function GetLongName(ByVal p_strFieldName As String) As String
                Dim l_oLigne As LISTECHAMPRow = FindByFieldName(p_strFieldName)
                If l_oLigne Is Nothing OrElse l_oLigne.IsLongNameNull Then Return String.Empty
                Return l_oLigne.LongName
            End Function
        End Class
    End Class

    Partial Public Class dsListeConfig
        Partial Public Class dtListeChampDataTable
            ''' <summary>Champ dont la colonne de filtre est p_strFilterColumn, ou Nothing.</summary>
            Public Function FindByFilterColumn(ByVal p_strFilterColumn As String) As dtListeChampRow
                For Each l_oLigne As dtListeChampRow In f_Courantes(Me)
                    If Not l_oLigne.IsFilterColumnNull AndAlso l_oLigne.FilterColumn = p_strFilterColumn Then Return l_oLigne
                Next
                Return Nothing
            End Function

            ''' <summary>Plus aucun champ n'est requis dans la lecture de la liste.</summary>
            Public Sub ClearRequired()
                For Each l_oLigne As dtListeChampRow In f_Courantes(Me)
                    l_oLigne.Required = False
                Next
            End Sub

            ''' <summary>Le champ p_strFieldName (s'il existe) est requis dans la lecture de la liste.</summary>
            Public Sub RequireField(ByVal p_strFieldName As String)
                Dim l_oLigne As dtListeChampRow = FindByFieldName(p_strFieldName)
                If l_oLigne IsNot Nothing Then l_oLigne.Required = True
            End Sub
        End Class
    End Class

#End Region

End Namespace
