' Enumérations du registre système (SYS_REGISTRE) : chapitres, sous-chapitres et clés.
' Chaque clé est stockée sous la Description de son membre ; les autres orthographes
' employées par les appelants sont des alias de la même valeur et portent la même Description.
' Fichier généré à partir de la liste des clés relevées chez les appelants ; les valeurs par
' défaut sont celles que les écrans attendent.
Imports System.ComponentModel

Namespace DirectPlanning

    Partial Public Class SysRegistre

#Region "Chapitres et sous-chapitres"

        ''' <summary>Chapitres du registre</summary>
        Public Enum eChapitreSysRegistre
            ''' <summary>
            ''' Canonical chapters have explicit values from 0 to 3. Every later member is assigned
            ''' one of them by name, so the enum holds only four distinct Integer values however
            ''' many names it lists. A new chapter must take an unused value, 4 or above; otherwise
            ''' it quietly becomes another alias.
            ''' </summary>
            <Description("GENERAL")> General = 0
            ''' <summary>
            ''' Information is 1. Its three aliases further down also evaluate to 1 and repeat the
            ''' text INFORMATION.
            ''' </summary>
            <Description("INFORMATION")> Information = 1
            ''' <summary>
            ''' Ordonnancement is 2, and ORDONNANCEMENT_TS is its only other spelling. Its
            ''' sub-chapters are in eSousChapitreSysRegistre_Ordonnancement.
            ''' </summary>
            <Description("ORDONNANCEMENT")> Ordonnancement = 2
            ''' <summary>
            ''' JoursFeries (3) has no alias, so this name is the only way to reach the text
            ''' JOURS_FERIES.
            ''' </summary>
            <Description("JOURS_FERIES")> JoursFeries = 3
            ' Autres orthographes des appelants (même clé)
            <Description("GENERAL")> Affichage_Gantt = General
            ''' <summary>
            ''' Each alias repeats the canonical Description because, once compared or boxed,
            ''' Applicatif cannot be told apart from General: both are 0. Turning the value 0 back
            ''' into a member name may yield any name that shares it. A Description that differed
            ''' here would make the stored text depend on which name came back.
            ''' </summary>
            <Description("GENERAL")> Applicatif = General
            ''' <summary>
            ''' Calendrier here is a chapter alias equal to 0 (GENERAL). The member of the same name
            ''' in eSousChapitreSysRegistre_General is 9 (CALENDRIER), so the enum that qualifies
            ''' the name decides which key it reaches.
            ''' </summary>
            <Description("GENERAL")> Calendrier = General
            <Description("GENERAL")> CH_FICHIER = General
            <Description("GENERAL")> Chap_Specif = General
            <Description("GENERAL")> Configuration = General
            <Description("GENERAL")> CONFIGURATION_APPLICATION = General
            ''' <summary>
            ''' Every name from Affichage_Gantt down to _SYS_GENERAL resolves to General and the
            ''' text GENERAL, whatever its spelling suggests.
            ''' </summary>
            <Description("GENERAL")> crGeneral = General
            <Description("GENERAL")> CsrPlanning = General
            <Description("GENERAL")> DEFAUT = General
            <Description("GENERAL")> DISPLAY_USER_INFO = General
            <Description("GENERAL")> Divers = General
            <Description("GENERAL")> e_General = General
            <Description("GENERAL")> eCalendrier = General
            <Description("GENERAL")> eChapitreParametres = General
            <Description("GENERAL")> eChapitreSysRegistre_Planning = General
            <Description("GENERAL")> Emploi = General
            <Description("GENERAL")> eOrganisation = General
            <Description("GENERAL")> eUtilisateur = General
            <Description("GENERAL")> General_Taches = General
            <Description("GENERAL")> Generique = General
            ''' <summary>
            ''' Général differs from General only by its accent. Visual Basic compares identifiers
            ''' without regard to case but not to accents, so both names coexist and both equal 0.
            ''' An alias that differed from an existing name only by case would not compile.
            ''' </summary>
            <Description("GENERAL")> Général = General
            <Description("GENERAL")> ImportationUtilisateurs = General
            <Description("GENERAL")> PARAMETRAGE_ENTITE = General
            <Description("GENERAL")> PARAMETRE_SYSTEME = General
            <Description("GENERAL")> Planification = General
            ''' <summary>
            ''' Planning resolves to the General chapter here. In eSousChapitreSysRegistre_General
            ''' the same name is 1 (RESSOURCE), so the two enums must not be swapped when passing
            ''' it.
            ''' </summary>
            <Description("GENERAL")> Planning = General
            <Description("GENERAL")> REGISTRE_CONFIGURATION = General
            ''' <summary>
            ''' Ressource and Ressources are chapter aliases for GENERAL. The sub-chapter enum has
            ''' its own Ressource (1), and the key enum eCleSysRegistre_Ressource also uses
            ''' Ressource as an alias of Nom_Ressource (0).
            ''' </summary>
            <Description("GENERAL")> Ressource = General
            <Description("GENERAL")> Ressources = General
            <Description("GENERAL")> SoftRegistre = General
            <Description("GENERAL")> SYS_REGISTRE_GENERAL = General
            <Description("GENERAL")> SYSREGISTRE_GENERAL = General
            <Description("GENERAL")> SystemeGeneral = General
            <Description("GENERAL")> Tache = General
            <Description("GENERAL")> Taches = General
            <Description("GENERAL")> _SYS_GENERAL = General
            ''' <summary>
            ''' Information_Base, Informations and VSP_INFORMATION all equal 1 and carry
            ''' INFORMATION.
            ''' </summary>
            <Description("INFORMATION")> Information_Base = Information
            <Description("INFORMATION")> Informations = Information
            <Description("INFORMATION")> VSP_INFORMATION = Information
            ''' <summary>
            ''' ORDONNANCEMENT_TS is the only alias that reaches 2.
            ''' </summary>
            <Description("ORDONNANCEMENT")> ORDONNANCEMENT_TS = Ordonnancement
        End Enum

        ''' <summary>Sous-chapitres du chapitre Général (un par famille de clés)</summary>
        Public Enum eSousChapitreSysRegistre_General
            ''' <summary>
            ''' Sub-chapter families take the canonical values 0 to 10. Every member from
            ''' CONFIG_APPLI onward is an alias that resolves to one of these eleven.
            ''' </summary>
            <Description("GENERAL")> General = 0
            ''' <summary>
            ''' Ressource (1) gathers more aliases than any other sub-chapter: the 22 names from
            ''' Affichage to Vue all equal 1.
            ''' </summary>
            <Description("RESSOURCE")> Ressource = 1
            ''' <summary>
            ''' Taches (2) is the family whose keys are listed in eCleSysRegistre_Taches.
            ''' </summary>
            <Description("TACHES")> Taches = 2
            ''' <summary>
            ''' Import (3) is separate from Export (4). The export log keys ExportLog_Actif and
            ''' ExportLog_Chemin nevertheless sit in eCleSysRegistre_Import.
            ''' </summary>
            <Description("IMPORT")> Import = 3
            <Description("EXPORT")> Export = 4
            <Description("BACKUP")> Backup = 5
            <Description("ATTRIBUTION_COULEUR")> AttributionCouleur = 6
            <Description("ALERTES")> Alertes = 7
            ''' <summary>
            ''' Liste_Colonnes is 8. Its two aliases, Liste_Colonnes_Entite and Liste_Ressource,
            ''' also give LISTE_COLONNES.
            ''' </summary>
            <Description("LISTE_COLONNES")> Liste_Colonnes = 8
            ''' <summary>
            ''' Calendrier (9) is a sub-chapter of General, while the chapter enum's Calendrier
            ''' alias is 0. Same spelling, different numbers.
            ''' </summary>
            <Description("CALENDRIER")> Calendrier = 9
            ''' <summary>
            ''' Avance (10) is the highest canonical value, so a new family would take 11 to stay
            ''' distinct.
            ''' </summary>
            <Description("AVANCE")> Avance = 10
            ' Autres orthographes des appelants (même clé)
            <Description("GENERAL")> CONFIG_APPLI = General
            ''' <summary>
            ''' Tous equals 0 like any other General alias. It selects the GENERAL sub-chapter only
            ''' and has no wider effect in this enum.
            ''' </summary>
            <Description("GENERAL")> Tous = General
            <Description("RESSOURCE")> Affichage = Ressource
            <Description("RESSOURCE")> CsrGeneralRessource = Ressource
            <Description("RESSOURCE")> DistribuerTache = Ressource
            <Description("RESSOURCE")> e_UnMoins1_Ressource = Ressource
            <Description("RESSOURCE")> eNiveau1 = Ressource
            <Description("RESSOURCE")> ePlanOrdonnancementSequenceur = Ressource
            <Description("RESSOURCE")> eSousChapitre_Administration = Ressource
            ''' <summary>
            ''' General_ORDONNANCEMENT resolves to RESSOURCE, not to GENERAL or to the
            ''' Ordonnancement chapter. The prefix of an alias says nothing about its target; only
            ''' the right-hand side counts.
            ''' </summary>
            <Description("RESSOURCE")> General_ORDONNANCEMENT = Ressource
            <Description("RESSOURCE")> General_Suivi = Ressource
            <Description("RESSOURCE")> INFORMATION_RC = Ressource
            <Description("RESSOURCE")> Libelle = Ressource
            <Description("RESSOURCE")> Libelle_Ressource = Ressource
            <Description("RESSOURCE")> LIBELLES = Ressource
            ''' <summary>
            ''' Libellés, LIBELLES and Libelle coexist because the accent and the trailing S make
            ''' them distinct identifiers; all three equal 1.
            ''' </summary>
            <Description("RESSOURCE")> Libellés = Ressource
            <Description("RESSOURCE")> Nom_Ressource_Informatif = Ressource
            <Description("RESSOURCE")> Personnalisation_Service = Ressource
            ''' <summary>
            ''' Planning is 1 here but 0 in eChapitreSysRegistre.
            ''' </summary>
            <Description("RESSOURCE")> Planning = Ressource
            <Description("RESSOURCE")> Ressource_Libelle = Ressource
            <Description("RESSOURCE")> Ressources = Ressource
            <Description("RESSOURCE")> Style = Ressource
            <Description("RESSOURCE")> Table = Ressource
            <Description("RESSOURCE")> Vue = Ressource
            <Description("TACHES")> AspectGraphique = Taches
            <Description("TACHES")> AVANCEMENT_TACHES = Taches
            <Description("TACHES")> Charge = Taches
            <Description("TACHES")> ENTITE_TACHE = Taches
            <Description("TACHES")> Gantt = Taches
            <Description("TACHES")> ParamPlanningDefaut = Taches
            <Description("TACHES")> Standard = Taches
            <Description("TACHES")> TacheGantt = Taches
            <Description("TACHES")> Valeur_par_Defaut = Taches
            <Description("IMPORT")> CsrGeneralStart = Import
            <Description("IMPORT")> GEN_IMPORT_EXPORT = Import
            ''' <summary>
            ''' Parametres and srParametres, like CsrGeneralStart and GEN_IMPORT_EXPORT, equal 3 and
            ''' carry IMPORT.
            ''' </summary>
            <Description("IMPORT")> Parametres = Import
            <Description("IMPORT")> srParametres = Import
            <Description("IMPORT")> SYS_General_Import_Export_Poste = Import
            ''' <summary>
            ''' GEN_EXPORT is the only alias that reaches Export (4).
            ''' </summary>
            <Description("EXPORT")> GEN_EXPORT = Export
            <Description("BACKUP")> SYS_REGISTRE_BACKUP = Backup
            <Description("ATTRIBUTION_COULEUR")> CONFIGURATION_AFFICHAGE = AttributionCouleur
            ''' <summary>
            ''' PARAMETRE_SYSTEME is 6 (ATTRIBUTION_COULEUR) in this enum but 0 (GENERAL) in
            ''' eChapitreSysRegistre.
            ''' </summary>
            <Description("ATTRIBUTION_COULEUR")> PARAMETRE_SYSTEME = AttributionCouleur
            <Description("ALERTES")> SYSREGISTRE_GENERAL_ALERTES = Alertes
            <Description("LISTE_COLONNES")> Liste_Colonnes_Entite = Liste_Colonnes
            <Description("LISTE_COLONNES")> Liste_Ressource = Liste_Colonnes
            <Description("CALENDRIER")> AffichageOptions = Calendrier
            <Description("CALENDRIER")> Calendrier_TYPE = Calendrier
            <Description("CALENDRIER")> CurrentCalendrier = Calendrier
            <Description("CALENDRIER")> Dimension_Calendrier = Calendrier
            <Description("CALENDRIER")> General_Client = Calendrier
            ''' <summary>
            ''' SousChapitre_AVANCE is the only other spelling of Avance (10).
            ''' </summary>
            <Description("AVANCE")> SousChapitre_AVANCE = Avance
        End Enum

        ''' <summary>Sous-chapitres du chapitre Information</summary>
        Public Enum eSousChapitreSysRegistre_Information
            ''' <summary>
            ''' Base is the single canonical sub-chapter of Information; the other three names equal
            ''' 0.
            ''' </summary>
            <Description("BASE")> Base = 0
            ' Autres orthographes des appelants (même clé)
            <Description("BASE")> Base_Information = Base
            ''' <summary>
            ''' Information_base differs from the chapter alias Information_Base only by case. That
            ''' works because they sit in different enums; inside one enum, Visual Basic would
            ''' reject names that differ only by case.
            ''' </summary>
            <Description("BASE")> Information_base = Base
            <Description("BASE")> VSP_BASE = Base
        End Enum

        ''' <summary>Sous-chapitres de l'ordonnancement : commun et un par niveau de qualité (1 à 5)</summary>
        Public Enum eSousChapitreSysRegistre_Ordonnancement
            ''' <summary>
            ''' Commun is 0 and carries COMMUN. V3 and CONFIG_ORDONNANCEMENT resolve to it, not to
            ''' V3_Niveau_Recherche.
            ''' </summary>
            <Description("COMMUN")> Commun = 0
            ''' <summary>
            ''' For the values 1 to 5, the integer equals the digit in the Description. CType(4,
            ''' eSousChapitreSysRegistre_Ordonnancement) gives Eleve, stored as QUALITE_4.
            ''' </summary>
            <Description("QUALITE_1")> Faible = 1
            <Description("QUALITE_2")> Moyen = 2
            <Description("QUALITE_3")> Intermediaire = 3
            <Description("QUALITE_4")> Eleve = 4
            <Description("QUALITE_5")> TresEleve = 5
            ''' <summary>
            ''' V3_Niveau_Recherche (6) steps outside the quality sequence, so a loop over quality
            ''' levels 1 to 5 never reaches it. Its keys are listed in
            ''' eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.
            ''' </summary>
            <Description("NIVEAU_RECHERCHE")> V3_Niveau_Recherche = 6
            ' Autres orthographes des appelants (même clé)
            <Description("COMMUN")> V3 = Commun
            <Description("COMMUN")> CONFIG_ORDONNANCEMENT = Commun
            ''' <summary>
            ''' Each OPTIMISATION_QUALITE_ alias maps one to one onto a level:
            ''' OPTIMISATION_QUALITE_HAUTE is Eleve, which is 4 and stored as QUALITE_4.
            ''' </summary>
            <Description("QUALITE_1")> OPTIMISATION_QUALITE_FAIBLE = Faible
            <Description("QUALITE_2")> OPTIMISATION_QUALITE_MOYENNE = Moyen
            <Description("QUALITE_3")> OPTIMISATION_QUALITE_INTERMEDIAIRE = Intermediaire
            <Description("QUALITE_4")> OPTIMISATION_QUALITE_HAUTE = Eleve
            <Description("QUALITE_5")> OPTIMISATION_QUALITE_TRES_HAUTE = TresEleve
        End Enum

        ''' <summary>Sous-chapitres des jours fériés</summary>
        Public Enum eSousChapitreSysRegistre_Jours_Feries
            ''' <summary>
            ''' Calendrier (0) and Affichage (1) are the only jours-fériés sub-chapters; neither has
            ''' an alias.
            ''' </summary>
            <Description("CALENDRIER")> Calendrier = 0
            <Description("AFFICHAGE")> Affichage = 1
        End Enum

#End Region

#Region "Clés"

        ''' <summary>Clés du sous-chapitre General</summary>
        Public Enum eCleSysRegistre_General
            ''' <summary>
            ''' Pays_Telephone is the only canonical key here. Its three aliases equal 0, so each
            ''' gets the default "FR" from f_Valeur_Defaut.
            ''' </summary>
            <Description("PAYS_TELEPHONE")> Pays_Telephone = 0
            ' Autres orthographes des appelants (même clé)
            <Description("PAYS_TELEPHONE")> General_Pays_Telephone = Pays_Telephone
            <Description("PAYS_TELEPHONE")> PAYS = Pays_Telephone
            <Description("PAYS_TELEPHONE")> PAYS_APPLI = Pays_Telephone
        End Enum

        ''' <summary>Clés du sous-chapitre Ressource</summary>
        Public Enum eCleSysRegistre_Ressource
            ''' <summary>
            ''' Values run from 0 to 25: six label keys (0 to 5), then Zone_n equal to n + 5, then
            ''' Zone_Type_n equal to n + 15. For example, Zone_4 is 9 and Zone_Type_4 is 19.
            ''' </summary>
            <Description("NOM_RESSOURCE")> Nom_Ressource = 0
            <Description("IDENTIFIANT_RESSOURCE")> Identifiant_Ressource = 1
            <Description("DESIGNATION_RESSOURCE")> Designation_Ressource = 2
            <Description("NOM_FAMILLE")> Nom_Famille = 3
            <Description("IDENTIFIANT_FAMILLE")> Identifiant_Famille = 4
            <Description("DESIGNATION_FAMILLE")> Designation_Famille = 5
            ''' <summary>
            ''' The text ZONE_1 also names eCleSysRegistre_Taches.Nom_Zone_Paramerable_1, which is 0
            ''' there. Only the enum type, and so the sub-chapter it belongs to, tells the two keys
            ''' apart.
            ''' </summary>
            <Description("ZONE_1")> Zone_1 = 6
            <Description("ZONE_2")> Zone_2 = 7
            <Description("ZONE_3")> Zone_3 = 8
            <Description("ZONE_4")> Zone_4 = 9
            <Description("ZONE_5")> Zone_5 = 10
            <Description("ZONE_6")> Zone_6 = 11
            <Description("ZONE_7")> Zone_7 = 12
            <Description("ZONE_8")> Zone_8 = 13
            <Description("ZONE_9")> Zone_9 = 14
            <Description("ZONE_10")> Zone_10 = 15
            ''' <summary>
            ''' Zone type keys default to the Integer 0, while the matching Zone label keys default
            ''' to an empty String.
            ''' </summary>
            <Description("ZONE_TYPE_1")> Zone_Type_1 = 16
            <Description("ZONE_TYPE_2")> Zone_Type_2 = 17
            <Description("ZONE_TYPE_3")> Zone_Type_3 = 18
            <Description("ZONE_TYPE_4")> Zone_Type_4 = 19
            <Description("ZONE_TYPE_5")> Zone_Type_5 = 20
            <Description("ZONE_TYPE_6")> Zone_Type_6 = 21
            <Description("ZONE_TYPE_7")> Zone_Type_7 = 22
            <Description("ZONE_TYPE_8")> Zone_Type_8 = 23
            <Description("ZONE_TYPE_9")> Zone_Type_9 = 24
            <Description("ZONE_TYPE_10")> Zone_Type_10 = 25
            ' Autres orthographes des appelants (même clé)
            <Description("NOM_RESSOURCE")> Ressource = Nom_Ressource
            <Description("NOM_RESSOURCE")> LIB_RESSOURCE_SING = Nom_Ressource
            <Description("NOM_RESSOURCE")> DisplayName = Nom_Ressource
            ''' <summary>
            ''' Titre_Service_Pluriel and Titre_Service_Singulier both resolve to NOM_RESSOURCE, so
            ''' singular and plural spellings read and write the same stored value.
            ''' </summary>
            <Description("NOM_RESSOURCE")> Titre_Service_Pluriel = Nom_Ressource
            ''' <summary>
            ''' Nom_Machine and Machine reach NOM_RESSOURCE, Code_Machine reaches
            ''' IDENTIFIANT_RESSOURCE and Libelle_Machine reaches DESIGNATION_RESSOURCE.
            ''' Libelle_Machine_1, however, goes back to NOM_RESSOURCE, so similar spellings do not
            ''' imply the same key.
            ''' </summary>
            <Description("NOM_RESSOURCE")> Nom_Machine = Nom_Ressource
            <Description("NOM_RESSOURCE")> ClePrincipale = Nom_Ressource
            <Description("NOM_RESSOURCE")> SERVICE = Nom_Ressource
            <Description("NOM_RESSOURCE")> eRessource_Libelle = Nom_Ressource
            <Description("NOM_RESSOURCE")> PluralRessourceLib = Nom_Ressource
            <Description("NOM_RESSOURCE")> Libelle_Machine_1 = Nom_Ressource
            <Description("NOM_RESSOURCE")> Mode_Affiche = Nom_Ressource
            <Description("NOM_RESSOURCE")> LibSingulier = Nom_Ressource
            ''' <summary>
            ''' Libelle is 0 (NOM_RESSOURCE) here and also 0 in eCleSysRegistre_Information_Base,
            ''' where the text is NOM_PLANNING. The same integer becomes a different key depending
            ''' on the enum type.
            ''' </summary>
            <Description("NOM_RESSOURCE")> Libelle = Nom_Ressource
            <Description("NOM_RESSOURCE")> SIGLUNITE = Nom_Ressource
            <Description("NOM_RESSOURCE")> Ressource_14 = Nom_Ressource
            <Description("NOM_RESSOURCE")> Lib_Ressource = Nom_Ressource
            <Description("NOM_RESSOURCE")> TITRE = Nom_Ressource
            <Description("NOM_RESSOURCE")> nomRessource = Nom_Ressource
            <Description("NOM_RESSOURCE")> LibelleService = Nom_Ressource
            <Description("NOM_RESSOURCE")> e_Nom = Nom_Ressource
            <Description("NOM_RESSOURCE")> Machine = Nom_Ressource
            <Description("NOM_RESSOURCE")> CsrRestriceNomRessource = Nom_Ressource
            <Description("NOM_RESSOURCE")> LIB_RESSOURCE_C = Nom_Ressource
            ''' <summary>
            ''' COMPORTEMENT_CLIC_NOUVELLE_RESSOURCE resolves to Nom_Ressource like the names around
            ''' it. It shares that stored value and its default, "Ressource".
            ''' </summary>
            <Description("NOM_RESSOURCE")> COMPORTEMENT_CLIC_NOUVELLE_RESSOURCE = Nom_Ressource
            <Description("NOM_RESSOURCE")> eCodeLabelRessource4 = Nom_Ressource
            <Description("NOM_RESSOURCE")> Ressource_Code = Nom_Ressource
            <Description("NOM_RESSOURCE")> Titre_Service_Singulier = Nom_Ressource
            ''' <summary>
            ''' The five names from Code_Machine to Code_Service equal 1 and carry
            ''' IDENTIFIANT_RESSOURCE, default "Code".
            ''' </summary>
            <Description("IDENTIFIANT_RESSOURCE")> Code_Machine = Identifiant_Ressource
            <Description("IDENTIFIANT_RESSOURCE")> CodeRessource = Identifiant_Ressource
            <Description("IDENTIFIANT_RESSOURCE")> Label_Ressource_Cod = Identifiant_Ressource
            <Description("IDENTIFIANT_RESSOURCE")> e_Code = Identifiant_Ressource
            <Description("IDENTIFIANT_RESSOURCE")> Code_Service = Identifiant_Ressource
            ''' <summary>
            ''' The four names from Libelle_Machine to e_Libelle equal 2 and carry
            ''' DESIGNATION_RESSOURCE, default "Libellé".
            ''' </summary>
            <Description("DESIGNATION_RESSOURCE")> Libelle_Machine = Designation_Ressource
            <Description("DESIGNATION_RESSOURCE")> LibelleRessource = Designation_Ressource
            <Description("DESIGNATION_RESSOURCE")> Label_Ressource_Lib = Designation_Ressource
            <Description("DESIGNATION_RESSOURCE")> e_Libelle = Designation_Ressource
            ''' <summary>
            ''' The fourteen names from GROUPE_RESSOURCE to eCodeLabelRessource1 equal 3 and carry
            ''' NOM_FAMILLE, default "Famille".
            ''' </summary>
            <Description("NOM_FAMILLE")> GROUPE_RESSOURCE = Nom_Famille
            <Description("NOM_FAMILLE")> Groupe_Ressource_11 = Nom_Famille
            <Description("NOM_FAMILLE")> GrouperRessource = Nom_Famille
            <Description("NOM_FAMILLE")> LIB_GRP_RESSOURCE_SING = Nom_Famille
            <Description("NOM_FAMILLE")> Nom_Groupe_Ressource = Nom_Famille
            <Description("NOM_FAMILLE")> nomGroupe = Nom_Famille
            <Description("NOM_FAMILLE")> LibGroupeRessource = Nom_Famille
            <Description("NOM_FAMILLE")> Famille_ressource = Nom_Famille
            <Description("NOM_FAMILLE")> Section = Nom_Famille
            <Description("NOM_FAMILLE")> e_Groupe_ressource = Nom_Famille
            <Description("NOM_FAMILLE")> eCleSysRegistre_Nom_Section_Unique = Nom_Famille
            <Description("NOM_FAMILLE")> GroupeRessource = Nom_Famille
            <Description("NOM_FAMILLE")> LibelleGroupeService = Nom_Famille
            <Description("NOM_FAMILLE")> eCodeLabelRessource1 = Nom_Famille
            ''' <summary>
            ''' Identifiant_Famille (4) has the same default as Identifiant_Ressource, "Code", but
            ''' is stored under its own text, IDENTIFIANT_FAMILLE.
            ''' </summary>
            <Description("IDENTIFIANT_FAMILLE")> CodeFamille = Identifiant_Famille
            <Description("IDENTIFIANT_FAMILLE")> Label_Groupe_Ressource_Cod = Identifiant_Famille
            <Description("IDENTIFIANT_FAMILLE")> Groupe_Ressource_Code = Identifiant_Famille
            ''' <summary>
            ''' The three eCleSysRegistre_Nom_..._Section_Unique aliases spread over the family
            ''' keys: plain to 3, Court to 4, Long to 5.
            ''' </summary>
            <Description("IDENTIFIANT_FAMILLE")> eCleSysRegistre_Nom_Court_Section_Unique = Identifiant_Famille
            <Description("IDENTIFIANT_FAMILLE")> Section_Libelle_Court = Identifiant_Famille
            <Description("IDENTIFIANT_FAMILLE")> Libelle_Niveau_Ecart = Identifiant_Famille
            <Description("DESIGNATION_FAMILLE")> LibelleFamille = Designation_Famille
            <Description("DESIGNATION_FAMILLE")> Label_Groupe_Ressource_Lib = Designation_Famille
            <Description("DESIGNATION_FAMILLE")> Groupe_Ressource_Libelle = Designation_Famille
            <Description("DESIGNATION_FAMILLE")> eCleSysRegistre_Nom_Long_Section_Unique = Designation_Famille
            <Description("DESIGNATION_FAMILLE")> Libelle_Section = Designation_Famille
            ''' <summary>
            ''' LIBn and Libelle_Zone_Parametre_n both resolve to Zone_n, so LIB1 is 6 and LIB10 is
            ''' 15.
            ''' </summary>
            <Description("ZONE_1")> LIB1 = Zone_1
            <Description("ZONE_1")> Libelle_Zone_Parametre_1 = Zone_1
            <Description("ZONE_2")> LIB2 = Zone_2
            <Description("ZONE_2")> Libelle_Zone_Parametre_2 = Zone_2
            <Description("ZONE_3")> LIB3 = Zone_3
            <Description("ZONE_3")> Libelle_Zone_Parametre_3 = Zone_3
            <Description("ZONE_4")> LIB4 = Zone_4
            <Description("ZONE_4")> Libelle_Zone_Parametre_4 = Zone_4
            <Description("ZONE_5")> LIB5 = Zone_5
            <Description("ZONE_5")> Libelle_Zone_Parametre_5 = Zone_5
            <Description("ZONE_6")> LIB6 = Zone_6
            <Description("ZONE_6")> Libelle_Zone_Parametre_6 = Zone_6
            <Description("ZONE_7")> LIB7 = Zone_7
            <Description("ZONE_7")> Libelle_Zone_Parametre_7 = Zone_7
            <Description("ZONE_8")> LIB8 = Zone_8
            <Description("ZONE_8")> Libelle_Zone_Parametre_8 = Zone_8
            <Description("ZONE_9")> LIB9 = Zone_9
            <Description("ZONE_9")> Libelle_Zone_Parametre_9 = Zone_9
            <Description("ZONE_10")> LIB10 = Zone_10
            <Description("ZONE_10")> Libelle_Zone_Parametre_10 = Zone_10
            ''' <summary>
            ''' Type_Zone_Parametre_n resolves to Zone_Type_n (n + 15). Type keys have no short
            ''' LIBn-style alias.
            ''' </summary>
            <Description("ZONE_TYPE_1")> Type_Zone_Parametre_1 = Zone_Type_1
            <Description("ZONE_TYPE_2")> Type_Zone_Parametre_2 = Zone_Type_2
            <Description("ZONE_TYPE_3")> Type_Zone_Parametre_3 = Zone_Type_3
            <Description("ZONE_TYPE_4")> Type_Zone_Parametre_4 = Zone_Type_4
            <Description("ZONE_TYPE_5")> Type_Zone_Parametre_5 = Zone_Type_5
            <Description("ZONE_TYPE_6")> Type_Zone_Parametre_6 = Zone_Type_6
            <Description("ZONE_TYPE_7")> Type_Zone_Parametre_7 = Zone_Type_7
            <Description("ZONE_TYPE_8")> Type_Zone_Parametre_8 = Zone_Type_8
            <Description("ZONE_TYPE_9")> Type_Zone_Parametre_9 = Zone_Type_9
            <Description("ZONE_TYPE_10")> Type_Zone_Parametre_10 = Zone_Type_10
        End Enum

        ''' <summary>Clés du sous-chapitre Taches</summary>
        Public Enum eCleSysRegistre_Taches
            ''' <summary>
            ''' Numbering differs from eCleSysRegistre_Ressource: here Nom_Zone_Paramerable_n is n -
            ''' 1 and Type_Zone_Paramerable_n is n + 12. ZONE_1 is 0 here but 6 there, so an Integer
            ''' taken from one enum cannot be cast into the other to reach the same zone.
            ''' </summary>
            <Description("ZONE_1")> Nom_Zone_Paramerable_1 = 0
            <Description("ZONE_2")> Nom_Zone_Paramerable_2 = 1
            <Description("ZONE_3")> Nom_Zone_Paramerable_3 = 2
            <Description("ZONE_4")> Nom_Zone_Paramerable_4 = 3
            <Description("ZONE_5")> Nom_Zone_Paramerable_5 = 4
            <Description("ZONE_6")> Nom_Zone_Paramerable_6 = 5
            <Description("ZONE_7")> Nom_Zone_Paramerable_7 = 6
            <Description("ZONE_8")> Nom_Zone_Paramerable_8 = 7
            <Description("ZONE_9")> Nom_Zone_Paramerable_9 = 8
            <Description("ZONE_10")> Nom_Zone_Paramerable_10 = 9
            ''' <summary>
            ''' PAS_ELEMENTAIRE (10), DUREE_TACHE_CREEE_DEFAUT (11) and DUREE_DEFAUT_NB_CLIC (12)
            ''' sit between the zone names and the zone types. Their defaults are 15, 60 and 2.
            ''' </summary>
            <Description("PAS_ELEMENTAIRE")> PAS_ELEMENTAIRE = 10
            <Description("DUREE_TACHE_CREEE_DEFAUT")> DUREE_TACHE_CREEE_DEFAUT = 11
            <Description("DUREE_DEFAUT_NB_CLIC")> DUREE_DEFAUT_NB_CLIC = 12
            ''' <summary>
            ''' Type_Zone_Paramerable_1 is 13 and carries ZONE_TYPE_1, the same text as
            ''' eCleSysRegistre_Ressource.Zone_Type_1 (16).
            ''' </summary>
            <Description("ZONE_TYPE_1")> Type_Zone_Paramerable_1 = 13
            <Description("ZONE_TYPE_2")> Type_Zone_Paramerable_2 = 14
            <Description("ZONE_TYPE_3")> Type_Zone_Paramerable_3 = 15
            <Description("ZONE_TYPE_4")> Type_Zone_Paramerable_4 = 16
            <Description("ZONE_TYPE_5")> Type_Zone_Paramerable_5 = 17
            <Description("ZONE_TYPE_6")> Type_Zone_Paramerable_6 = 18
            <Description("ZONE_TYPE_7")> Type_Zone_Paramerable_7 = 19
            <Description("ZONE_TYPE_8")> Type_Zone_Paramerable_8 = 20
            <Description("ZONE_TYPE_9")> Type_Zone_Paramerable_9 = 21
            <Description("ZONE_TYPE_10")> Type_Zone_Paramerable_10 = 22
            ''' <summary>
            ''' From 23 to 40, each key is a single setting with a name of its own rather than part
            ''' of a numbered series.
            ''' </summary>
            <Description("CALCUL_RESTANT_METHODE")> CALCUL_RESTANT_METHODE = 23
            <Description("FORCER_AUTO_PLANIFICATION")> Forcer_Auto_Planification = 24
            <Description("DELAI_FIN_JOURNEE")> Delai_Fin_Journee = 25
            <Description("DECALAGE_CONTRAINTE_TARDIVE")> Decalage_Contrainte_Tardive = 26
            <Description("DATE_PLUS_TOT_DEFAUT_HEURE")> Date_Plus_Tot_Defaut_Heure = 27
            <Description("DATE_PLUS_TARD_DEFAUT_HEURE")> Date_Plus_Tard_Defaut_Heure = 28
            ''' <summary>
            ''' The stored text is fixed by the Description, not by the member's mixed-case
            ''' spelling. Because identifiers ignore case, callers may write this name in any casing
            ''' and still reach DATE_RECEPTION_PREVUE_DEFAUT_HEURE.
            ''' </summary>
            <Description("DATE_RECEPTION_PREVUE_DEFAUT_HEURE")> Date_Reception_Prevue_DEfaut_Heure = 29
            <Description("ACTIVER_TACHE_REEL_CUMUL")> Activer_Tache_Reel_Cumul = 30
            <Description("GERE_QUANTITE_TACHE")> GereQuantiteTache = 31
            ''' <summary>
            ''' The Description need not echo the member name: this long name is stored as
            ''' AUTORISER_DUREES_REALISEES.
            ''' </summary>
            <Description("AUTORISER_DUREES_REALISEES")> Autoriser_gestion_des_Durees_realisees_des_Taches = 32
            <Description("GESTION_PRODUIT")> GestionProduit = 33
            <Description("HIDE_ETAT_AVANCEMENT")> HideEtatAvancement = 34
            <Description("DESACTIVER_ACTUALISATION_TACHE")> DesactiverActualisationTacheDansDialogFormulaire = 35
            <Description("DEFAUT_AVERTISSEMENT")> DefautAvertissement = 36
            <Description("LARGEUR_MARQUEUR")> LargeurMarqueur = 37
            <Description("DUREE_MARQUEURS_HORIZONTAUX")> Duree_Marqueurs_Horizontaux = 38
            <Description("LONGUEUR_ETIQUETTE_MARQUEUR_H")> LongueurEtiquetteMarqueurH = 39
            ''' <summary>
            ''' GestionMarqueur_NbMinuteDureeReceptionElement (40) is the highest value, so a new
            ''' task key would take 41.
            ''' </summary>
            <Description("NB_MINUTES_RECEPTION_ELEMENT")> GestionMarqueur_NbMinuteDureeReceptionElement = 40
            ' Autres orthographes des appelants (même clé)
            <Description("ZONE_1")> LIB1 = Nom_Zone_Paramerable_1
            <Description("ZONE_1")> Libelle_Entite_Tache = Nom_Zone_Paramerable_1
            <Description("ZONE_2")> LIB2 = Nom_Zone_Paramerable_2
            <Description("ZONE_3")> LIB3 = Nom_Zone_Paramerable_3
            <Description("ZONE_4")> LIB4 = Nom_Zone_Paramerable_4
            <Description("ZONE_5")> LIB5 = Nom_Zone_Paramerable_5
            <Description("ZONE_6")> LIB6 = Nom_Zone_Paramerable_6
            <Description("ZONE_7")> LIB7 = Nom_Zone_Paramerable_7
            <Description("ZONE_8")> LIB8 = Nom_Zone_Paramerable_8
            <Description("ZONE_9")> LIB9 = Nom_Zone_Paramerable_9
            <Description("ZONE_10")> LIB10 = Nom_Zone_Paramerable_10
            ''' <summary>
            ''' The four PAS_ELEMENTAIRE aliases equal 10. f_Valeur_Defaut(TimeSnapTache) matches
            ''' Case PAS_ELEMENTAIRE and returns 15.
            ''' </summary>
            <Description("PAS_ELEMENTAIRE")> TempsAffichageTaillePas = PAS_ELEMENTAIRE
            <Description("PAS_ELEMENTAIRE")> UnitesParPas = PAS_ELEMENTAIRE
            <Description("PAS_ELEMENTAIRE")> TimeSnapTache = PAS_ELEMENTAIRE
            ''' <summary>
            ''' UnitéDeTemps keeps its accent as an identifier, while the stored text
            ''' PAS_ELEMENTAIRE has none.
            ''' </summary>
            <Description("PAS_ELEMENTAIRE")> UnitéDeTemps = PAS_ELEMENTAIRE
            ''' <summary>
            ''' DureePrevueDefaut and DurPassageParDefaut equal 11 and so default to 60.
            ''' </summary>
            <Description("DUREE_TACHE_CREEE_DEFAUT")> DureePrevueDefaut = DUREE_TACHE_CREEE_DEFAUT
            <Description("DUREE_TACHE_CREEE_DEFAUT")> DurPassageParDefaut = DUREE_TACHE_CREEE_DEFAUT
            <Description("CALCUL_RESTANT_METHODE")> Methode_Calcul_Duree_Restante = CALCUL_RESTANT_METHODE
        End Enum

        ''' <summary>Clés du sous-chapitre Import</summary>
        Public Enum eCleSysRegistre_Import
            ''' <summary>
            ''' Values run from 0 to 9. The first six names match their stored text exactly; from
            ''' ExportLog_Actif on, names and texts diverge (EXPORT_LOG_ACTIF).
            ''' </summary>
            <Description("IMPORT_ACTIF")> IMPORT_ACTIF = 0
            <Description("IMPORT_DIRECTORY")> IMPORT_DIRECTORY = 1
            <Description("NBJOURS_ENTRE_2_IMPORT")> NBJOURS_ENTRE_2_IMPORT = 2
            <Description("IMPORT_EPURATION_ACTIF")> IMPORT_EPURATION_ACTIF = 3
            <Description("IMPORT_DESACTIF_SAUVE_PLANNING")> IMPORT_DESACTIF_SAUVE_PLANNING = 4
            <Description("IMPORT_PLUS_TOT")> IMPORT_PLUS_TOT = 5
            <Description("EXPORT_LOG_ACTIF")> ExportLog_Actif = 6
            <Description("EXPORT_LOG_CHEMIN")> ExportLog_Chemin = 7
            ''' <summary>
            ''' The member name has an accent, but it is stored as DERNIERE_LISTE_IMPORT without
            ''' one.
            ''' </summary>
            <Description("DERNIERE_LISTE_IMPORT")> Dernière_Liste_Import = 8
            <Description("IMPORT_INITIAL")> ImportInitial = 9
            ' Autres orthographes des appelants (même clé)
            <Description("IMPORT_ACTIF")> Automatique = IMPORT_ACTIF
            <Description("IMPORT_ACTIF")> CsrImportAutorise = IMPORT_ACTIF
            <Description("IMPORT_ACTIF")> cfgImport = IMPORT_ACTIF
            <Description("IMPORT_ACTIF")> SYS_General_Import_Export_IMPORT = IMPORT_ACTIF
            ''' <summary>
            ''' Chemin, Dureevie and AutomatiqueActive also exist in eCleSysRegistre_Backup with
            ''' other targets. Dureevie is 2 (NBJOURS_ENTRE_2_IMPORT) here but 3
            ''' (NOMBRE_JOURS_ARCHIVES) there, and AutomatiqueActive is 3 here but 2 there.
            ''' </summary>
            <Description("IMPORT_DIRECTORY")> Chemin = IMPORT_DIRECTORY
            <Description("IMPORT_DIRECTORY")> Repertoire_Import = IMPORT_DIRECTORY
            <Description("NBJOURS_ENTRE_2_IMPORT")> Dureevie = NBJOURS_ENTRE_2_IMPORT
            <Description("IMPORT_EPURATION_ACTIF")> AutomatiqueActive = IMPORT_EPURATION_ACTIF
            ''' <summary>
            ''' Sauvegarde_Auto equals 4 and is read and written as IMPORT_DESACTIF_SAUVE_PLANNING.
            ''' </summary>
            <Description("IMPORT_DESACTIF_SAUVE_PLANNING")> Sauvegarde_Auto = IMPORT_DESACTIF_SAUVE_PLANNING
        End Enum

        ''' <summary>Clés du sous-chapitre Export</summary>
        Public Enum eCleSysRegistre_Export
            ''' <summary>
            ''' Values run from 0 to 8: four activation flags defaulting to False, a directory
            ''' defaulting to "", and four charge bounds.
            ''' </summary>
            <Description("ACTIVER")> Activer = 0
            <Description("ACTIVER_VERSION_1")> Activer_Version_1 = 1
            <Description("ACTIVER_VERSION_2")> Activer_Version_2 = 2
            <Description("ACTIVER_CHARGE")> Activer_Charge = 3
            <Description("REPERTOIRE")> Repertoire = 4
            ''' <summary>
            ''' Base_Debut_Charge and Base_Fin_Charge default to 1, and their Decalage counterparts
            ''' default to 0.
            ''' </summary>
            <Description("BASE_DEBUT_CHARGE")> Base_Debut_Charge = 5
            <Description("DECALAGE_DEBUT_CHARGE")> Decalage_Debut_Charge = 6
            <Description("BASE_FIN_CHARGE")> Base_Fin_Charge = 7
            <Description("DECALAGE_FIN_CHARGE")> Decalage_Fin_Charge = 8
            ' Autres orthographes des appelants (même clé)
            <Description("REPERTOIRE")> EXPORT_DIRECTORY = Repertoire
        End Enum

        ''' <summary>Clés du sous-chapitre Backup</summary>
        Public Enum eCleSysRegistre_Backup
            ''' <summary>
            ''' Backup keys run from 0 to 3, and each has exactly one alias below.
            ''' </summary>
            <Description("ACTIVE")> Active = 0
            <Description("REPERTOIRE")> Repertoire = 1
            <Description("EPURATION")> Epuration = 2
            <Description("NOMBRE_JOURS_ARCHIVES")> Nombre_Jours_Archives = 3
            ' Autres orthographes des appelants (même clé)
            <Description("ACTIVE")> Centralisation = Active
            ''' <summary>
            ''' Chemin is 1 and carries REPERTOIRE, the same text as
            ''' eCleSysRegistre_Export.Repertoire, which is 4. The enum type keeps them apart.
            ''' </summary>
            <Description("REPERTOIRE")> Chemin = Repertoire
            <Description("EPURATION")> AutomatiqueActive = Epuration
            <Description("NOMBRE_JOURS_ARCHIVES")> Dureevie = Nombre_Jours_Archives
        End Enum

        ''' <summary>Clés du sous-chapitre AttibutionCouleur</summary>
        Public Enum eCleSysRegistre_AttibutionCouleur
            ''' <summary>
            ''' The four AttributionCouleur_ flags default to True. The last two keys default to an
            ''' empty Boolean array instead of a Boolean.
            ''' </summary>
            <Description("UNITE_OEUVRE")> AttributionCouleur_UniteOeuvre = 0
            <Description("OPERATION")> AttributionCouleur_Operation = 1
            <Description("FAMILLE")> AttributionCouleur_Famille = 2
            <Description("NOUVEAU_COMPOSANT")> AttributionCouleur_NewComposant = 3
            ''' <summary>
            ''' The member name is not the stored text: COULEUR_AUTOMATIQUE is read and written as
            ''' COULEUR_AUTOMATIQUE_ENTITE, and ELTCOULEURAUTO as
            ''' COULEUR_AUTOMATIQUE_ELEMENT_TECHNIQUE.
            ''' </summary>
            <Description("COULEUR_AUTOMATIQUE_ENTITE")> COULEUR_AUTOMATIQUE = 4
            <Description("COULEUR_AUTOMATIQUE_ELEMENT_TECHNIQUE")> ELTCOULEURAUTO = 5
        End Enum

        ''' <summary>Clés du sous-chapitre Alertes</summary>
        Public Enum eCleSysRegistre_Alertes
            ''' <summary>
            ''' The five alert colours have no aliases. Their defaults are Integer ARGB values,
            ''' which Color.FromArgb turns back into a Color.
            ''' </summary>
            <Description("ALERTE_TROP_TOT_COULEUR")> ALERTE_TROP_TOT_COULEUR = 0
            <Description("ALERTE_TROP_TARD_COULEUR")> ALERTE_TROP_TARD_COULEUR = 1
            <Description("ALERTE_RISQUE_TROP_TARD_COULEUR")> ALERTE_RISQUE_TROP_TARD_COULEUR = 2
            <Description("ALERTE_CYCLE_COULEUR")> ALERTE_CYCLE_COULEUR = 3
            <Description("ALERTE_MANUELLE_COULEUR")> ALERTE_MANUELLE_COULEUR = 4
        End Enum

        ''' <summary>Clés du sous-chapitre Liste_Colonnes</summary>
        Public Enum eCleSysRegistre_Liste_Colonnes
            ''' <summary>
            ''' Entite_n equals n - 1 (0 to 9), and Composant is 10. f_Valeur_Defaut returns an
            ''' empty Boolean array for every key of this enum.
            ''' </summary>
            <Description("ENTITE_1")> Entite_1 = 0
            <Description("ENTITE_2")> Entite_2 = 1
            <Description("ENTITE_3")> Entite_3 = 2
            <Description("ENTITE_4")> Entite_4 = 3
            <Description("ENTITE_5")> Entite_5 = 4
            <Description("ENTITE_6")> Entite_6 = 5
            <Description("ENTITE_7")> Entite_7 = 6
            <Description("ENTITE_8")> Entite_8 = 7
            <Description("ENTITE_9")> Entite_9 = 8
            <Description("ENTITE_10")> Entite_10 = 9
            <Description("COMPOSANT")> Composant = 10
            <Description("RESSOURCE")> Largeur = 11
        End Enum

        ''' <summary>Clés du sous-chapitre Calendrier</summary>
        Public Enum ecleSysRegistre_Calendrier
            ''' <summary>
            ''' Each range is a pair: Debut is 2k and Fin is 2k + 1. k runs 0 to 3 for Jour, Matin,
            ''' Apres_Midi and Nuit, then 4 to 7 for the matching pauses, so Debut_Pause_Nuit is 14
            ''' and Fin_Pause_Nuit is 15.
            ''' </summary>
            <Description("DEBUT_FACTION_JOUR")> Debut_Faction_Jour = 0
            <Description("FIN_FACTION_JOUR")> Fin_Faction_Jour = 1
            <Description("DEBUT_FACTION_MATIN")> Debut_Faction_Matin = 2
            <Description("FIN_FACTION_MATIN")> Fin_Faction_Matin = 3
            <Description("DEBUT_FACTION_APRES_MIDI")> Debut_Faction_Apres_Midi = 4
            <Description("FIN_FACTION_APRES_MIDI")> Fin_Faction_Apres_Midi = 5
            <Description("DEBUT_FACTION_NUIT")> Debut_Faction_Nuit = 6
            <Description("FIN_FACTION_NUIT")> Fin_Faction_Nuit = 7
            <Description("DEBUT_PAUSE_JOUR")> Debut_Pause_Jour = 8
            <Description("FIN_PAUSE_JOUR")> Fin_Pause_Jour = 9
            <Description("DEBUT_PAUSE_MATIN")> Debut_Pause_Matin = 10
            <Description("FIN_PAUSE_MATIN")> Fin_Pause_Matin = 11
            <Description("DEBUT_PAUSE_APRES_MIDI")> Debut_Pause_Apres_Midi = 12
            <Description("FIN_PAUSE_APRES_MIDI")> Fin_Pause_Apres_Midi = 13
            <Description("DEBUT_PAUSE_NUIT")> Debut_Pause_Nuit = 14
            <Description("FIN_PAUSE_NUIT")> Fin_Pause_Nuit = 15
            ''' <summary>
            ''' FACTIONS_ACTIVEES (16) has the enum's three aliases, all defaulting to False.
            ''' </summary>
            <Description("FACTIONS_ACTIVEES")> FACTIONS_ACTIVEES = 16
            <Description("VARIATION_MAXIMALE_HORAIRE_FACTION")> Variation_Maximale_Horaire_Faction = 17
            <Description("CALENDRIER_PLAGE_HORAIRE")> CalendrierPlageHoraire = 18
            ''' <summary>
            ''' Planning_Update_Checkboxes (19) is the highest value.
            ''' </summary>
            <Description("PLANNING_UPDATE_CHECKBOXES")> Planning_Update_Checkboxes = 19
            ' Autres orthographes des appelants (même clé)
            <Description("FACTIONS_ACTIVEES")> Calendrier_FACTION = FACTIONS_ACTIVEES
            <Description("FACTIONS_ACTIVEES")> Cal_Jour_Type_Faction = FACTIONS_ACTIVEES
            <Description("FACTIONS_ACTIVEES")> AffichageFactionDetail = FACTIONS_ACTIVEES
        End Enum

        ''' <summary>Clés du sous-chapitre Avance</summary>
        Public Enum ecleSysRegistre_Avance
            ''' <summary>
            ''' These two keys have no aliases. The name key defaults to True and the password key
            ''' to False.
            ''' </summary>
            <Description("AUTORISATION_MEMO_NOM")> eAutorisation_Memo_Nom = 0
            <Description("AUTORISATION_MEMO_PWD")> eAutorisation_Memo_Pwd = 1
        End Enum

        ''' <summary>Clés du sous-chapitre Information_Base</summary>
        Public Enum eCleSysRegistre_Information_Base
            ''' <summary>
            ''' Values run from 0 to 11. Text keys default to "", date keys to Date.MinValue, and
            ''' the last three keys hold a Boolean, an Integer and a String.
            ''' </summary>
            <Description("NOM_PLANNING")> NomPlanning = 0
            <Description("VERSION_PLANNING")> VersionPlanning = 1
            <Description("VERSION_LOGICIELLE")> String_Version = 2
            <Description("DATE_CREATION")> DateCreation = 3
            <Description("DATE_DERNIERE_SAUVEGARDE")> DateDerniereSauvegarde = 4
            <Description("LOGIN_CREATEUR")> LoginCreateur = 5
            ''' <summary>
            ''' VSP_CHANGEMENT_VERSION is stored as DATE_CHANGEMENT_VERSION and
            ''' VSP_UPDATE_UTILISATEUR as UTILISATEUR_CHANGEMENT_VERSION, so searching stored data
            ''' by member name will not find them.
            ''' </summary>
            <Description("DATE_CHANGEMENT_VERSION")> VSP_CHANGEMENT_VERSION = 6
            <Description("UTILISATEUR_CHANGEMENT_VERSION")> VSP_UPDATE_UTILISATEUR = 7
            <Description("DATE_DERNIER_CONTACT")> DateDernierContact = 8
            ''' <summary>
            ''' FlagPlanningDemo_DP7 is read and written as PLANNING_DEMONSTRATION, default False.
            ''' </summary>
            <Description("PLANNING_DEMONSTRATION")> FlagPlanningDemo_DP7 = 9
            <Description("AFFICHE_ASSISTANT_CREATION")> AfficheAssistantCreation = 10
            <Description("NOM_APPLICATION")> Nom_Application = 11
            ' Autres orthographes des appelants (même clé)
            <Description("NOM_PLANNING")> Libelle = NomPlanning
            <Description("NOM_PLANNING")> Nom = NomPlanning
            <Description("NOM_PLANNING")> Titre = NomPlanning
            <Description("NOM_PLANNING")> NOM_DESCRIPTION = NomPlanning
            <Description("NOM_PLANNING")> VSP_NOM = NomPlanning
            <Description("VERSION_PLANNING")> VersionBase = VersionPlanning
            ''' <summary>
            ''' VersionBase, ClasseIdent and VSP_VERSION equal 1 and carry VERSION_PLANNING, default
            ''' "".
            ''' </summary>
            <Description("VERSION_PLANNING")> ClasseIdent = VersionPlanning
            <Description("VERSION_PLANNING")> VSP_VERSION = VersionPlanning
            <Description("VERSION_LOGICIELLE")> VSP_VERSION_SOFTWARE = String_Version
            <Description("DATE_CREATION")> VSP_CREE = DateCreation
            <Description("DATE_DERNIERE_SAUVEGARDE")> Date_de_sauvegarde = DateDerniereSauvegarde
            ''' <summary>
            ''' VSP_MODIFIE resolves to DateDerniereSauvegarde (4), while VSP_MODIFIE_UTILISATEUR on
            ''' the next line resolves to LoginCreateur (5).
            ''' </summary>
            <Description("DATE_DERNIERE_SAUVEGARDE")> VSP_MODIFIE = DateDerniereSauvegarde
            <Description("LOGIN_CREATEUR")> VSP_MODIFIE_UTILISATEUR = LoginCreateur
        End Enum

        ''' <summary>Clés du sous-chapitre Ordonnancement_V3</summary>
        Public Enum eCleSysRegistre_Ordonnancement_V3
            ''' <summary>
            ''' CMAX, LMAX, ETI and EUI (0 to 3) are numeric, default 10. Each has a flag exactly 7
            ''' higher (CMAX_ACTIF is 7, EUI_ACTIF is 10), default True.
            ''' </summary>
            <Description("CMAX")> CMAX = 0
            <Description("LMAX")> LMAX = 1
            <Description("ETI")> ETI = 2
            <Description("EUI")> EUI = 3
            <Description("AFFECTATION_FLEXIBLE")> AFFECTATION_FLEXIBLE = 4
            ''' <summary>
            ''' TAILLE_LISTE is stored as LIMITATION_SOLUTION and defaults to the Boolean False.
            ''' </summary>
            <Description("LIMITATION_SOLUTION")> TAILLE_LISTE = 5
            <Description("NOMBRE_SOLUTIONS")> NOMBRE_SOLUTIONS = 6
            ''' <summary>
            ''' SELECTION_CMAX is also the text of
            ''' eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Selection_Cmax. That enum has its
            ''' own CMAX_ACTIF alias equal to 1, not 7, so the same name means different integers in
            ''' the two enums.
            ''' </summary>
            <Description("SELECTION_CMAX")> CMAX_ACTIF = 7
            <Description("SELECTION_LMAX")> LMAX_ACTIF = 8
            <Description("SELECTION_ETI")> ETI_ACTIF = 9
            <Description("SELECTION_EUI")> EUI_ACTIF = 10
            ' Autres orthographes des appelants (même clé)
            <Description("AFFECTATION_FLEXIBLE")> En_Masse = AFFECTATION_FLEXIBLE
            <Description("LIMITATION_SOLUTION")> Limitation_Solution = TAILLE_LISTE
            <Description("NOMBRE_SOLUTIONS")> Nb_Solution_Max = NOMBRE_SOLUTIONS
        End Enum

        ''' <summary>Clés du sous-chapitre Ordonnancement_V3_Niveau_Recherche</summary>
        Public Enum eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche
            ''' <summary>
            ''' Values run from 0 to 16. Gestion_AG and the four Selection_ flags come first, then
            ''' the generation, population, mutation and iteration settings.
            ''' </summary>
            <Description("GESTION_AG")> Gestion_AG = 0
            <Description("SELECTION_CMAX")> Selection_Cmax = 1
            <Description("SELECTION_LMAX")> Selection_Lmax = 2
            <Description("SELECTION_ETI")> Selection_ETi = 3
            <Description("SELECTION_EUI")> Selection_EUi = 4
            <Description("NB_GENERATION_MAX")> Nb_Generation_MAX = 5
            <Description("NB_GENERATION_SANS_AMELIORATION")> Nb_Generation_Sans_Amelioration = 6
            <Description("TAILLE_POPULATION")> Taille_Population = 7
            ''' <summary>
            ''' Taux_Mutation is the only key whose default is a Decimal (0.5D).
            ''' </summary>
            <Description("TAUX_MUTATION")> Taux_Mutation = 8
            <Description("GRAND_VOISINAGE")> Grand_Voisinage = 9
            <Description("REPRISE")> Reprise = 10
            <Description("NB_ITERATION_MEME_SOLUTION_MAX")> Nb_Iteration_Meme_Solution_Max = 11
            <Description("NB_ITERATION_SANS_AMELIORATION_MAX")> Nb_Iteration_Sans_Amelioration_MAX = 12
            ''' <summary>
            ''' Nb_Local_Search has the only negative default in the table, -1.
            ''' </summary>
            <Description("NB_LOCAL_SEARCH")> Nb_Local_Search = 13
            <Description("CLASSEMENT_COEFFICIENT_MANUEL")> Classement_Coefficient_Manuel = 14
            <Description("CLASSEMENT_AG_MANUEL")> Classement_AG_Manuel = 15
            ''' <summary>
            ''' NB_GEN_DEPART (16) is stored as NB_GENERATION_DEPART.
            ''' </summary>
            <Description("NB_GENERATION_DEPART")> NB_GEN_DEPART = 16
            ' Autres orthographes des appelants (même clé)
            <Description("GESTION_AG")> METHODE_DIVERSIFICATION_ACTIVE = Gestion_AG
            <Description("SELECTION_CMAX")> CMAX_ACTIF = Selection_Cmax
            <Description("SELECTION_LMAX")> LMAX_ACTIF = Selection_Lmax
            <Description("SELECTION_ETI")> ETI_ACTIF = Selection_ETi
            <Description("SELECTION_EUI")> EUI_ACTIF = Selection_EUi
            ''' <summary>
            ''' NB_GEN_MAX and NB_GEN_SANS_AMEL_MAX are short forms that reach 5 and 6.
            ''' </summary>
            <Description("NB_GENERATION_MAX")> NB_GEN_MAX = Nb_Generation_MAX
            <Description("NB_GENERATION_SANS_AMELIORATION")> NB_GEN_SANS_AMEL_MAX = Nb_Generation_Sans_Amelioration
            ''' <summary>
            ''' The _TS aliases reach Grand_Voisinage (9), Reprise (10) and the two iteration limits
            ''' (11, 12).
            ''' </summary>
            <Description("GRAND_VOISINAGE")> GRAND_VOISINAGE_TS = Grand_Voisinage
            <Description("REPRISE")> REPRISE_A_CHAUD_TS = Reprise
            <Description("NB_ITERATION_MEME_SOLUTION_MAX")> NB_ITER_MAX_TS = Nb_Iteration_Meme_Solution_Max
            <Description("NB_ITERATION_SANS_AMELIORATION_MAX")> NB_ITER_SANS_AMEL_MAX_TS = Nb_Iteration_Sans_Amelioration_MAX
        End Enum

#End Region

#Region "Valeurs par défaut"

        ''' <summary>Valeur par défaut d'une clé du registre : celle que les appelants attendent quand
        ''' la clé n'a jamais été écrite. Nothing pour une clé inconnue (clé en texte).</summary>
        Private Shared Function f_Valeur_Defaut(ByVal p_Cle As Object) As Object
            ' Each block tests the runtime type of the boxed key, and a boxed value has exactly
            ' one type, so at most one block can match. A key whose integer has no Case in its own
            ' Select falls through the remaining tests to Return Nothing. A Nothing key fails
            ' every TypeOf test, and so does a plain Integer.
            If TypeOf p_Cle Is eCleSysRegistre_General Then
                ' CType unboxes to the enum, and Case names only canonical members. Aliases match
                ' anyway because they share the value: eCleSysRegistre_General.PAYS is 0, so it
                ' returns "FR". A Case for an alias placed after its canonical member would never
                ' run, because Select stops at the first match.
                Select Case CType(p_Cle, eCleSysRegistre_General)
                    Case eCleSysRegistre_General.Pays_Telephone : Return "FR"
                End Select
            End If
            ' Label keys return Strings, and zone type keys return the Integer 0 rather than the
            ' text "0".
            If TypeOf p_Cle Is eCleSysRegistre_Ressource Then
                Select Case CType(p_Cle, eCleSysRegistre_Ressource)
                    Case eCleSysRegistre_Ressource.Nom_Ressource : Return "Ressource"
                    Case eCleSysRegistre_Ressource.Identifiant_Ressource : Return "Code"
                    Case eCleSysRegistre_Ressource.Designation_Ressource : Return "Libellé"
                    Case eCleSysRegistre_Ressource.Nom_Famille : Return "Famille"
                    Case eCleSysRegistre_Ressource.Identifiant_Famille : Return "Code"
                    Case eCleSysRegistre_Ressource.Designation_Famille : Return "Libellé"
                    Case eCleSysRegistre_Ressource.Zone_1 : Return ""
                    Case eCleSysRegistre_Ressource.Zone_2 : Return ""
                    Case eCleSysRegistre_Ressource.Zone_3 : Return ""
                    Case eCleSysRegistre_Ressource.Zone_4 : Return ""
                    Case eCleSysRegistre_Ressource.Zone_5 : Return ""
                    Case eCleSysRegistre_Ressource.Zone_6 : Return ""
                    Case eCleSysRegistre_Ressource.Zone_7 : Return ""
                    Case eCleSysRegistre_Ressource.Zone_8 : Return ""
                    Case eCleSysRegistre_Ressource.Zone_9 : Return ""
                    Case eCleSysRegistre_Ressource.Zone_10 : Return ""
                    ' Zone_Type_1 to Zone_Type_10 all return the same boxed Integer 0.
                    Case eCleSysRegistre_Ressource.Zone_Type_1 : Return 0
                    Case eCleSysRegistre_Ressource.Zone_Type_2 : Return 0
                    Case eCleSysRegistre_Ressource.Zone_Type_3 : Return 0
                    Case eCleSysRegistre_Ressource.Zone_Type_4 : Return 0
                    Case eCleSysRegistre_Ressource.Zone_Type_5 : Return 0
                    Case eCleSysRegistre_Ressource.Zone_Type_6 : Return 0
                    Case eCleSysRegistre_Ressource.Zone_Type_7 : Return 0
                    Case eCleSysRegistre_Ressource.Zone_Type_8 : Return 0
                    Case eCleSysRegistre_Ressource.Zone_Type_9 : Return 0
                    Case eCleSysRegistre_Ressource.Zone_Type_10 : Return 0
                End Select
            End If
            ' Tasks mix Strings, Integers and Booleans, so the caller must convert the Object to
            ' the type the key holds.
            If TypeOf p_Cle Is eCleSysRegistre_Taches Then
                Select Case CType(p_Cle, eCleSysRegistre_Taches)
                    Case eCleSysRegistre_Taches.Nom_Zone_Paramerable_1 : Return ""
                    Case eCleSysRegistre_Taches.Nom_Zone_Paramerable_2 : Return ""
                    Case eCleSysRegistre_Taches.Nom_Zone_Paramerable_3 : Return ""
                    Case eCleSysRegistre_Taches.Nom_Zone_Paramerable_4 : Return ""
                    Case eCleSysRegistre_Taches.Nom_Zone_Paramerable_5 : Return ""
                    Case eCleSysRegistre_Taches.Nom_Zone_Paramerable_6 : Return ""
                    Case eCleSysRegistre_Taches.Nom_Zone_Paramerable_7 : Return ""
                    Case eCleSysRegistre_Taches.Nom_Zone_Paramerable_8 : Return ""
                    Case eCleSysRegistre_Taches.Nom_Zone_Paramerable_9 : Return ""
                    Case eCleSysRegistre_Taches.Nom_Zone_Paramerable_10 : Return ""
                    ' PAS_ELEMENTAIRE returns 15 for itself and for its four aliases, such as
                    ' UnitesParPas.
                    Case eCleSysRegistre_Taches.PAS_ELEMENTAIRE : Return 15
                    Case eCleSysRegistre_Taches.DUREE_TACHE_CREEE_DEFAUT : Return 60
                    Case eCleSysRegistre_Taches.DUREE_DEFAUT_NB_CLIC : Return 2
                    Case eCleSysRegistre_Taches.Type_Zone_Paramerable_1 : Return 0
                    Case eCleSysRegistre_Taches.Type_Zone_Paramerable_2 : Return 0
                    Case eCleSysRegistre_Taches.Type_Zone_Paramerable_3 : Return 0
                    Case eCleSysRegistre_Taches.Type_Zone_Paramerable_4 : Return 0
                    Case eCleSysRegistre_Taches.Type_Zone_Paramerable_5 : Return 0
                    Case eCleSysRegistre_Taches.Type_Zone_Paramerable_6 : Return 0
                    Case eCleSysRegistre_Taches.Type_Zone_Paramerable_7 : Return 0
                    Case eCleSysRegistre_Taches.Type_Zone_Paramerable_8 : Return 0
                    Case eCleSysRegistre_Taches.Type_Zone_Paramerable_9 : Return 0
                    Case eCleSysRegistre_Taches.Type_Zone_Paramerable_10 : Return 0
                    Case eCleSysRegistre_Taches.CALCUL_RESTANT_METHODE : Return 0
                    Case eCleSysRegistre_Taches.Forcer_Auto_Planification : Return False
                    ' The defaults for Delai_Fin_Journee and Date_Plus_Tot_Defaut_Heure are both
                    ' 480. Those for Decalage_Contrainte_Tardive and Date_Plus_Tard_Defaut_Heure
                    ' are both 1080.
                    Case eCleSysRegistre_Taches.Delai_Fin_Journee : Return 480
                    Case eCleSysRegistre_Taches.Decalage_Contrainte_Tardive : Return 1080
                    Case eCleSysRegistre_Taches.Date_Plus_Tot_Defaut_Heure : Return 480
                    Case eCleSysRegistre_Taches.Date_Plus_Tard_Defaut_Heure : Return 1080
                    Case eCleSysRegistre_Taches.Date_Reception_Prevue_DEfaut_Heure : Return 480
                    Case eCleSysRegistre_Taches.Activer_Tache_Reel_Cumul : Return False
                    ' GereQuantiteTache and the realised-duration key are the only Boolean task
                    ' keys that default to True.
                    Case eCleSysRegistre_Taches.GereQuantiteTache : Return True
                    Case eCleSysRegistre_Taches.Autoriser_gestion_des_Durees_realisees_des_Taches : Return True
                    Case eCleSysRegistre_Taches.GestionProduit : Return False
                    Case eCleSysRegistre_Taches.HideEtatAvancement : Return False
                    Case eCleSysRegistre_Taches.DesactiverActualisationTacheDansDialogFormulaire : Return False
                    Case eCleSysRegistre_Taches.DefautAvertissement : Return 0
                    ' LargeurMarqueur defaults to 15, and the next three marker keys default to
                    ' 60.
                    Case eCleSysRegistre_Taches.LargeurMarqueur : Return 15
                    Case eCleSysRegistre_Taches.Duree_Marqueurs_Horizontaux : Return 60
                    Case eCleSysRegistre_Taches.LongueurEtiquetteMarqueurH : Return 60
                    Case eCleSysRegistre_Taches.GestionMarqueur_NbMinuteDureeReceptionElement : Return 60
                End Select
            End If
            ' Import defaults are all False or "" except NBJOURS_ENTRE_2_IMPORT (30) and
            ' Dernière_Liste_Import (True).
            If TypeOf p_Cle Is eCleSysRegistre_Import Then
                Select Case CType(p_Cle, eCleSysRegistre_Import)
                    Case eCleSysRegistre_Import.IMPORT_ACTIF : Return False
                    Case eCleSysRegistre_Import.IMPORT_DIRECTORY : Return ""
                    ' NBJOURS_ENTRE_2_IMPORT defaults to 30, the same number as
                    ' eCleSysRegistre_Backup.Nombre_Jours_Archives below.
                    Case eCleSysRegistre_Import.NBJOURS_ENTRE_2_IMPORT : Return 30
                    Case eCleSysRegistre_Import.IMPORT_EPURATION_ACTIF : Return False
                    Case eCleSysRegistre_Import.IMPORT_DESACTIF_SAUVE_PLANNING : Return False
                    Case eCleSysRegistre_Import.IMPORT_PLUS_TOT : Return False
                    Case eCleSysRegistre_Import.ExportLog_Actif : Return False
                    Case eCleSysRegistre_Import.ExportLog_Chemin : Return ""
                    Case eCleSysRegistre_Import.Dernière_Liste_Import : Return True
                    Case eCleSysRegistre_Import.ImportInitial : Return False
                End Select
            End If
            ' All four export flags default to False and the directory to "".
            If TypeOf p_Cle Is eCleSysRegistre_Export Then
                Select Case CType(p_Cle, eCleSysRegistre_Export)
                    Case eCleSysRegistre_Export.Activer : Return False
                    Case eCleSysRegistre_Export.Activer_Version_1 : Return False
                    Case eCleSysRegistre_Export.Activer_Version_2 : Return False
                    Case eCleSysRegistre_Export.Activer_Charge : Return False
                    Case eCleSysRegistre_Export.Repertoire : Return ""
                    ' The charge bounds default to a base of 1 with a shift of 0, for both the
                    ' start and the end.
                    Case eCleSysRegistre_Export.Base_Debut_Charge : Return 1
                    Case eCleSysRegistre_Export.Decalage_Debut_Charge : Return 0
                    Case eCleSysRegistre_Export.Base_Fin_Charge : Return 1
                    Case eCleSysRegistre_Export.Decalage_Fin_Charge : Return 0
                End Select
            End If
            ' Backup is off by default (Active False, Epuration False), with 30 as the archive day
            ' count.
            If TypeOf p_Cle Is eCleSysRegistre_Backup Then
                Select Case CType(p_Cle, eCleSysRegistre_Backup)
                    Case eCleSysRegistre_Backup.Active : Return False
                    Case eCleSysRegistre_Backup.Repertoire : Return ""
                    Case eCleSysRegistre_Backup.Epuration : Return False
                    Case eCleSysRegistre_Backup.Nombre_Jours_Archives : Return 30
                End Select
            End If
            If TypeOf p_Cle Is eCleSysRegistre_AttibutionCouleur Then
                Select Case CType(p_Cle, eCleSysRegistre_AttibutionCouleur)
                    Case eCleSysRegistre_AttibutionCouleur.AttributionCouleur_UniteOeuvre : Return True
                    Case eCleSysRegistre_AttibutionCouleur.AttributionCouleur_Operation : Return True
                    Case eCleSysRegistre_AttibutionCouleur.AttributionCouleur_Famille : Return True
                    Case eCleSysRegistre_AttibutionCouleur.AttributionCouleur_NewComposant : Return True
                    ' Each call builds a new zero-length Boolean array, so callers never share one
                    ' instance. Reading element 0 without checking Length throws
                    ' IndexOutOfRangeException.
                    Case eCleSysRegistre_AttibutionCouleur.COULEUR_AUTOMATIQUE : Return New Boolean() {}
                    Case eCleSysRegistre_AttibutionCouleur.ELTCOULEURAUTO : Return New Boolean() {}
                End Select
            End If
            If TypeOf p_Cle Is eCleSysRegistre_Alertes Then
                Select Case CType(p_Cle, eCleSysRegistre_Alertes)
                    ' ToArgb returns an Integer, so alert colours come back as numbers rather than
                    ' Color values.
                    Case eCleSysRegistre_Alertes.ALERTE_TROP_TOT_COULEUR : Return Color.Gold.ToArgb
                    Case eCleSysRegistre_Alertes.ALERTE_TROP_TARD_COULEUR : Return Color.Red.ToArgb
                    Case eCleSysRegistre_Alertes.ALERTE_RISQUE_TROP_TARD_COULEUR : Return Color.Orange.ToArgb
                    Case eCleSysRegistre_Alertes.ALERTE_CYCLE_COULEUR : Return Color.Magenta.ToArgb
                    Case eCleSysRegistre_Alertes.ALERTE_MANUELLE_COULEUR : Return Color.DodgerBlue.ToArgb
                End Select
            End If
            ' Every column-list key returns its own new empty Boolean array.
            If TypeOf p_Cle Is eCleSysRegistre_Liste_Colonnes Then
                Select Case CType(p_Cle, eCleSysRegistre_Liste_Colonnes)
                    Case eCleSysRegistre_Liste_Colonnes.Entite_1 : Return New Boolean() {}
                    Case eCleSysRegistre_Liste_Colonnes.Entite_2 : Return New Boolean() {}
                    Case eCleSysRegistre_Liste_Colonnes.Entite_3 : Return New Boolean() {}
                    Case eCleSysRegistre_Liste_Colonnes.Entite_4 : Return New Boolean() {}
                    Case eCleSysRegistre_Liste_Colonnes.Entite_5 : Return New Boolean() {}
                    Case eCleSysRegistre_Liste_Colonnes.Entite_6 : Return New Boolean() {}
                    Case eCleSysRegistre_Liste_Colonnes.Entite_7 : Return New Boolean() {}
                    Case eCleSysRegistre_Liste_Colonnes.Entite_8 : Return New Boolean() {}
                    Case eCleSysRegistre_Liste_Colonnes.Entite_9 : Return New Boolean() {}
                    Case eCleSysRegistre_Liste_Colonnes.Entite_10 : Return New Boolean() {}
                    Case eCleSysRegistre_Liste_Colonnes.Composant : Return New Boolean() {}
                    Case eCleSysRegistre_Liste_Colonnes.Largeur : Return New Boolean() {}
                End Select
            End If
            ' Faction and pause bounds are Integers. Fin_Faction_Matin equals
            ' Debut_Faction_Apres_Midi (780), Fin_Faction_Apres_Midi equals Debut_Faction_Nuit
            ' (1260), and Fin_Faction_Nuit equals Debut_Faction_Matin (300), so the three shifts
            ' chain end to start.
            If TypeOf p_Cle Is ecleSysRegistre_Calendrier Then
                Select Case CType(p_Cle, ecleSysRegistre_Calendrier)
                    Case ecleSysRegistre_Calendrier.Debut_Faction_Jour : Return 480
                    ' The day pause (720 to 780) falls between Debut_Faction_Jour (480) and
                    ' Fin_Faction_Jour (1020).
                    Case ecleSysRegistre_Calendrier.Fin_Faction_Jour : Return 1020
                    Case ecleSysRegistre_Calendrier.Debut_Faction_Matin : Return 300
                    Case ecleSysRegistre_Calendrier.Fin_Faction_Matin : Return 780
                    Case ecleSysRegistre_Calendrier.Debut_Faction_Apres_Midi : Return 780
                    Case ecleSysRegistre_Calendrier.Fin_Faction_Apres_Midi : Return 1260
                    Case ecleSysRegistre_Calendrier.Debut_Faction_Nuit : Return 1260
                    ' This is the only faction whose default end (300) is below its start (1260),
                    ' so code comparing Debut and Fin cannot assume Debut is the smaller.
                    Case ecleSysRegistre_Calendrier.Fin_Faction_Nuit : Return 300
                    Case ecleSysRegistre_Calendrier.Debut_Pause_Jour : Return 720
                    Case ecleSysRegistre_Calendrier.Fin_Pause_Jour : Return 780
                    ' The morning pause (540 to 560) lies inside the morning faction (300 to 780),
                    ' and the afternoon pause (1020 to 1040) inside the afternoon faction (780 to
                    ' 1260).
                    Case ecleSysRegistre_Calendrier.Debut_Pause_Matin : Return 540
                    Case ecleSysRegistre_Calendrier.Fin_Pause_Matin : Return 560
                    Case ecleSysRegistre_Calendrier.Debut_Pause_Apres_Midi : Return 1020
                    Case ecleSysRegistre_Calendrier.Fin_Pause_Apres_Midi : Return 1040
                    ' The night pause (120 to 140) is below the night's end value of 300, not
                    ' above its start of 1260.
                    Case ecleSysRegistre_Calendrier.Debut_Pause_Nuit : Return 120
                    Case ecleSysRegistre_Calendrier.Fin_Pause_Nuit : Return 140
                    Case ecleSysRegistre_Calendrier.FACTIONS_ACTIVEES : Return False
                    ' Variation_Maximale_Horaire_Faction defaults to 2, and the three switches
                    ' after it default to False.
                    Case ecleSysRegistre_Calendrier.Variation_Maximale_Horaire_Faction : Return 2
                    Case ecleSysRegistre_Calendrier.CalendrierPlageHoraire : Return False
                    Case ecleSysRegistre_Calendrier.Planning_Update_Checkboxes : Return False
                End Select
            End If
            If TypeOf p_Cle Is ecleSysRegistre_Avance Then
                Select Case CType(p_Cle, ecleSysRegistre_Avance)
                    ' Remembering the name defaults to True and remembering the password to False.
                    Case ecleSysRegistre_Avance.eAutorisation_Memo_Nom : Return True
                    Case ecleSysRegistre_Avance.eAutorisation_Memo_Pwd : Return False
                End Select
            End If
            ' Date keys return Date.MinValue, so a caller can compare against it to detect a date
            ' that was never written.
            If TypeOf p_Cle Is eCleSysRegistre_Information_Base Then
                Select Case CType(p_Cle, eCleSysRegistre_Information_Base)
                    Case eCleSysRegistre_Information_Base.NomPlanning : Return ""
                    Case eCleSysRegistre_Information_Base.VersionPlanning : Return ""
                    Case eCleSysRegistre_Information_Base.String_Version : Return ""
                    Case eCleSysRegistre_Information_Base.DateCreation : Return Date.MinValue
                    Case eCleSysRegistre_Information_Base.DateDerniereSauvegarde : Return Date.MinValue
                    Case eCleSysRegistre_Information_Base.LoginCreateur : Return ""
                    Case eCleSysRegistre_Information_Base.VSP_CHANGEMENT_VERSION : Return Date.MinValue
                    Case eCleSysRegistre_Information_Base.VSP_UPDATE_UTILISATEUR : Return ""
                    Case eCleSysRegistre_Information_Base.DateDernierContact : Return Date.MinValue
                    Case eCleSysRegistre_Information_Base.FlagPlanningDemo_DP7 : Return False
                    ' AfficheAssistantCreation returns the Integer 1, not a Boolean.
                    Case eCleSysRegistre_Information_Base.AfficheAssistantCreation : Return 1
                    ' Nom_Application is the only Information_Base key with a non-empty String
                    ' default.
                    Case eCleSysRegistre_Information_Base.Nom_Application : Return "DirectPlanning"
                End Select
            End If
            If TypeOf p_Cle Is eCleSysRegistre_Ordonnancement_V3 Then
                Select Case CType(p_Cle, eCleSysRegistre_Ordonnancement_V3)
                    ' The four criterion values default to 10, like NOMBRE_SOLUTIONS, and their
                    ' four _ACTIF flags default to True.
                    Case eCleSysRegistre_Ordonnancement_V3.CMAX : Return 10
                    Case eCleSysRegistre_Ordonnancement_V3.LMAX : Return 10
                    Case eCleSysRegistre_Ordonnancement_V3.ETI : Return 10
                    Case eCleSysRegistre_Ordonnancement_V3.EUI : Return 10
                    Case eCleSysRegistre_Ordonnancement_V3.AFFECTATION_FLEXIBLE : Return True
                    Case eCleSysRegistre_Ordonnancement_V3.TAILLE_LISTE : Return False
                    Case eCleSysRegistre_Ordonnancement_V3.NOMBRE_SOLUTIONS : Return 10
                    Case eCleSysRegistre_Ordonnancement_V3.CMAX_ACTIF : Return True
                    Case eCleSysRegistre_Ordonnancement_V3.LMAX_ACTIF : Return True
                    Case eCleSysRegistre_Ordonnancement_V3.ETI_ACTIF : Return True
                    Case eCleSysRegistre_Ordonnancement_V3.EUI_ACTIF : Return True
                End Select
            End If
            ' Defaults here are Booleans, Integers and one Decimal.
            If TypeOf p_Cle Is eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche Then
                Select Case CType(p_Cle, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche)
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Gestion_AG : Return False
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Selection_Cmax : Return True
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Selection_Lmax : Return True
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Selection_ETi : Return True
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Selection_EUi : Return True
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Generation_MAX : Return 10000
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Generation_Sans_Amelioration : Return 300
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Taille_Population : Return 100
                    ' The Decimal is boxed as Decimal, so DirectCast to Double throws
                    ' InvalidCastException, while CDbl or CType converts it.
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Taux_Mutation : Return 0.5D
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Grand_Voisinage : Return False
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Reprise : Return False
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Iteration_Meme_Solution_Max : Return 10000
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Iteration_Sans_Amelioration_MAX : Return 1000
                    ' This is the only negative value the function returns.
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Local_Search : Return -1
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Classement_Coefficient_Manuel : Return False
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Classement_AG_Manuel : Return False
                    Case eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.NB_GEN_DEPART : Return 1
                End Select
            End If
            ' Reached for keys given as text, Nothing, plain Integers, chapter or sub-chapter
            ' enums, and any enum integer that no Case lists. Callers must handle Nothing as the
            ' absence of a default.
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
