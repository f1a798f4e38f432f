Imports CalreVo.Kernel

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Listes de tâches paramétrables (recherche, listes enregistrées) : le catalogue des champs
    ''' qu'une liste peut montrer ou filtrer (dsListeConfig : dtListeGroupe, dtListeChamp), la
    ''' lecture des tâches retenues dans une table "dt_liste" (une colonne par champ coché ou
    ''' requis), les listes de codes des sélecteurs de filtre et la suppression d'une liste
    ''' enregistrée (LISTE_PARAMETRABLE).
    ''' Restrictions de lecture (posées par la fenêtre avant Fill_Liste) : période
    ''' (Restriction_Date_Debut/Fin), sections, ressources, tâches, options
    ''' (claXMLListeParamTacheOptions, Flag_Inclure_Non_Planifie), puis filtres texte
    ''' (Filtre_Primaire, Filtre_Secondaire) en syntaxe de filtre de DataTable sur les colonnes
    ''' de la liste.
    ''' </summary>
    Public Class claAppListeParamTache

#Region "Constantes"

        ''' <summary>
        ''' Fill_Liste gives this name to the table it creates when the caller's DataSet has none.
        ''' It always works on Tables(0), so a first table that already exists is used whatever its
        ''' name.
        ''' </summary>
        Public Const NOM_TABLE_LISTE As String = "dt_liste"

        ' Groupes du catalogue
        Private Const GR_TACHE As String = "TACHE"
        Private Const GR_DATES As String = "DATES"
        Private Const GR_DUREES As String = "DUREES"
        ''' <summary>
        ''' The QUANTITES group is created only for industrial planning. In any other planning, a
        ''' field filed under it, such as the hidden unit field, gets no GroupName, because f_Champ
        ''' sets a group only when that group row exists.
        ''' </summary>
        Private Const GR_QUANTITES As String = "QUANTITES"
        Private Const GR_RESSOURCE As String = "RESSOURCE"
        Private Const GR_OPERATION As String = "OPERATION"
        Private Const GR_ENTITES As String = "ENTITES"
        Private Const GR_ELEMENTS As String = "ELEMENTS_TECHNIQUES"
        Private Const GR_ALERTES As String = "ALERTES"
        Private Const GR_MARQUEURS As String = "MARQUEURS"

        ' Champs toujours lus : identifiant, début (mise en évidence), unité (totaux)
        Private Shared ReadOnly _tabChampsObligatoires() As String = {"ID_TACHE", "DATE_DEBUT_TACHE", "COD_UNITE_OEUVRE"}

        ' Colonnes de la liste standard (nouvelle liste)
        Private Shared ReadOnly _tabChampsStandard() As String = {"ID_TACHE", "LIB_TACHE", "COD_RESSOURCE", "LIB_ACTIVITE", "DATE_DEBUT_TACHE", "DATE_FIN_TACHE", "DEGRE_AVANCEMENT"}

        ''' <summary>
        ''' f_Terminee treats any progress at or above this value as finished: 100 and 120 both
        ''' count, 99 does not.
        ''' </summary>
        Private Const AVANCEMENT_TERMINE As Integer = 100

#End Region

#Region "Variables"

        ''' <summary>
        ''' Every dataset read here comes from this object: tasks, resources, sections, operations,
        ''' units, entity, element and marker configurations, saved lists and user interdictions.
        ''' Its Type_Planning and Mode_Service at the time Initialiser runs decide which fields and
        ''' labels the catalogue gets.
        ''' </summary>
        Private _oPlanning As ClaAppPlanning
        ''' <summary>
        ''' Initialiser clears and refills this instance in place rather than replacing it, so a
        ''' reference obtained earlier through dsListeConfig sees the rebuilt catalogue.
        ''' </summary>
        Private _dsListeConfig As New dsListeConfig
        ' Lecture de la valeur de chaque champ du catalogue pour une tâche
        Private _dicChamps As New Dictionary(Of String, claChamp)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>
        ''' Running counter that gives each catalogue field its PickerPosition in registration
        ''' order: 0, 1, 2 and so on, hidden fields included. Initialiser resets it.
        ''' </summary>
        Private _intPosition As Integer

        Private _strMessageRefus As String = String.Empty

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' The catalogue is built lazily. Get_New_ListeParam, Fill_Liste and Refresh_Datarow_Liste
        ''' each call Initialiser when _dicChamps is still empty.
        ''' </summary>
        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            _oPlanning = p_oPlanning
        End Sub

#End Region

#Region "Restrictions de lecture"

        ''' <summary>Filtre (syntaxe DataTable) des restrictions imposées (" 1=2 " : liste vide).</summary>
        Public Property Filtre_Primaire As String = String.Empty

        ''' <summary>Filtre (syntaxe DataTable) des zones de filtre de la fenêtre.</summary>
        Public Property Filtre_Secondaire As String = String.Empty

        ''' <summary>Une tâche planifiée est retenue si elle finit après ce moment...</summary>
        Public Property Restriction_Date_Debut As Date = Date.MinValue

        ''' <summary>... et commence avant celui-ci.</summary>
        Public Property Restriction_Date_Fin As Date = Date.MaxValue

        ''' <summary>Sections retenues (vide : toutes).</summary>
        Public Property Liste_Groupes_Ressource As New List(Of String)

        ''' <summary>Ressources retenues (vide : toutes).</summary>
        Public Property Liste_Ressources As New List(Of String)

        ''' <summary>Tâches retenues (vide : toutes).</summary>
        Public Property Liste_Taches As New List(Of Integer)

        ''' <summary>Options de lecture (tâches terminées, uniquement verrouillées, en alerte...).</summary>
        Public Property Options As New claXMLListeParamTacheOptions

        ''' <summary>Les tâches à planifier sont lues (sans restriction de dates).</summary>
        Public Property Flag_Inclure_Non_Planifie As Boolean = True

#End Region

#Region "Catalogue des champs"

        ''' <summary>Catalogue des champs (rempli par Initialiser).</summary>
        Public ReadOnly Property dsListeConfig() As dsListeConfig
            Get
                Return _dsListeConfig
            End Get
        End Property

        ''' <summary>
        ''' Remplit le catalogue : groupes, puis champs de la tâche, de ses dates, durées,
        ''' quantités, ressource, opération, des entités et éléments techniques actifs, des
        ''' alertes et des marqueurs actifs. Aucun champ n'est coché ; leur ordre est -1.
        ''' </summary>
        Public Sub Initialiser()
            ' The dataset and the dictionary are cleared together to keep them in step. f_Champ
            ' skips any name already in _dicChamps, so a second Initialiser without this clear
            ' would add no field rows.
            _dsListeConfig.Clear()
            _dicChamps.Clear()
            _intPosition = 0
            ' This flag decides whether the quantities group and its six fields are offered, or
            ' only a hidden unit field.
            Dim l_blnIndus As Boolean = (_oPlanning.Type_Planning = eTypePlanning.Industrie)

            ' A group's position is the row count at the moment it is added, so this call order is
            ' the display order. In non-industrial planning QUANTITES is skipped, and RESSOURCE
            ' takes position 3 instead of 4.
            f_Groupe(GR_TACHE, "Tâche")
            f_Groupe(GR_DATES, "Dates")
            f_Groupe(GR_DUREES, "Durées")
            If l_blnIndus Then f_Groupe(GR_QUANTITES, "Quantités")
            f_Groupe(GR_RESSOURCE, If(_oPlanning.Mode_Service, "Ressource", "Machine"))
            f_Groupe(GR_OPERATION, "Opération")
            f_Groupe(GR_ENTITES, "Entités")
            f_Groupe(GR_ELEMENTS, "Eléments techniques")
            f_Groupe(GR_ALERTES, "Alertes et états")
            f_Groupe(GR_MARQUEURS, "Marqueurs")

            ' Tâche
            f_Champ(GR_TACHE, "ID_TACHE", "Identifiant", "Id.", eSchemaStyleChampListe.Integer, 60, GetType(Integer), Function(t) t.ID_TACHE)
            ' String columns that are null come back from f_Valeur as an empty string, not DBNull,
            ' so text filters compare against "".
            f_Champ(GR_TACHE, "ID_TACHE_ERP", "Identifiant externe", "Id. ext.", 0, 90, GetType(String), Function(t) f_Valeur(t, "ID_TACHE_ERP"))
            f_Champ(GR_TACHE, "LIB_TACHE", "Libellé de la tâche", "Tâche", 0, 180, GetType(String), Function(t) f_Valeur(t, "LIB_TACHE"))
            f_Champ(GR_TACHE, "MEMO_TACHE", "Mémo de la tâche", "Mémo", 0, 180, GetType(String), Function(t) f_Valeur(t, "MEMO_TACHE"))
            ' A null progress reads as 0, so such a task is neither finished nor excluded by the
            ' finished-task option.
            f_Champ(GR_TACHE, "DEGRE_AVANCEMENT", "Avancement", "Av.", eSchemaStyleChampListe.Percent, 50, GetType(Integer), Function(t) f_Valeur(t, "DEGRE_AVANCEMENT", 0))
            f_Champ(GR_TACHE, "FLAG_TACHE_A_PLANIFIER", "Tâche à planifier", "A planifier", eSchemaStyleChampListe.Boolean, 60, GetType(Boolean), Function(t) f_Drapeau(t, "FLAG_TACHE_A_PLANIFIER"))
            f_Champ(GR_TACHE, "FLAG_TACHE_VERROUILLEE", "Tâche verrouillée", "Verrou", eSchemaStyleChampListe.Boolean, 50, GetType(Boolean), Function(t) f_Drapeau(t, "FLAG_TACHE_VERROUILLEE"))
            ' This is a computed field with no column of its own in TACHE; it reports f_Terminee,
            ' the same test f_Retenue uses for Inclure_Termine.
            f_Champ(GR_TACHE, "TACHE_TERMINEE", "Tâche terminée", "Terminée", eSchemaStyleChampListe.Boolean, 60, GetType(Boolean), Function(t) f_Terminee(t))

            ' Dates
            f_Champ(GR_DATES, "DATE_DEBUT_TACHE", "Début de la tâche", "Début", eSchemaStyleChampListe.Seconde, 110, GetType(Date), Function(t) f_Valeur(t, "DATE_DEBUT_TACHE"))
            ' Date columns have no default, so a null date comes back from f_Valeur as Nothing and
            ' lands in the list as DBNull.
            f_Champ(GR_DATES, "DATE_FIN_TACHE", "Fin de la tâche", "Fin", eSchemaStyleChampListe.Seconde, 110, GetType(Date), Function(t) f_Valeur(t, "DATE_FIN_TACHE"))
            f_Champ(GR_DATES, "DATE_DEBUT_TRANSITION", "Début de la transition", "Début trans.", eSchemaStyleChampListe.Seconde, 110, GetType(Date), Function(t) f_Valeur(t, "DATE_DEBUT_TRANSITION"))
            f_Champ(GR_DATES, "DATE_DEBUT_PLUS_TOT_SAISIE", "Début au plus tôt", "Au plus tôt", eSchemaStyleChampListe.Seconde, 110, GetType(Date), Function(t) f_Valeur(t, "DATE_DEBUT_PLUS_TOT_SAISIE"))
            f_Champ(GR_DATES, "DATE_FIN_PLUS_TARD_SAISIE", "Fin au plus tard", "Au plus tard", eSchemaStyleChampListe.Seconde, 110, GetType(Date), Function(t) f_Valeur(t, "DATE_FIN_PLUS_TARD_SAISIE"))
            f_Champ(GR_DATES, "DATE_DEBUT_PLUS_TOT_CALCULEE", "Début au plus tôt calculé", "Au plus tôt calc.", eSchemaStyleChampListe.Seconde, 110, GetType(Date), Function(t) f_Valeur(t, "DATE_DEBUT_PLUS_TOT_CALCULEE"))
            f_Champ(GR_DATES, "DATE_FIN_PLUS_TARD_CALCULEE", "Fin au plus tard calculée", "Au plus tard calc.", eSchemaStyleChampListe.Seconde, 110, GetType(Date), Function(t) f_Valeur(t, "DATE_FIN_PLUS_TARD_CALCULEE"))

            ' Durées (minutes)
            f_Champ(GR_DUREES, "DUREE_TACHE_PLANIFIEE", "Durée planifiée", "Durée", eSchemaStyleChampListe.CodeTemps, 70, GetType(Integer), Function(t) f_Valeur(t, "DUREE_TACHE_PLANIFIEE", 0), p_blnSomme:=True)
            ' Durations are minutes. With a default of 0, a null duration still adds to a total
            ' (SumVisible) as zero.
            f_Champ(GR_DUREES, "DUREE_PASSAGE_PREVUE", "Durée de passage prévue", "Passage", eSchemaStyleChampListe.CodeTemps, 70, GetType(Integer), Function(t) f_Valeur(t, "DUREE_PASSAGE_PREVUE", 0), p_blnSomme:=True)
            f_Champ(GR_DUREES, "DUREE_PASSAGE_REALISEE", "Durée de passage réalisée", "Passage réal.", eSchemaStyleChampListe.CodeTemps, 70, GetType(Integer), Function(t) f_Valeur(t, "DUREE_PASSAGE_REALISEE", 0), p_blnSomme:=True)
            ' p_blnIndustrieSeul clears Planning_Projet and Planning_Service for this field, but
            ' the field is still registered in every planning type.
            f_Champ(GR_DUREES, "DUREE_REGLAGE_PLANIFIEE", "Durée de réglage", "Réglage", eSchemaStyleChampListe.CodeTemps, 70, GetType(Integer), Function(t) f_Valeur(t, "DUREE_REGLAGE_PLANIFIEE", 0), p_blnSomme:=True, p_blnIndustrieSeul:=True)
            f_Champ(GR_DUREES, "DUREE_TRANSITION", "Durée de transition", "Transition", eSchemaStyleChampListe.CodeTemps, 70, GetType(Integer), Function(t) f_Valeur(t, "DUREE_TRANSITION", 0), p_blnSomme:=True, p_blnIndustrieSeul:=True)

            ' Quantités (planning industriel)
            If l_blnIndus Then
                ' Quantities default to 0.0 as a Double, matching the Double column type so the
                ' value fits the list column.
                f_Champ(GR_QUANTITES, "QTE_PREVUE", "Quantité prévue", "Qté prévue", eSchemaStyleChampListe.Numeric2dec, 80, GetType(Double), Function(t) f_Valeur(t, "QTE_PREVUE", 0.0), p_blnSomme:=True, p_intDecimales:=2)
                f_Champ(GR_QUANTITES, "QTE_REALISEE", "Quantité réalisée", "Qté réal.", eSchemaStyleChampListe.Numeric2dec, 80, GetType(Double), Function(t) f_Valeur(t, "QTE_REALISEE", 0.0), p_blnSomme:=True, p_intDecimales:=2)
                ' Computed through f_Cadence: with QTE_PREVUE 150 and DUREE_PASSAGE_PREVUE 90
                ' minutes, the rate is 150 × 60 / 90 = 100 per hour. It has no SumVisible, since
                ' rates are not additive.
                f_Champ(GR_QUANTITES, "CADENCE_PREVUE", "Cadence prévue (par heure)", "Cadence", eSchemaStyleChampListe.Numeric2dec, 70, GetType(Double), Function(t) f_Cadence(t, "QTE_PREVUE", "DUREE_PASSAGE_PREVUE"), p_intDecimales:=2)
                f_Champ(GR_QUANTITES, "CADENCE_REALISEE", "Cadence réalisée (par heure)", "Cadence réal.", eSchemaStyleChampListe.Numeric2dec, 70, GetType(Double), Function(t) f_Cadence(t, "QTE_REALISEE", "DUREE_PASSAGE_REALISEE"), p_intDecimales:=2)
                ' The unit is not a task column: f_Code_Unite takes it from the machine, or from
                ' the operation when the machine has none. The join columns let the filter picker
                ' list UNITE_OEUVRE codes.
                f_Champ(GR_QUANTITES, "COD_UNITE_OEUVRE", "Code de l'unité d'oeuvre", "Unité", eSchemaStyleChampListe.PickerGeneriqueRepere, 60, GetType(String), Function(t) f_Code_Unite(t), "UNITE_OEUVRE", "COD_UNITE_OEUVRE", "LIB_UNITE_OEUVRE")
                ' The label is looked up from the computed unit code; an unknown or empty code
                ' gives an empty label through f_Libelle.
                f_Champ(GR_QUANTITES, "LIB_UNITE_OEUVRE", "Libellé de l'unité d'oeuvre", "Lib. unité", eSchemaStyleChampListe.PickerGeneriqueRepere, 100, GetType(String), Function(t) f_Libelle(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE.FindByCOD_UNITE_OEUVRE(f_Code_Unite(t)), "LIB_UNITE_OEUVRE"), "UNITE_OEUVRE", "COD_UNITE_OEUVRE", "LIB_UNITE_OEUVRE")
            Else
                ' L'unité reste lue (totaux) sans être proposée
                f_Champ(GR_QUANTITES, "COD_UNITE_OEUVRE", "Code de l'unité d'oeuvre", "Unité", 0, 60, GetType(String), Function(t) f_Code_Unite(t), p_blnProposer:=False)
            End If

            ' Ressource et section
            Dim l_strRessource As String = If(_oPlanning.Mode_Service, "ressource", "machine")
            ' The code and title wording follows Mode_Service: "ressource" in service mode,
            ' "machine" otherwise. The join columns feed Fill_Picker_CodeLibelle for the RESSOURCE
            ' table.
            f_Champ(GR_RESSOURCE, "COD_RESSOURCE", "Code " & l_strRessource, "Code " & l_strRessource, eSchemaStyleChampListe.PickerGeneriqueRepere, 80, GetType(String), Function(t) f_Valeur(t, "COD_RESSOURCE"), "RESSOURCE", "COD_RESSOURCE", "LIB_RESSOURCE")
            ' Label fields store only a lookup of the task's code; f_Libelle returns an empty
            ' string when the code is not found or its row is deleted.
            f_Champ(GR_RESSOURCE, "LIB_RESSOURCE", "Libellé " & l_strRessource, "Lib. " & l_strRessource, eSchemaStyleChampListe.PickerGeneriqueRepere, 140, GetType(String), Function(t) f_Libelle(_oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(f_Valeur(t, "COD_RESSOURCE").ToString), "LIB_RESSOURCE"), "RESSOURCE", "COD_RESSOURCE", "LIB_RESSOURCE")
            ' The section is read from the task's own COD_GROUPE_RESSOURCE column, the same value
            ' f_Retenue tests against Liste_Groupes_Ressource.
            f_Champ(GR_RESSOURCE, "COD_GROUPE_RESSOURCE", "Code section", "Section", eSchemaStyleChampListe.PickerGeneriqueRepere, 80, GetType(String), Function(t) f_Valeur(t, "COD_GROUPE_RESSOURCE"), "GROUPE_RESSOURCE", "COD_GROUPE_RESSOURCE", "LIB_GROUPE_RESSOURCE")
            f_Champ(GR_RESSOURCE, "LIB_GROUPE_RESSOURCE", "Libellé section", "Lib. section", eSchemaStyleChampListe.PickerGeneriqueRepere, 140, GetType(String), Function(t) f_Libelle(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(f_Valeur(t, "COD_GROUPE_RESSOURCE").ToString), "LIB_GROUPE_RESSOURCE"), "GROUPE_RESSOURCE", "COD_GROUPE_RESSOURCE", "LIB_GROUPE_RESSOURCE")

            ' Opération
            f_Champ(GR_OPERATION, "COD_ACTIVITE", "Code opération", "Opération", eSchemaStyleChampListe.PickerGeneriqueRepere, 80, GetType(String), Function(t) f_Valeur(t, "COD_ACTIVITE"), "ACTIVITE", "COD_ACTIVITE", "LIB_ACTIVITE")
            ' The operation label is found through the task's COD_ACTIVITE, in the same way as the
            ' resource and section labels.
            f_Champ(GR_OPERATION, "LIB_ACTIVITE", "Libellé opération", "Lib. opération", eSchemaStyleChampListe.PickerGeneriqueRepere, 140, GetType(String), Function(t) f_Libelle(_oPlanning.dsActivite.ACTIVITE.FindByCOD_ACTIVITE(f_Valeur(t, "COD_ACTIVITE").ToString), "LIB_ACTIVITE"), "ACTIVITE", "COD_ACTIVITE", "LIB_ACTIVITE")

            ' Entités actives
            For Each l_oConfig As dsConfigEntite.CONFIG_ENTITERow In _oPlanning.dsConfigEntite.CONFIG_ENTITE.Select("", "NUM_ENTITE", DataViewRowState.CurrentRows)
                ' Configurations come sorted by number with deleted rows excluded, so entity
                ' fields appear in entity-number order. Inactive entities add no field, so a saved
                ' list naming one is later skipped by Fill_Liste.
                If Not f_Actif(l_oConfig) Then Continue For
                Dim l_intNum As Integer = l_oConfig.NUM_ENTITE
                ' An empty or blank label falls back to a numbered name: entity 3 with no
                ' LABEL_ENTITE becomes "Entité 3", and its code field's long name becomes "Code
                ' Entité 3".
                Dim l_strLabel As String = f_Texte(l_oConfig("LABEL_ENTITE"), "Entité " & l_intNum)
                ' l_intNum is declared inside the loop body, so each lambda reads its own entity
                ' number. The code comes from the task column COD_ENTITE_n, and the number also
                ' goes to NumDonnee so the picker filters ENTITE on it.
                f_Champ(GR_ENTITES, "COD_ENTITE_" & l_intNum, f_Texte(l_oConfig("LABEL_COD_ENTITE"), "Code " & l_strLabel), l_strLabel, eSchemaStyleChampListe.PickerGeneriqueRepere, 80, GetType(String), _
                        Function(t) f_Code_Entite(t, l_intNum), "ENTITE", "COD_ENTITE", "LIB_ENTITE", l_intNum)
                ' The label lookup needs both the entity number and the code, since ENTITE is
                ' keyed on the pair.
                f_Champ(GR_ENTITES, "LIB_ENTITE_" & l_intNum, f_Texte(l_oConfig("LABEL_LIB_ENTITE"), "Libellé " & l_strLabel), "Lib. " & l_strLabel, eSchemaStyleChampListe.PickerGeneriqueRepere, 140, GetType(String), _
                        Function(t) f_Libelle(_oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(l_intNum, f_Code_Entite(t, l_intNum)), "LIB_ENTITE"), "ENTITE", "COD_ENTITE", "LIB_ENTITE", l_intNum)
            Next

            ' Eléments techniques actifs
            For Each l_oConfig As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow In _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.Select("", "NUM_ELEMENT_TECHNIQUE", DataViewRowState.CurrentRows)
                ' Element configurations follow the same rules as entities: number order, inactive
                ' ones skipped, numbered fallback labels.
                If Not f_Actif(l_oConfig) Then Continue For
                Dim l_intNum As Integer = l_oConfig.NUM_ELEMENT_TECHNIQUE
                Dim l_strLabel As String = f_Texte(l_oConfig("LABEL_ELEMENT_TECHNIQUE"), "Elément technique " & l_intNum)
                ' Unlike entities, the element code is not a task column; f_Code_Element searches
                ' the task's TACHE_ELEMENT_TECHNIQUE child rows for the matching number.
                f_Champ(GR_ELEMENTS, "COD_ELEMENT_TECHNIQUE_" & l_intNum, f_Texte(l_oConfig("LABEL_COD_ELEMENT_TECHNIQUE"), "Code " & l_strLabel), l_strLabel, eSchemaStyleChampListe.PickerGeneriqueRepere, 80, GetType(String), _
                        Function(t) f_Code_Element(t, l_intNum), "ELEMENT_TECHNIQUE", "COD_ELEMENT_TECHNIQUE", "LIB_ELEMENT_TECHNIQUE", l_intNum, p_blnIndustrieSeul:=True)
                ' The element label is found through the number and code pair, as for entities;
                ' both element fields are flagged industrial-only.
                f_Champ(GR_ELEMENTS, "LIB_ELEMENT_TECHNIQUE_" & l_intNum, f_Texte(l_oConfig("LABEL_LIB_ELEMENT_TECHNIQUE"), "Libellé " & l_strLabel), "Lib. " & l_strLabel, eSchemaStyleChampListe.PickerGeneriqueRepere, 140, GetType(String), _
                        Function(t) f_Libelle(_oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(l_intNum, f_Code_Element(t, l_intNum)), "LIB_ELEMENT_TECHNIQUE"), _
                        "ELEMENT_TECHNIQUE", "COD_ELEMENT_TECHNIQUE", "LIB_ELEMENT_TECHNIQUE", l_intNum, p_blnIndustrieSeul:=True)
            Next

            ' Alertes et états
            f_Champ(GR_ALERTES, "ALERTE_RETARD", "Alerte fin trop tard", "Retard", eSchemaStyleChampListe.Boolean, 50, GetType(Boolean), Function(t) (f_Alerte(t) And eAlerteTache.TropTard) <> 0)
            ' NUM_ALERTE_TACHE is read as bit flags, and each field tests one flag with And. A
            ' task whose value carries both the TropTard and TropTot bits shows both ALERTE_RETARD
            ' and ALERTE_TROP_TOT as True.
            f_Champ(GR_ALERTES, "ALERTE_RISQUE_RETARD", "Alerte risque de fin trop tard", "Risque", eSchemaStyleChampListe.Boolean, 50, GetType(Boolean), Function(t) (f_Alerte(t) And eAlerteTache.RisqueTropTard) <> 0)
            f_Champ(GR_ALERTES, "ALERTE_TROP_TOT", "Alerte début trop tôt", "Trop tôt", eSchemaStyleChampListe.Boolean, 50, GetType(Boolean), Function(t) (f_Alerte(t) And eAlerteTache.TropTot) <> 0)
            ' Cycle and manual alerts are separate numbers rather than bits; any value above zero
            ' means the alert is on, and null reads as 0.
            f_Champ(GR_ALERTES, "ALERTE_CYCLE", "Alerte cycle de liens", "Cycle", eSchemaStyleChampListe.Boolean, 50, GetType(Boolean), Function(t) CInt(f_Valeur(t, "NUM_ALERTE_CYCLE", 0)) > 0)
            f_Champ(GR_ALERTES, "ALERTE_MANUELLE", "Alerte manuelle", "Alerte man.", eSchemaStyleChampListe.Boolean, 50, GetType(Boolean), Function(t) CInt(f_Valeur(t, "NUM_ALERTE_MANUELLE", 0)) > 0)
            f_Champ(GR_ALERTES, "LIB_ALERTE_MANUELLE", "Libellé de l'alerte manuelle", "Lib. alerte", 0, 150, GetType(String), Function(t) f_Valeur(t, "LIB_ALERTE_MANUELLE"))
            f_Champ(GR_ALERTES, "LIB_ALERTE_COMMENTAIRE", "Commentaire de l'alerte", "Commentaire", 0, 150, GetType(String), Function(t) f_Valeur(t, "LIB_ALERTE_COMMENTAIRE"))
            ' True when one of the task's active markers carries an alert number above zero,
            ' through f_Alerte_Marqueur.
            f_Champ(GR_ALERTES, "ALERTE_MARQUEUR", "Alerte d'un marqueur", "Alerte marq.", eSchemaStyleChampListe.Boolean, 50, GetType(Boolean), Function(t) f_Alerte_Marqueur(t))
            ' Only an exact value of 1 marks the task as to be checked; 0, null (read as 0) or any
            ' other number gives False. f_Retenue uses the same test for Uniq_AControler.
            f_Champ(GR_ALERTES, "A_CONTROLER", "Tâche à contrôler", "A contrôler", eSchemaStyleChampListe.Boolean, 50, GetType(Boolean), Function(t) CInt(f_Valeur(t, "SUP_A_CONTROLER", 0)) = 1)

            ' Marqueurs actifs
            For Each l_oConfig As dsConfigMarqueur.CONFIG_MARQUEURRow In _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR", DataViewRowState.CurrentRows)
                ' Each active marker becomes one Boolean column named MARQUEUR_n, whose value
                ' comes from TACHE_MARQUEUR.IsActif for that task and number.
                If Not f_Actif(l_oConfig) Then Continue For
                Dim l_intNum As Integer = l_oConfig.NUM_MARQUEUR
                Dim l_strLabel As String = f_Texte(l_oConfig("LABEL_MARQUEUR"), "Marqueur " & l_intNum)
                ' Marker fields are plain Booleans without a join table, so PickerEnabled stays
                ' False for them.
                f_Champ(GR_MARQUEURS, "MARQUEUR_" & l_intNum, l_strLabel, l_strLabel, eSchemaStyleChampListe.Boolean, 50, GetType(Boolean), _
                        Function(t) _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.IsActif(t.ID_TACHE, l_intNum))
            Next

            ' Groupes restés vides retirés (sélecteurs)
            For Each l_oGroupe As dsListeConfig.dtListeGroupeRow In _dsListeConfig.dtListeGroupe.Select()
                ' A group is removed when no field row names it, for instance ENTITES when no
                ' entity configuration is active. PrepareString makes the group name usable inside
                ' the Select filter expression.
                If _dsListeConfig.dtListeChamp.Select("GroupName = " & SqlTools.PrepareString(l_oGroupe.GroupName)).Length = 0 Then l_oGroupe.Delete()
            Next
            ' Commits the new rows and the group deletions, so deleted groups leave the table and
            ' the catalogue holds no pending changes.
            _dsListeConfig.AcceptChanges()
        End Sub

        ''' <summary>
        ''' Paramètres d'une nouvelle liste : colonnes standard, tri par début, tâches à planifier
        ''' et terminées comprises, pas de restriction.
        ''' </summary>
        Public Function Get_New_ListeParam() As claXMLListeParamTache
            ' Builds the catalogue on first use so the lookups below can find the standard fields.
            If _dicChamps.Count = 0 Then Initialiser()
            Dim l_oXML As New claXMLListeParamTache
            For Each l_strChamp As String In _tabChampsStandard
                Dim l_oLigne As dsListeConfig.dtListeChampRow = _dsListeConfig.dtListeChamp.FindByFieldName(l_strChamp)
                ' A standard field that is absent from the catalogue, or registered as hidden, is
                ' skipped, so the new list holds only columns the grid can show.
                If l_oLigne Is Nothing OrElse Not l_oLigne.GridEnabled Then Continue For
                Dim l_oChamp As New claXMLListeParamChamp
                l_oChamp.FieldName = l_strChamp
                ' Each standard column starts at the width set for it in the catalogue.
                l_oChamp.Width = l_oLigne.Width
                l_oXML.Tableau_Champs.Add(l_oChamp)
            Next
            ' The single default sort key is the start date, ascending, at index 0; every other
            ' setting of the new claXMLListeParamTache is left as that class sets it.
            Dim l_oTri As New claXMLListeParamTri
            l_oTri.Index = 0
            l_oTri.FieldName = "DATE_DEBUT_TACHE"
            l_oTri.Ascending = True
            l_oXML.Tableau_Tri.Add(l_oTri)
            Return l_oXML
        End Function

#End Region

#Region "Lecture de la liste"

        ''' <summary>
        ''' Remplit la table "dt_liste" de p_ds (créée au besoin) : ID_TACHE, DATE_DEBUT_TACHE,
        ''' COD_UNITE_OEUVRE et une colonne par champ coché ou requis de p_dtChamp (et sa colonne
        ''' de filtre) ; avec p_eDemande = Datas, une ligne par tâche retenue (restrictions, options,
        ''' puis Filtre_Primaire et Filtre_Secondaire). Un filtre mal écrit lève une exception.
        ''' </summary>
        Public Sub Fill_Liste(ByRef p_ds As DataSet, ByVal p_dtChamp As dsListeConfig.dtListeChampDataTable, ByVal p_eDemande As eDemandeRequeteSQL)
            ' Builds the catalogue first, since columns and values are resolved through
            ' _dicChamps.
            If _dicChamps.Count = 0 Then Initialiser()
            ' p_ds is ByRef, so a caller that passes Nothing receives the new DataSet.
            If p_ds Is Nothing Then p_ds = New DataSet
            If p_ds.Tables.Count = 0 Then p_ds.Tables.Add(New DataTable(NOM_TABLE_LISTE))
            Dim l_oTable As DataTable = p_ds.Tables(0)
            ' Rows are cleared but existing columns are kept, so after a change of selection the
            ' table can still carry columns from an earlier call; they stay empty in new rows.
            l_oTable.Rows.Clear()
            ' Makes string comparisons in the Select call below, and so in both text filters,
            ' ignore case.
            l_oTable.CaseSensitive = False

            ' Colonnes
            Dim l_colNoms As New List(Of String)(_tabChampsObligatoires)
            ' The mandatory fields come first, then checked or required fields in p_dtChamp order,
            ' each followed by its filter column. Contains keeps every name once.
            If p_dtChamp IsNot Nothing Then
                For Each l_oLigne As dsListeConfig.dtListeChampRow In p_dtChamp.Select("Checked = True OR Required = True")
                    If Not l_colNoms.Contains(l_oLigne.FieldName) Then l_colNoms.Add(l_oLigne.FieldName)
                    If Not l_oLigne.IsFilterColumnNull AndAlso l_oLigne.FilterColumn.Length > 0 AndAlso Not l_colNoms.Contains(l_oLigne.FilterColumn) Then l_colNoms.Add(l_oLigne.FilterColumn)
                Next
            End If
            Dim l_colChamps As New List(Of claChamp)
            For Each l_strNom As String In l_colNoms
                Dim l_oChamp As claChamp = Nothing
                ' Names with no catalogue entry, such as a field for an entity that is no longer
                ' active, get no column and no value.
                If Not _dicChamps.TryGetValue(l_strNom, l_oChamp) Then Continue For
                ' The column type comes from the catalogue entry; a column that already exists
                ' from an earlier call is reused as it is.
                If Not l_oTable.Columns.Contains(l_oChamp.Nom) Then l_oTable.Columns.Add(l_oChamp.Nom, l_oChamp.Type)
                l_colChamps.Add(l_oChamp)
            Next
            ' The key on ID_TACHE is set only once per table. It lets the caller find a task's row
            ' with Rows.Find, for example before Refresh_Datarow_Liste.
            If l_oTable.PrimaryKey.Length = 0 Then l_oTable.PrimaryKey = New DataColumn() {l_oTable.Columns("ID_TACHE")}
            ' Any request other than Datas stops here, with the columns and key ready and no rows.
            If p_eDemande <> eDemandeRequeteSQL.Datas Then Exit Sub

            ' Lignes des tâches retenues
            l_oTable.BeginLoadData()
            ' BeginLoadData suspends notifications, index upkeep and constraint checks while rows
            ' are added; EndLoadData restores them. Tasks come in ID order, with deleted rows
            ' excluded.
            For Each l_oTache As dsTache.TACHERow In _oPlanning.dsTache.TACHE.Select("", "ID_TACHE", DataViewRowState.CurrentRows)
                If Not f_Retenue(l_oTache) Then Continue For
                Dim l_oLigne As DataRow = l_oTable.NewRow
                f_Remplir(l_oLigne, l_oTache, l_colChamps)
                l_oTable.Rows.Add(l_oLigne)
            Next
            l_oTable.EndLoadData()

            ' Filtres texte
            Dim l_strFiltre As String = String.Empty
            ' The two text filters are joined with SqlTools.addAnd, primary first. The combined
            ' expression is evaluated on the list's own column names, so it can only refer to
            ' columns created above.
            SqlTools.addAnd(l_strFiltre, Filtre_Primaire)
            SqlTools.addAnd(l_strFiltre, Filtre_Secondaire)
            If l_strFiltre.Trim.Length > 0 Then
                ' Select returns the rows that match; keeping them in a HashSet makes each
                ' membership test constant time. Rows are removed from the end backwards so the
                ' remaining indexes stay valid. With Filtre_Primaire " 1=2 ", no row matches and
                ' every row is removed.
                Dim l_colGardees As New HashSet(Of DataRow)(l_oTable.Select(l_strFiltre))
                For i As Integer = l_oTable.Rows.Count - 1 To 0 Step -1
                    If Not l_colGardees.Contains(l_oTable.Rows(i)) Then l_oTable.Rows.RemoveAt(i)
                Next
            End If
            ' Leaves every row Unchanged, so later edits in the list show up as the only pending
            ' changes.
            l_oTable.AcceptChanges()
        End Sub

        ''' <summary>
        ''' Relit, pour une ligne de la liste, les valeurs de sa tâche (après une modification) ;
        ''' la ligne d'une tâche qui n'existe plus est supprimée.
        ''' </summary>
        Public Sub Refresh_Datarow_Liste(ByVal p_oLigne As DataRow)
            ' Deleted or detached rows have no current values to read or write, so they are left
            ' alone.
            If p_oLigne Is Nothing OrElse p_oLigne.RowState = DataRowState.Deleted OrElse p_oLigne.RowState = DataRowState.Detached Then Exit Sub
            If _dicChamps.Count = 0 Then Initialiser()
            ' The row's ID_TACHE finds the task in the planning's TACHE table.
            Dim l_oTache As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(CInt(p_oLigne("ID_TACHE")))
            If l_oTache Is Nothing OrElse l_oTache.RowState = DataRowState.Deleted Then
                ' Delete followed by AcceptChanges takes the row out of the list table entirely;
                ' the table-wide AcceptChanges also commits any other pending change in that
                ' table.
                p_oLigne.Delete()
                p_oLigne.Table.AcceptChanges()
                Exit Sub
            End If
            ' The fields refreshed are the catalogue fields that have a column in this row's
            ' table, not the checked fields Fill_Liste used; leftover columns from earlier
            ' selections are therefore refreshed too.
            Dim l_colChamps As New List(Of claChamp)
            For Each l_oColonne As DataColumn In p_oLigne.Table.Columns
                Dim l_oChamp As claChamp = Nothing
                If _dicChamps.TryGetValue(l_oColonne.ColumnName, l_oChamp) Then l_colChamps.Add(l_oChamp)
            Next
            f_Remplir(p_oLigne, l_oTache, l_colChamps)
            ' Marks the refreshed values as current, so the refresh itself is not seen as an edit.
            p_oLigne.AcceptChanges()
        End Sub

        ' Valeurs des champs de la tâche dans la ligne
        Private Sub f_Remplir(ByVal p_oLigne As DataRow, ByVal p_oTache As dsTache.TACHERow, ByVal p_colChamps As List(Of claChamp))
            For Each l_oChamp As claChamp In p_colChamps
                Dim l_oValeur As Object = l_oChamp.Valeur(p_oTache)
                ' A reader that returns Nothing, such as f_Cadence with no duration or a null
                ' date, is stored as DBNull.Value so the cell shows as empty.
                p_oLigne(l_oChamp.Nom) = If(l_oValeur Is Nothing, DBNull.Value, l_oValeur)
            Next
        End Sub

        ''' <summary>
        ''' La tâche passe les restrictions : tâches choisies, sections, ressources, à planifier,
        ''' période (tâches planifiées), terminées, puis options « uniquement ».
        ''' </summary>
        Private Function f_Retenue(ByVal p_oTache As dsTache.TACHERow) As Boolean
            ' Each list restriction applies only when the list is non-empty. Codes are compared
            ' with List.Contains, an exact, case-sensitive match on the task's own column values.
            If Liste_Taches IsNot Nothing AndAlso Liste_Taches.Count > 0 AndAlso Not Liste_Taches.Contains(p_oTache.ID_TACHE) Then Return False
            If Liste_Groupes_Ressource IsNot Nothing AndAlso Liste_Groupes_Ressource.Count > 0 _
               AndAlso Not Liste_Groupes_Ressource.Contains(f_Valeur(p_oTache, "COD_GROUPE_RESSOURCE").ToString) Then Return False
            If Liste_Ressources IsNot Nothing AndAlso Liste_Ressources.Count > 0 _
               AndAlso Not Liste_Ressources.Contains(f_Valeur(p_oTache, "COD_RESSOURCE").ToString) Then Return False

            ' Tasks still to be planned skip the period test entirely; they are kept or dropped
            ' only by Flag_Inclure_Non_Planifie.
            If f_Drapeau(p_oTache, "FLAG_TACHE_A_PLANIFIER") Then
                If Not Flag_Inclure_Non_Planifie Then Return False
            Else
                Dim l_oFin As Object = f_Valeur(p_oTache, "DATE_FIN_TACHE")
                Dim l_oDebut As Object = f_Valeur(p_oTache, "DATE_DEBUT_TACHE")
                ' The period test is an overlap: a task is kept when it ends at or after
                ' Restriction_Date_Debut and starts at or before Restriction_Date_Fin. With a
                ' period from day 10 to day 20, a task from day 18 to day 25 is kept, and one
                ' ending on day 9 is dropped. A null date leaves its bound untested.
                If l_oFin IsNot Nothing AndAlso CDate(l_oFin) < Restriction_Date_Debut Then Return False
                If l_oDebut IsNot Nothing AndAlso CDate(l_oDebut) > Restriction_Date_Fin Then Return False
            End If

            ' With no Options set, a fresh options object supplies the defaults, so the checks
            ' below still run.
            Dim l_oOptions As claXMLListeParamTacheOptions = If(Options, New claXMLListeParamTacheOptions)
            ' Finished tasks are dropped unless Inclure_Termine is set; the "Uniq" options below
            ' each narrow the list further.
            If Not l_oOptions.Inclure_Termine AndAlso f_Terminee(p_oTache) Then Return False
            If l_oOptions.Uniq_Verrouille AndAlso Not f_Drapeau(p_oTache, "FLAG_TACHE_VERROUILLEE") Then Return False
            If l_oOptions.Uniq_AControler AndAlso CInt(f_Valeur(p_oTache, "SUP_A_CONTROLER", 0)) <> 1 Then Return False
            If l_oOptions.Uniq_Alerte AndAlso Not f_En_Alerte(p_oTache, l_oOptions) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' La tâche a une des alertes cochées (toute alerte si aucun type n'est coché).
        ''' </summary>
        Private Function f_En_Alerte(ByVal p_oTache As dsTache.TACHERow, ByVal p_oOptions As claXMLListeParamTacheOptions) As Boolean
            ' All six alert kinds are worked out first, with the same tests as the catalogue's
            ' alert fields, so the filter and the displayed columns agree.
            Dim l_intAlerte As Integer = f_Alerte(p_oTache)
            Dim l_blnRetard As Boolean = (l_intAlerte And eAlerteTache.TropTard) <> 0
            Dim l_blnRisque As Boolean = (l_intAlerte And eAlerteTache.RisqueTropTard) <> 0
            Dim l_blnTropTot As Boolean = (l_intAlerte And eAlerteTache.TropTot) <> 0
            Dim l_blnCycle As Boolean = CInt(f_Valeur(p_oTache, "NUM_ALERTE_CYCLE", 0)) > 0
            Dim l_blnManuelle As Boolean = CInt(f_Valeur(p_oTache, "NUM_ALERTE_MANUELLE", 0)) > 0
            Dim l_blnMarqueur As Boolean = f_Alerte_Marqueur(p_oTache)
            With p_oOptions
                ' When no alert kind is ticked, any alert qualifies.
                If Not (.Uniq_Alerte_Retard OrElse .Uniq_Alerte_Risque_Retard OrElse .Uniq_Alerte_Trop_Tot OrElse .Uniq_Alerte_Cycle_Systeme _
                        OrElse .Uniq_Alerte_Manuelle OrElse .Uniq_Alerte_Marqueur) Then
                    Return l_blnRetard OrElse l_blnRisque OrElse l_blnTropTot OrElse l_blnCycle OrElse l_blnManuelle OrElse l_blnMarqueur
                End If
                ' Otherwise only the ticked kinds count. With just Uniq_Alerte_Cycle_Systeme
                ' ticked, a task whose only alert is the TropTard bit is dropped.
                Return (.Uniq_Alerte_Retard AndAlso l_blnRetard) OrElse (.Uniq_Alerte_Risque_Retard AndAlso l_blnRisque) _
                    OrElse (.Uniq_Alerte_Trop_Tot AndAlso l_blnTropTot) OrElse (.Uniq_Alerte_Cycle_Systeme AndAlso l_blnCycle) _
                    OrElse (.Uniq_Alerte_Manuelle AndAlso l_blnManuelle) OrElse (.Uniq_Alerte_Marqueur AndAlso l_blnMarqueur)
            End With
        End Function

#End Region

#Region "Sélecteurs de filtre"

        ''' <summary>
        ''' Codes et libellés proposés par le sélecteur d'un filtre : p_ds reçoit une table
        ''' nommée p_strTable (RESSOURCE, GROUPE_RESSOURCE, ACTIVITE, UNITE_OEUVRE, ENTITE ou
        ''' ELEMENT_TECHNIQUE, ces deux derniers pour la donnée p_intNumDonnee) et p_strTri son
        ''' ordre ; p_ds vaut Nothing pour une autre table.
        ''' </summary>
        Public Sub Fill_Picker_CodeLibelle(ByVal p_strTable As String, ByVal p_intNumDonnee As Integer, ByRef p_ds As DataSet, ByRef p_strTri As String)
            Dim l_oSource As DataTable
            Dim l_strFiltre As String = String.Empty
            ' The table name is matched without regard to case. The upper-cased name is also used
            ' as the result table's name and in its sort expression.
            Dim l_strSuffixe As String = If(p_strTable, String.Empty).ToUpperInvariant
            Select Case l_strSuffixe
                Case "RESSOURCE" : l_oSource = _oPlanning.dsRessource.RESSOURCE
                Case "GROUPE_RESSOURCE" : l_oSource = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE
                Case "ACTIVITE" : l_oSource = _oPlanning.dsActivite.ACTIVITE
                Case "UNITE_OEUVRE" : l_oSource = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE
                Case "ENTITE"
                    l_oSource = _oPlanning.dsEntite.ENTITE
                    ' ENTITE and ELEMENT_TECHNIQUE rows are kept only for the requested data
                    ' number; p_intNumDonnee is ignored for the other tables.
                    l_strFiltre = "NUM_ENTITE = " & p_intNumDonnee.ToString
                Case "ELEMENT_TECHNIQUE"
                    l_oSource = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE
                    l_strFiltre = "NUM_ELEMENT_TECHNIQUE = " & p_intNumDonnee.ToString
                Case Else
                    ' For an unknown table, p_ds becomes Nothing and p_strTri keeps whatever the
                    ' caller passed in.
                    p_ds = Nothing
                    Exit Sub
            End Select

            ' The view excludes deleted rows. ToTable copies the rest into a new table, so the
            ' added column and AcceptChanges below do not touch the planning's data.
            Dim l_oVue As New DataView(l_oSource, l_strFiltre, String.Empty, DataViewRowState.CurrentRows)
            Dim l_oTable As DataTable = l_oVue.ToTable(l_strSuffixe)
            ' La ressource porte le libellé de sa section (filtre par section du sélecteur)
            If l_strSuffixe = "RESSOURCE" AndAlso Not l_oTable.Columns.Contains("LIB_GROUPE_RESSOURCE") Then
                ' Each resource row gets its section's label, empty when the section code is blank
                ' or not found, so the selector can filter resources by section.
                l_oTable.Columns.Add("LIB_GROUPE_RESSOURCE", GetType(String))
                For Each l_oLigne As DataRow In l_oTable.Rows
                    l_oLigne("LIB_GROUPE_RESSOURCE") = f_Libelle(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(f_Texte(l_oLigne("COD_GROUPE_RESSOURCE"), String.Empty)), "LIB_GROUPE_RESSOURCE")
                Next
            End If
            l_oTable.AcceptChanges()
            ' Each call hands back a new DataSet holding only the copied table.
            p_ds = New DataSet
            p_ds.Tables.Add(l_oTable)
            ' The sort puts ORDRE first when the table has that column: for ACTIVITE with ORDRE it
            ' gives "ORDRE, COD_ACTIVITE", and without ORDRE just "COD_ACTIVITE".
            p_strTri = If(l_oTable.Columns.Contains("ORDRE"), "ORDRE, COD_" & l_strSuffixe, "COD_" & l_strSuffixe)
        End Sub

#End Region

#Region "Suppression d'une liste enregistrée"

        ''' <summary>Raison du dernier refus de suppression.</summary>
        Public ReadOnly Property MessageRefus() As String
            Get
                Return _strMessageRefus
            End Get
        End Property

        ''' <summary>
        ''' Supprime la liste enregistrée p_intIdListe et ses interdictions d'utilisateurs ; les
        ''' listes suivantes remontent d'un rang. False (et MessageRefus) si elle n'existe pas.
        ''' </summary>
        Public Function SupprimerListe(ByVal p_intIdListe As Integer) As Boolean
            ' Cleared at the start, so a successful call leaves no stale message.
            _strMessageRefus = String.Empty
            Dim l_oListe As dsListeParametrable.LISTE_PARAMETRABLERow = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.FindByID_LISTE_PARAMETRABLE(p_intIdListe)
            If l_oListe Is Nothing OrElse l_oListe.RowState = DataRowState.Deleted Then
                _strMessageRefus = "La liste n° " & p_intIdListe.ToString & " n'existe pas."
                Return False
            End If
            ' The list's user interdictions are marked Deleted first; nothing in this method
            ' commits the deletions.
            For Each l_oInterdit As DataRow In _oPlanning.dsSysUser.SYS_USER_LISTE_PARAMETRABLE_INTERDIT.Select("ID_LISTE_PARAMETRABLE = " & p_intIdListe.ToString, "", DataViewRowState.CurrentRows)
                l_oInterdit.Delete()
            Next
            ' The rank is read before Delete, because a deleted row's current values can no longer
            ' be read. A null rank becomes Integer.MaxValue, so the "ORDRE > 2147483647" filter
            ' below selects nothing and no list moves.
            Dim l_intOrdre As Integer = If(l_oListe.IsORDRENull, Integer.MaxValue, l_oListe.ORDRE)
            l_oListe.Delete()
            ' Closes the gap left by the deleted list. With ranks 1, 2, 3 and 4 and list 2
            ' deleted, the lists ranked 3 and 4 become 2 and 3. CurrentRows keeps the deleted row
            ' out of the selection.
            For Each l_oSuivante As dsListeParametrable.LISTE_PARAMETRABLERow In _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.Select("ORDRE > " & l_intOrdre.ToString, "", DataViewRowState.CurrentRows)
                l_oSuivante.ORDRE -= 1
            Next
            Return True
        End Function

#End Region

#Region "Construction du catalogue"

        ' Champ du catalogue : son nom (colonne de la liste), son type et la lecture de sa valeur
        Private Class claChamp
            ''' <summary>
            ''' Nom is the dictionary key and the list column name, Type is the column's DataType,
            ''' and Valeur computes the cell value from a task row.
            ''' </summary>
            Public Nom As String
            Public Type As Type
            Public Valeur As Func(Of dsTache.TACHERow, Object)
        End Class

        Private Sub f_Groupe(ByVal p_strNom As String, ByVal p_strLibelle As String)
            Dim l_oGroupe As dsListeConfig.dtListeGroupeRow = _dsListeConfig.dtListeGroupe.NewdtListeGroupeRow
            l_oGroupe.GroupName = p_strNom
            l_oGroupe.LongName = p_strLibelle
            l_oGroupe.parentname = String.Empty
            ' The position is the row count before the add, giving 0, 1, 2 and so on in call
            ' order.
            l_oGroupe.position = _dsListeConfig.dtListeGroupe.Rows.Count
            _dsListeConfig.dtListeGroupe.AdddtListeGroupeRow(l_oGroupe)
        End Sub

        ''' <summary>
        ''' Ajoute un champ : libellés long (sélecteurs) et court (titre de colonne), style
        ''' (eSchemaStyleChampListe, 0 = texte), largeur, type et lecture de la valeur ; table
        ''' jointe (code, libellé, numéro de la donnée) pour le sélecteur de codes. Le filtre porte
        ''' sur la colonne du champ. p_blnProposer = False : champ lu mais non proposé.
        ''' </summary>
        Private Sub f_Champ(ByVal p_strGroupe As String, ByVal p_strNom As String, ByVal p_strLibelle As String, ByVal p_strTitre As String, _
                            ByVal p_intStyle As Integer, ByVal p_intLargeur As Integer, ByVal p_oType As Type, _
                            ByVal p_oValeur As Func(Of dsTache.TACHERow, Object), _
                            Optional ByVal p_strTableJointe As String = "", Optional ByVal p_strColonneCode As String = "", _
                            Optional ByVal p_strColonneLibelle As String = "", Optional ByVal p_intNumDonnee As Integer = 0, _
                            Optional ByVal p_blnSomme As Boolean = False, Optional ByVal p_intDecimales As Integer = 0, _
                            Optional ByVal p_blnIndustrieSeul As Boolean = False, Optional ByVal p_blnProposer As Boolean = True)
            ' The first registration of a name wins, and the dictionary ignores case, so a later
            ' call with the same name in any case adds nothing.
            If _dicChamps.ContainsKey(p_strNom) Then Exit Sub
            Dim l_oChamp As New claChamp
            l_oChamp.Nom = p_strNom
            l_oChamp.Type = p_oType
            l_oChamp.Valeur = p_oValeur
            _dicChamps.Add(p_strNom, l_oChamp)

            Dim l_oLigne As dsListeConfig.dtListeChampRow = _dsListeConfig.dtListeChamp.NewdtListeChampRow
            With l_oLigne
                .FieldName = p_strNom
                ' The filter column is the field's own column, so the text filters refer to the
                ' same name Fill_Liste creates.
                .FilterColumn = p_strNom
                .LongName = p_strLibelle
                .HeaderText = p_strTitre
                ' The group is set only when its row exists, which leaves fields of a skipped
                ' group, such as QUANTITES outside industrial planning, without one.
                If _dsListeConfig.dtListeGroupe.FindByGroupName(p_strGroupe) IsNot Nothing Then .GroupName = p_strGroupe
                .id_Style = p_intStyle
                .Width = p_intLargeur
                .DecimalDigits = p_intDecimales
                .Checked = False
                ' A new field starts unchecked with order -1, which means it has no place in a
                ' list yet.
                .Order = -1
                .PickerPosition = _intPosition
                .JoinTable = p_strTableJointe
                .JoinCodColumn = p_strColonneCode
                .JoinDataColumn = p_strColonneLibelle
                .CodColumn = p_strColonneCode
                ' Grid and filter availability both follow p_blnProposer, so a hidden field can be
                ' neither shown nor filtered, though Fill_Liste still reads it when it is
                ' mandatory.
                .GridEnabled = p_blnProposer
                .FilterEnabled = p_blnProposer
                .FilterText = String.Empty
                .CalcExpression = String.Empty
                .NumDonnee = p_intNumDonnee
                ' A picker is offered only for fields that name a join table.
                .PickerEnabled = p_strTableJointe.Length > 0
                .Required = False
                .SumVisible = p_blnSomme
                ' Every field is available in industrial planning; fields marked industrial-only
                ' are withheld from project and service planning.
                .Planning_Industrie = True
                .Planning_Projet = Not p_blnIndustrieSeul
                .Planning_Service = Not p_blnIndustrieSeul
            End With
            _dsListeConfig.dtListeChamp.AdddtListeChampRow(l_oLigne)
            ' Advanced only after a row is actually added, so positions stay consecutive even when
            ' duplicates are skipped.
            _intPosition += 1
        End Sub

#End Region

#Region "Valeurs d'une tâche"

        ' Valeur d'une colonne de la tâche (p_oDefaut si elle est vide)
        Private Shared Function f_Valeur(ByVal p_oTache As dsTache.TACHERow, ByVal p_strColonne As String, Optional ByVal p_oDefaut As Object = Nothing) As Object
            ' A missing column or a null value returns p_oDefaut, except that a null string column
            ' with no default returns "". A null LIB_TACHE gives "", a null DATE_FIN_TACHE gives
            ' Nothing, and a null duration read with default 0 gives 0. A missing column with no
            ' default gives Nothing even for text.
            If Not p_oTache.Table.Columns.Contains(p_strColonne) OrElse IsDBNull(p_oTache(p_strColonne)) Then
                If p_oDefaut Is Nothing AndAlso p_oTache.Table.Columns.Contains(p_strColonne) AndAlso p_oTache.Table.Columns(p_strColonne).DataType Is GetType(String) Then Return String.Empty
                Return p_oDefaut
            End If
            Return p_oTache(p_strColonne)
        End Function

        Private Shared Function f_Drapeau(ByVal p_oTache As dsTache.TACHERow, ByVal p_strColonne As String) As Boolean
            Dim l_oValeur As Object = f_Valeur(p_oTache, p_strColonne)
            ' A null or missing flag counts as False.
            Return l_oValeur IsNot Nothing AndAlso CBool(l_oValeur)
        End Function

        Private Shared Function f_Terminee(ByVal p_oTache As dsTache.TACHERow) As Boolean
            Return CInt(f_Valeur(p_oTache, "DEGRE_AVANCEMENT", 0)) >= AVANCEMENT_TERMINE
        End Function

        Private Shared Function f_Alerte(ByVal p_oTache As dsTache.TACHERow) As Integer
            ' The alert bit set, with 0 (no bit) when null.
            Return CInt(f_Valeur(p_oTache, "NUM_ALERTE_TACHE", 0))
        End Function

        ' Quantité par heure de passage (Nothing sans durée)
        Private Shared Function f_Cadence(ByVal p_oTache As dsTache.TACHERow, ByVal p_strQuantite As String, ByVal p_strDuree As String) As Object
            Dim l_intMinutes As Integer = CInt(f_Valeur(p_oTache, p_strDuree, 0))
            ' With a zero, negative or null duration there is no rate, and the cell stays empty.
            If l_intMinutes <= 0 Then Return Nothing
            ' Converts to a rate per hour, rounded to two decimals: 100 units in 45 minutes gives
            ' 100 × 60 / 45 = 133.33.
            Return Math.Round(CDbl(f_Valeur(p_oTache, p_strQuantite, 0.0)) * 60.0 / l_intMinutes, 2)
        End Function

        ' Un marqueur actif de la tâche est en alerte
        Private Function f_Alerte_Marqueur(ByVal p_oTache As dsTache.TACHERow) As Boolean
            For Each l_oMarqueur As dsTacheMarqueur.TACHE_MARQUEURRow In _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.FindByID_TACHE(p_oTache.ID_TACHE)
                ' Markers whose active flag is null or False are ignored, even when they carry an
                ' alert number.
                If l_oMarqueur.IsFLAG_ACTIFNull OrElse Not l_oMarqueur.FLAG_ACTIF Then Continue For
                If Not l_oMarqueur.IsNUM_ALERTE_MARQUEURNull AndAlso l_oMarqueur.NUM_ALERTE_MARQUEUR > 0 Then Return True
            Next
            Return False
        End Function

        ' Unité d'oeuvre de la tâche : celle de sa machine, à défaut celle de son opération
        Private Function f_Code_Unite(ByVal p_oTache As dsTache.TACHERow) As String
            ' The machine's unit is used when it is non-blank; only a missing machine or a blank
            ' unit falls back to the operation's unit, and "" results when both are empty.
            Dim l_oRessource As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(f_Valeur(p_oTache, "COD_RESSOURCE").ToString)
            Dim l_strCode As String = If(l_oRessource Is Nothing, String.Empty, f_Texte(l_oRessource("COD_UNITE_OEUVRE"), String.Empty))
            If l_strCode.Length > 0 Then Return l_strCode
            Dim l_oActivite As dsActivite.ACTIVITERow = _oPlanning.dsActivite.ACTIVITE.FindByCOD_ACTIVITE(f_Valeur(p_oTache, "COD_ACTIVITE").ToString)
            Return If(l_oActivite Is Nothing, String.Empty, f_Texte(l_oActivite("COD_UNITE_OEUVRE"), String.Empty))
        End Function

        Private Shared Function f_Code_Entite(ByVal p_oTache As dsTache.TACHERow, ByVal p_intNum As Integer) As String
            ' The code is read from the task column named after the number, COD_ENTITE_2 for
            ' entity 2.
            Return f_Valeur(p_oTache, "COD_ENTITE_" & p_intNum).ToString
        End Function

        ' Code de l'élément technique p_intNum de la tâche
        Private Shared Function f_Code_Element(ByVal p_oTache As dsTache.TACHERow, ByVal p_intNum As Integer) As String
            For Each l_oElement As dsTache.TACHE_ELEMENT_TECHNIQUERow In p_oTache.GetTACHE_ELEMENT_TECHNIQUERows
                ' Deleted child rows are skipped, and the first element with the requested number
                ' supplies the code.
                If l_oElement.RowState <> DataRowState.Deleted AndAlso l_oElement.NUM_ELEMENT_TECHNIQUE = p_intNum Then Return f_Texte(l_oElement("COD_ELEMENT_TECHNIQUE"), String.Empty)
            Next
            Return String.Empty
        End Function

        ' Libellé d'un élément trouvé (vide s'il ne l'est pas)
        Private Shared Function f_Libelle(ByVal p_oLigne As DataRow, ByVal p_strColonne As String) As String
            ' A lookup that found nothing, or found a deleted row, gives an empty label instead of
            ' an error.
            If p_oLigne Is Nothing OrElse p_oLigne.RowState = DataRowState.Deleted Then Return String.Empty
            Return f_Texte(p_oLigne(p_strColonne), String.Empty)
        End Function

        Private Shared Function f_Texte(ByVal p_oValeur As Object, ByVal p_strDefaut As String) As String
            ' Null, DBNull and whitespace-only values give the fallback; any other value is
            ' returned untrimmed.
            If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) OrElse p_oValeur.ToString.Trim.Length = 0 Then Return p_strDefaut
            Return p_oValeur.ToString
        End Function

        ' Configuration active (FLAG_ACTIF vide : active)
        Private Shared Function f_Actif(ByVal p_oConfig As DataRow) As Boolean
            ' A configuration with no FLAG_ACTIF column, or a null flag, counts as active.
            If Not p_oConfig.Table.Columns.Contains("FLAG_ACTIF") OrElse IsDBNull(p_oConfig("FLAG_ACTIF")) Then Return True
            Return CBool(p_oConfig("FLAG_ACTIF"))
        End Function

#End Region

    End Class

End Namespace
