Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Configuration d'une entité (CONFIG_ENTITE, une par numéro de 1 à 10) : nom, titres du code
    ''' et du libellé, zones paramétrables (libellé et type) et entités auxquelles ses valeurs se
    ''' lient. Supprimer la configuration désactive l'entité et efface ses valeurs ; Decaler
    ''' échange les données de deux numéros d'entité.
    ''' </summary>
    Public Class claAppGestionConfigEntite
        Inherits claAppGestionRoot

#Region "Variables"

        Private Const cst_MAX_ENTITE As Integer = 10

        ' Numéro de l'entité au chargement de son panneau de configuration
        Private _intNumeroOrigine As Integer

#End Region

#Region "Constructeurs"

        ''' <summary>
        ''' Configuration sans planning (à remplacer avant usage).
        ''' </summary>
        Public Sub New()
            MyBase.New(Nothing, Nothing)
        End Sub

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsConfigEntite.CONFIG_ENTITE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsConfigEntite.CONFIG_ENTITERow
            Get
                Return CType(MyBase.Enregistrement, dsConfigEntite.CONFIG_ENTITERow)
            End Get
        End Property

        ''' <summary>
        ''' Numéro qu'avait l'entité quand son panneau de configuration l'a chargée.
        ''' </summary>
        Public Property Numero_Origine() As Integer
            Get
                Return _intNumeroOrigine
            End Get
            Set(ByVal value As Integer)
                _intNumeroOrigine = value
            End Set
        End Property

        ''' <summary>
        ''' Vrai si les valeurs de l'entité chargée se lient à celles de l'entité n° p_intNumEntite.
        ''' </summary>
        Public Function Get_Liaison_Active(ByVal p_intNumEntite As Integer) As Boolean
            If Enregistrement Is Nothing OrElse p_intNumEntite < 1 OrElse p_intNumEntite > cst_MAX_ENTITE - 1 Then Return False
            Return Enregistrement.LIAISON_ENTITE(p_intNumEntite)
        End Function

#End Region

#Region "Chargement"

        ''' <summary>
        ''' Charge la configuration du numéro donné ; False, sans message, s'il n'est pas configuré.
        ''' </summary>
        Public Overrides Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            Dim l_oRow As DataRow = f_Trouver(p_tabCle)
            If l_oRow Is Nothing Then
                Decharger()
                Return False
            End If
            f_Normaliser(l_oRow)
            Return MyBase.Charger(p_tabCle)
        End Function

        ''' <summary>
        ''' Nouvelle configuration de l'entité n° p_tabParametres(0) : active, sans nom, zones de
        ''' texte, sans liaison.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            p_oRow("NUM_ENTITE") = If(p_tabParametres.Length > 0, f_Entier(p_tabParametres(0)), 0)
            p_oRow("FLAG_ACTIF") = True
            f_Initialiser_Valeurs(p_oRow)
        End Sub

#End Region

#Region "Contrôles"

        ''' <summary>
        ''' Nom saisi (erreur 1), numéro de 1 à 10 et libre pour une nouvelle configuration
        ''' (erreur 2).
        ''' </summary>
        Public Overrides Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            p_intErreur = 0
            If Enregistrement IsNot Nothing Then
                If f_Texte(Enregistrement("LABEL_ENTITE")).Trim.Length = 0 Then
                    p_intErreur = 1
                    f_Message("Le nom de l'entité doit être saisi.", MessageBoxIcon.Error)
                    Return False
                End If
                Dim l_intNum As Integer = Enregistrement.NUM_ENTITE
                If l_intNum < 1 OrElse l_intNum > cst_MAX_ENTITE OrElse (EstNouveau AndAlso Table.Rows.Find(l_intNum) IsNot Nothing) Then
                    p_intErreur = 2
                    f_Message("L'entité n° " & l_intNum.ToString & " est déjà configurée.", MessageBoxIcon.Error)
                    Return False
                End If
            End If
            Return MyBase.Valider(p_intErreur)
        End Function

        ''' <summary>
        ''' Faux (avec un message) si une autre entité porte déjà le nom, le titre du code ou le
        ''' titre du libellé donnés.
        ''' </summary>
        Public Function Controle_Unicite(ByVal p_intNumEntite As Integer, ByVal p_strNom As String, ByVal p_strIdentifiant As String, ByVal p_strDesignation As String) As Boolean
            For Each l_oAutre As dsConfigEntite.CONFIG_ENTITERow In f_Lignes(Table, "NUM_ENTITE <> " & p_intNumEntite.ToString)
                For Each l_oZone As KeyValuePair(Of String, String) In New Dictionary(Of String, String) From { _
                        {"LABEL_ENTITE", p_strNom}, {"LABEL_COD_ENTITE", p_strIdentifiant}, {"LABEL_LIB_ENTITE", p_strDesignation}}
                    If If(l_oZone.Value, String.Empty).Trim.Length > 0 AndAlso String.Compare(f_Texte(l_oAutre(l_oZone.Key)).Trim, l_oZone.Value.Trim, StringComparison.CurrentCultureIgnoreCase) = 0 Then
                        f_Message("L'entité n° " & l_oAutre.NUM_ENTITE.ToString & " utilise déjà '" & l_oZone.Value.Trim & "'.", MessageBoxIcon.Error)
                        Return False
                    End If
                Next
            Next
            Return True
        End Function

        ''' <summary>
        ''' Faux (avec un message) si l'entité chargée sert ailleurs : portée d'un marqueur ou
        ''' zone d'un mode d'affichage.
        ''' </summary>
        Public Function Controle_Suppression_Possible() As Boolean
            If Enregistrement Is Nothing Then Return True
            Dim l_intNum As Integer = Enregistrement.NUM_ENTITE
            If Not f_Controler_Usage(f_Nombre_Lignes(_oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR, f_Filtre("NUM_ENTITE_PORTEE", l_intNum) & " AND FLAG_PORTEE_ETENDUE = True"), _
                                     "des marqueurs ont l'entité pour portée") Then Return False
            Dim l_intModes As Integer = 0
            For Each l_oMode As DataRow In f_Lignes(_oPlanning.dsModeAffichage.MODE_AFFICHAGE, "")
                If f_Zones_Entite(l_oMode, l_intNum, l_intNum) Then l_intModes += 1
            Next
            Return f_Controler_Usage(l_intModes, "des modes d'affichage utilisent l'entité")
        End Function

#End Region

#Region "Enregistrement et suppression"

        ''' <summary>
        ''' Désactive l'entité : sa configuration, ses valeurs, les valeurs que les tâches en
        ''' portent et les liaisons des autres entités vers elle sont effacées.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            Dim l_intNum As Integer = Enregistrement.NUM_ENTITE
            With _oPlanning
                For Each l_oTache As DataRow In f_Lignes(.dsTache.TACHE, "COD_ENTITE_" & l_intNum.ToString & " <> ''")
                    l_oTache("COD_ENTITE_" & l_intNum.ToString) = String.Empty
                Next
                If l_intNum < cst_MAX_ENTITE Then
                    For Each l_oEntite As dsEntite.ENTITERow In f_Lignes(.dsEntite.ENTITE, "COD_ENTITE_LIEE_" & l_intNum.ToString & " <> ''")
                        l_oEntite.COD_ENTITE_LIEE(l_intNum) = String.Empty
                    Next
                    For Each l_oConfig As dsConfigEntite.CONFIG_ENTITERow In f_Lignes(Table, f_Filtre("FLAG_LIAISON_ENTITE_" & l_intNum.ToString, True))
                        l_oConfig.LIAISON_ENTITE(l_intNum) = False
                    Next
                End If
                f_Supprimer_Lignes(.dsEntite.ENTITE, f_Filtre("NUM_ENTITE", l_intNum))
            End With
            Reset_Colonne_Registre()
            Enregistrement.Delete()
            Decharger()
            Return True
        End Function

        ''' <summary>
        ''' Oublie les largeurs de colonnes de la liste des valeurs de l'entité (ses zones ont
        ''' changé).
        ''' </summary>
        Public Sub Reset_Colonne_Registre()
            If Enregistrement Is Nothing Then Exit Sub
            _oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Liste_Colonnes_Entite, _
                                                       f_Cle_Colonnes(Enregistrement.NUM_ENTITE), Nothing)
        End Sub

        ''' <summary>
        ''' La zone p_intZone change du type p_eAncienType au type de la zone p_oZone (son
        ''' TypeDeZone) : les valeurs de l'entité sont converties, celles qui ne s'y prêtent pas
        ''' sont effacées.
        ''' </summary>
        Public Sub Convertit_ZoneParametrable(ByVal p_intZone As Integer, ByVal p_eAncienType As eNumTypeZone, ByVal p_oZone As Object)
            If Enregistrement Is Nothing Then Exit Sub
            Dim l_eNouveauType As eNumTypeZone = CType(p_oZone.TypeDeZone, eNumTypeZone)
            For Each l_oEntite As dsEntite.ENTITERow In f_Lignes(_oPlanning.dsEntite.ENTITE, f_Filtre("NUM_ENTITE", Enregistrement.NUM_ENTITE))
                Dim l_strValeur As String = claDataZoneParametrable.f_Convertir(p_eAncienType, l_eNouveauType, l_oEntite.DONNEE_PARAM(p_intZone))
                If l_strValeur <> l_oEntite.DONNEE_PARAM(p_intZone) Then l_oEntite.DONNEE_PARAM(p_intZone) = l_strValeur
            Next
        End Sub

#End Region

#Region "Décalage"

        ''' <summary>
        ''' Echange les données des entités n° p_intSource et p_intDestination : valeurs, valeurs
        ''' portées par les tâches, liaisons des autres entités, portée des marqueurs, zones des
        ''' modes d'affichage, largeurs de colonnes et attribution automatique des couleurs (les
        ''' configurations elles-mêmes sont renumérotées par leurs panneaux).
        ''' </summary>
        Public Sub Decaler(ByVal p_intSource As Integer, ByVal p_intDestination As Integer)
            If p_intSource = p_intDestination OrElse p_intSource < 1 OrElse p_intDestination < 1 _
               OrElse p_intSource > cst_MAX_ENTITE OrElse p_intDestination > cst_MAX_ENTITE Then Exit Sub
            With _oPlanning
                Dim l_tabSource() As DataRow = f_Lignes(.dsEntite.ENTITE, f_Filtre("NUM_ENTITE", p_intSource))
                Dim l_tabDestination() As DataRow = f_Lignes(.dsEntite.ENTITE, f_Filtre("NUM_ENTITE", p_intDestination))
                For Each l_oEntite As DataRow In l_tabSource
                    l_oEntite("NUM_ENTITE") = p_intDestination
                Next
                For Each l_oEntite As DataRow In l_tabDestination
                    l_oEntite("NUM_ENTITE") = p_intSource
                Next
                f_Echanger_Colonnes(.dsTache.TACHE, "COD_ENTITE_", p_intSource, p_intDestination)
                f_Echanger_Colonnes(.dsEntite.ENTITE, "COD_ENTITE_LIEE_", p_intSource, p_intDestination)
                f_Echanger_Colonnes(.dsEntite.ENTITE, "SUP_LIB_ENTITE_", p_intSource, p_intDestination)
                f_Echanger_Colonnes(Table, "FLAG_LIAISON_ENTITE_", p_intSource, p_intDestination)

                For Each l_oMarqueur As dsConfigMarqueur.CONFIG_MARQUEURRow In f_Lignes(.dsConfigMarqueur.CONFIG_MARQUEUR, "")
                    If l_oMarqueur.IsNUM_ENTITE_PORTEENull Then Continue For
                    If l_oMarqueur.NUM_ENTITE_PORTEE = p_intSource Then
                        l_oMarqueur.NUM_ENTITE_PORTEE = p_intDestination
                    ElseIf l_oMarqueur.NUM_ENTITE_PORTEE = p_intDestination Then
                        l_oMarqueur.NUM_ENTITE_PORTEE = p_intSource
                    End If
                Next
                For Each l_oMode As DataRow In f_Lignes(.dsModeAffichage.MODE_AFFICHAGE, "")
                    f_Zones_Entite(l_oMode, p_intSource, p_intDestination, True)
                Next

                Dim l_oColonnesSource As Object = .SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Liste_Colonnes_Entite, f_Cle_Colonnes(p_intSource))
                .SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Liste_Colonnes_Entite, f_Cle_Colonnes(p_intSource), _
                                                 .SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Liste_Colonnes_Entite, f_Cle_Colonnes(p_intDestination)))
                .SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Liste_Colonnes_Entite, f_Cle_Colonnes(p_intDestination), l_oColonnesSource)

                Dim l_tabCouleurs() As Boolean = TryCast(.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.PARAMETRE_SYSTEME, SysRegistre.eSousChapitreSysRegistre_General.PARAMETRE_SYSTEME, _
                                                                                        SysRegistre.eCleSysRegistre_AttibutionCouleur.COULEUR_AUTOMATIQUE), Boolean())
                If l_tabCouleurs IsNot Nothing Then
                    If l_tabCouleurs.Length < cst_MAX_ENTITE Then ReDim Preserve l_tabCouleurs(cst_MAX_ENTITE - 1)
                    Dim l_blnSource As Boolean = l_tabCouleurs(p_intSource - 1)
                    l_tabCouleurs(p_intSource - 1) = l_tabCouleurs(p_intDestination - 1)
                    l_tabCouleurs(p_intDestination - 1) = l_blnSource
                    .SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.PARAMETRE_SYSTEME, SysRegistre.eSousChapitreSysRegistre_General.PARAMETRE_SYSTEME, _
                                                     SysRegistre.eCleSysRegistre_AttibutionCouleur.COULEUR_AUTOMATIQUE, l_tabCouleurs)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Echange les valeurs des colonnes p_strPrefixe &amp; n des deux numéros dans toutes les
        ''' lignes (une colonne absente est ignorée).
        ''' </summary>
        Private Shared Sub f_Echanger_Colonnes(ByVal p_oTable As DataTable, ByVal p_strPrefixe As String, ByVal p_intNum1 As Integer, ByVal p_intNum2 As Integer)
            Dim l_strColonne1 As String = p_strPrefixe & p_intNum1.ToString
            Dim l_strColonne2 As String = p_strPrefixe & p_intNum2.ToString
            If Not p_oTable.Columns.Contains(l_strColonne1) OrElse Not p_oTable.Columns.Contains(l_strColonne2) Then Exit Sub
            For Each l_oLigne As DataRow In f_Lignes(p_oTable, "")
                Dim l_oValeur1 As Object = l_oLigne(l_strColonne1)
                If Object.Equals(l_oValeur1, l_oLigne(l_strColonne2)) Then Continue For
                l_oLigne(l_strColonne1) = l_oLigne(l_strColonne2)
                l_oLigne(l_strColonne2) = l_oValeur1
            Next
        End Sub

        ''' <summary>
        ''' Vrai si une zone (colonne ZONE_*) du mode d'affichage désigne l'entité n° p_intNum1 ;
        ''' avec p_blnEchanger, les zones des entités p_intNum1 et p_intNum2 sont échangées.
        ''' </summary>
        Private Shared Function f_Zones_Entite(ByVal p_oMode As DataRow, ByVal p_intNum1 As Integer, ByVal p_intNum2 As Integer, Optional ByVal p_blnEchanger As Boolean = False) As Boolean
            Dim l_blnTrouve As Boolean = False
            For Each l_oColonne As DataColumn In p_oMode.Table.Columns
                If Not l_oColonne.ColumnName.StartsWith("ZONE_") OrElse l_oColonne.DataType IsNot GetType(String) OrElse IsDBNull(p_oMode(l_oColonne)) Then Continue For
                Dim l_oZone As New claZoneDonnee(CStr(p_oMode(l_oColonne)))
                If l_oZone.TypeDonnee <> "ENTITE" OrElse (l_oZone.NumDonnee <> p_intNum1 AndAlso l_oZone.NumDonnee <> p_intNum2) Then Continue For
                If l_oZone.NumDonnee = p_intNum1 Then l_blnTrouve = True
                If p_blnEchanger Then
                    p_oMode(l_oColonne) = claZoneDonnee.BuildUniqueKey(l_oZone.Prefixe, l_oZone.TypeDonnee, If(l_oZone.NumDonnee = p_intNum1, p_intNum2, p_intNum1), l_oZone.NumParam)
                End If
            Next
            Return l_blnTrouve
        End Function

        Private Shared Function f_Cle_Colonnes(ByVal p_intNumEntite As Integer) As SysRegistre.eCleSysRegistre_Liste_Colonnes
            Return CType(SysRegistre.eCleSysRegistre_Liste_Colonnes.Entite_1 + p_intNumEntite - 1, SysRegistre.eCleSysRegistre_Liste_Colonnes)
        End Function

#End Region

    End Class

End Namespace
