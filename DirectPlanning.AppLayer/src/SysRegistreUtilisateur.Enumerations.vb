' Enumérations du registre utilisateur (préférences de claUser) : chapitres, sous-chapitres
' et clés. Chaque clé porte la Description sous laquelle elle est rangée et, quand elle est
' constante, la valeur par défaut que les écrans attendent ; les autres orthographes des
' appelants sont des alias de la même valeur.
Imports System.ComponentModel

Namespace DirectPlanning

#Region "Registre utilisateur"

    ''' <summary>Registre utilisateur : eChapitreSysRegistreUtilisateur</summary>
    Public Enum eChapitreSysRegistreUtilisateur
        ''' <summary>
        ''' General (0) is the only distinct value of this enum. Every spelling below equals it, so
        ''' any chapter a caller passes resolves to the single chapter GENERAL. When several names
        ''' share one value, Enum.ToString may return any of them. Each alias repeats its target's
        ''' Description, so the stored name stays the same whichever name comes back.
        ''' </summary>
        <Description("GENERAL")> General = 0
        ' Autres orthographes des appelants (même clé)
        <Description("GENERAL")> Affichage = General
        <Description("GENERAL")> Applicatif = General
        <Description("GENERAL")> Applications_Diverses = General
        <Description("GENERAL")> Consultation = General
        <Description("GENERAL")> EcranFenetre = General
        <Description("GENERAL")> FenetresDetail = General
        <Description("GENERAL")> Gantt = General
        <Description("GENERAL")> IHM = General
        <Description("GENERAL")> Preference = General
        <Description("GENERAL")> PREFERENCE_INTERFACE = General
        <Description("GENERAL")> Preferences = General
        <Description("GENERAL")> Recherche = General
        <Description("GENERAL")> SCRUTATION = General
        <Description("GENERAL")> ucPrefOngletAccueil = General
    End Enum

    ''' <summary>Registre utilisateur : eSousChapitreSysRegistreUtilisateur</summary>
    Public Enum eSousChapitreSysRegistreUtilisateur
        ''' <summary>
        ''' The values 0 to 4 are the only distinct sub-chapters. Each one has a key enum below
        ''' whose name ends with the same sub-chapter name. An alias added here must copy the
        ''' Description of the value it equals.
        ''' </summary>
        <Description("PREFERENCES")> Preferences = 0
        <Description("HISTOGRAMME")> Histogramme = 1
        <Description("FENETRE_DETAIL_TACHE")> Fenetre_Detail_Tache = 2
        <Description("FENETRE_PRINCIPALE")> Fenetre_Principale = 3
        <Description("FENETRE_RECHERCHE_TACHE")> Fenetre_Recherche_Tache = 4
        ' Autres orthographes des appelants (même clé)
        <Description("PREFERENCES")> Affichage = Preferences
        <Description("PREFERENCES")> Aucun = Preferences
        <Description("PREFERENCES")> Contexte = Preferences
        ''' <summary>
        ''' This GENERAL is a sub-chapter spelling equal to Preferences (0), so it is stored under
        ''' PREFERENCES, not under the chapter GENERAL.
        ''' </summary>
        <Description("PREFERENCES")> GENERAL = Preferences
        <Description("PREFERENCES")> ListeParametrable = Preferences
        <Description("PREFERENCES")> Menu_Accueil = Preferences
        <Description("PREFERENCES")> NONE = Preferences
        <Description("PREFERENCES")> Parcourir = Preferences
        <Description("PREFERENCES")> Preferences_Plannings = Preferences
        <Description("PREFERENCES")> Principal = Preferences
        <Description("PREFERENCES")> ucNone = Preferences
        <Description("HISTOGRAMME")> New_ = Histogramme
        ''' <summary>
        ''' These five spellings all equal Fenetre_Detail_Tache (2), so their keys share the
        ''' FENETRE_DETAIL_TACHE sub-chapter.
        ''' </summary>
        <Description("FENETRE_DETAIL_TACHE")> APPARENCE_FENETRE_GENERIQUE = Fenetre_Detail_Tache
        <Description("FENETRE_DETAIL_TACHE")> DetailsOccurrence = Fenetre_Detail_Tache
        <Description("FENETRE_DETAIL_TACHE")> Formulaire = Fenetre_Detail_Tache
        <Description("FENETRE_DETAIL_TACHE")> Parametre = Fenetre_Detail_Tache
        <Description("FENETRE_DETAIL_TACHE")> User_Def = Fenetre_Detail_Tache
    End Enum

    ''' <summary>Registre utilisateur : eCleSysRegistreUtilisateur_Preferences</summary>
    Public Enum eCleSysRegistreUtilisateur_Preferences
        ''' <summary>
        ''' The stored name is the Description, not the member name, so
        ''' AUTOMATIQUE_POSITIONNER_A_LOUVERTURE_AUJOURDHUI (1) is kept as
        ''' POSITIONNER_OUVERTURE_AUJOURDHUI. Each DefaultValue keeps the type of its literal: False
        ''' is a Boolean, 0 an Integer and "" a String.
        ''' </summary>
        <Description("ACTUALISATION_AUTO"), DefaultValue(False)> Actualisation_Auto = 0
        <Description("POSITIONNER_OUVERTURE_AUJOURDHUI"), DefaultValue(False)> AUTOMATIQUE_POSITIONNER_A_LOUVERTURE_AUJOURDHUI = 1
        <Description("POSITIONNER_ACTUALISATION_AUJOURDHUI"), DefaultValue(False)> AUTOMATIQUE_POSITIONNER_A_LACTUALISATION_AUJOURDHUI = 2
        <Description("DATE_ZONE_VISIBLE")> DateZoneVisible = 3
        <Description("CONTEXTE"), DefaultValue(0)> Contexte = 4
        <Description("RECHERCHE"), DefaultValue("")> Recherche = 5
        <Description("UTILISER_DATE_REFERENCE"), DefaultValue(False)> UtiliterValeurDateDeReferenceParDefaut = 6
        ' Autres orthographes des appelants (même clé)
        <Description("ACTUALISATION_AUTO")> ActualisationAuto = Actualisation_Auto
        <Description("ACTUALISATION_AUTO")> AUTOMATIQUE_ACTUALISER_ECRAN_EN_CONSULTATION = Actualisation_Auto
        ''' <summary>
        ''' Date_Courante_Affichee equals value 2, POSITIONNER_ACTUALISATION_AUJOURDHUI, not
        ''' DATE_ZONE_VISIBLE.
        ''' </summary>
        <Description("POSITIONNER_ACTUALISATION_AUJOURDHUI")> Date_Courante_Affichee = AUTOMATIQUE_POSITIONNER_A_LACTUALISATION_AUJOURDHUI
        <Description("DATE_ZONE_VISIBLE")> Dates_D_Affichage = DateZoneVisible
        <Description("DATE_ZONE_VISIBLE")> DebutGantt = DateZoneVisible
        ''' <summary>
        ''' NomDateReferenceXGantt equals DateZoneVisible (3), not
        ''' UtiliterValeurDateDeReferenceParDefaut (6). Like every alias, it carries no DefaultValue
        ''' of its own.
        ''' </summary>
        <Description("DATE_ZONE_VISIBLE")> NomDateReferenceXGantt = DateZoneVisible
        <Description("CONTEXTE")> ContexteSelectionne = Contexte
        <Description("CONTEXTE")> ucpvMode_Affichage = Contexte
    End Enum

    ''' <summary>Registre utilisateur : eCleSysRegistreUtilisateur_Histogramme</summary>
    Public Enum eCleSysRegistreUtilisateur_Histogramme
        ''' <summary>
        ''' Echelle defaults to the Integer 1 and ModeVisualisation to 0. Capacite, Charge,
        ''' ChargeAplanif and Disponibilite default to True, and their AFFICHE_VALEUR_ counterparts
        ''' default to False.
        ''' </summary>
        <Description("ECHELLE"), DefaultValue(1)> Echelle = 0
        <Description("CAPACITE"), DefaultValue(True)> Capacite = 1
        <Description("CHARGE"), DefaultValue(True)> Charge = 2
        <Description("CHARGE_A_PLANIFIER"), DefaultValue(True)> ChargeAplanif = 3
        <Description("DISPONIBILITE"), DefaultValue(True)> Disponibilite = 4
        <Description("AFFICHE_VALEUR_CAPACITE"), DefaultValue(False)> AfficheValeurCapacite = 5
        <Description("AFFICHE_VALEUR_CHARGE"), DefaultValue(False)> AfficheValeurCharge = 6
        <Description("AFFICHE_VALEUR_CHARGE_A_PLANIFIER"), DefaultValue(False)> AfficheValeurChargeAplanif = 7
        <Description("AFFICHE_VALEUR_DISPONIBILITE"), DefaultValue(False)> AfficheValeurDispo = 8
        ''' <summary>
        ''' ModeVisualisation is stored as PORTEE and RessourceSelection as SELECTION, and the
        ''' Histo_ spellings below map onto these two as well.
        ''' </summary>
        <Description("PORTEE"), DefaultValue(0)> ModeVisualisation = 9
        <Description("SELECTION"), DefaultValue("")> RessourceSelection = 10
        ' Autres orthographes des appelants (même clé)
        <Description("ECHELLE")> Histo_Echelle = Echelle
        <Description("CAPACITE")> Histo_Capacite = Capacite
        <Description("CHARGE")> Histo_Charge = Charge
        <Description("CHARGE_A_PLANIFIER")> Histo_ChargeAPlanifier = ChargeAplanif
        <Description("DISPONIBILITE")> Histo_Disponibilite = Disponibilite
        <Description("AFFICHE_VALEUR_CAPACITE")> Histo_AffichageValeurCapacite = AfficheValeurCapacite
        <Description("AFFICHE_VALEUR_CHARGE")> Histo_AffichageValeurCharge = AfficheValeurCharge
        <Description("AFFICHE_VALEUR_CHARGE_A_PLANIFIER")> Histo_AffichageValeurChargeAplanif = AfficheValeurChargeAplanif
        <Description("AFFICHE_VALEUR_DISPONIBILITE")> Histo_AffichageValeurDispo = AfficheValeurDispo
        <Description("PORTEE")> Histo_Portee = ModeVisualisation
        <Description("SELECTION")> Histo_Selection_Groupes = RessourceSelection
    End Enum

    ''' <summary>Registre utilisateur : eCleSysRegistreUtilisateur_Fenetre_Detail_Tache</summary>
    Public Enum eCleSysRegistreUtilisateur_Fenetre_Detail_Tache
        ''' <summary>
        ''' eModeSaisieDebutFin and PremiereEntite default to the Integer 0, and Onglet_Detail_Tache
        ''' defaults to a String.
        ''' </summary>
        <Description("MODE_SAISIE_DEBUT_FIN"), DefaultValue(0)> eModeSaisieDebutFin = 0
        <Description("ONGLET_SELECTIONNE"), DefaultValue("")> Onglet_Detail_Tache = 1
        <Description("PREMIERE_ENTITE"), DefaultValue(0)> PremiereEntite = 2
        ' Autres orthographes des appelants (même clé)
        <Description("ONGLET_SELECTIONNE")> ONGLET_SELECTIONNE = Onglet_Detail_Tache
        <Description("ONGLET_SELECTIONNE")> Onglet_Visible = Onglet_Detail_Tache
    End Enum

    ''' <summary>Registre utilisateur : eCleSysRegistreUtilisateur_Fenetre_Principale</summary>
    Public Enum eCleSysRegistreUtilisateur_Fenetre_Principale
        ''' <summary>
        ''' No key of this window declares a DefaultValue. The search window enum below uses the
        ''' same five Descriptions, GAUCHE to ETAT, with the same values 0 to 4. The two sets are
        ''' told apart only by their sub-chapter, Fenetre_Principale (3) or Fenetre_Recherche_Tache
        ''' (4).
        ''' </summary>
        <Description("GAUCHE")> Gauche = 0
        <Description("HAUT")> Haut = 1
        <Description("LARGEUR")> Largeur = 2
        <Description("HAUTEUR")> Hauteur = 3
        <Description("ETAT")> Etat = 4
        ' Autres orthographes des appelants (même clé)
        <Description("GAUCHE")> SYS_Registry_Économiseur_Ecran_Left = Gauche
        <Description("HAUT")> SYS_Registry_Économiseur_Ecran_Top = Haut
        <Description("LARGEUR")> SYS_Registry_Économiseur_Ecran_Width = Largeur
        <Description("HAUTEUR")> SYS_Registry_Économiseur_Ecran_Height = Hauteur
        <Description("ETAT")> SYS_Registry_Économiseur_Ecran_Origine = Etat
    End Enum

    ''' <summary>Registre utilisateur : eCleSysRegistreUtilisateur_Fenetre_Recherche_Tache</summary>
    Public Enum eCleSysRegistreUtilisateur_Fenetre_Recherche_Tache
        ''' <summary>
        ''' This enum has no aliases. Left = 0 is GAUCHE, Top = 1 HAUT, Width = 2 LARGEUR, Height =
        ''' 3 HAUTEUR and WindowState = 4 ETAT, matching the main window value for value.
        ''' </summary>
        <Description("GAUCHE")> Left = 0
        <Description("HAUT")> Top = 1
        <Description("LARGEUR")> Width = 2
        <Description("HAUTEUR")> Height = 3
        <Description("ETAT")> WindowState = 4
    End Enum

#End Region

End Namespace
