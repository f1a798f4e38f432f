' Edits the planning-aid settings of a ClaAppPlanning, all held in its SysRegistre: the right and
' left "calage" options and the default start-of-day time. Controle_Charger copies the three
' SysRegistre values into private fields and shows them as one checked radio button per group and
' a time in dte_Heure_Debut_Jour. Controle_Sauvegarder reads the controls back into the same
' fields and writes them to SysRegistre. Each option is an integer code 0, 1 or 2 matched to the
' Standard, Semaine and Jour buttons. The start of day is stored as a count of minutes.
Imports DirectPlanning.AppLayer
Public Class ctlConfigAidePlanification
    Inherits ctlConfigBase

#Region " Variables internes "
    ''' <summary>
    ''' Set to True only while Controle_Charger is pushing stored values into the controls, and
    ''' False again once it returns; the constructor starts it at False.
    ''' </summary>
    Private _blnModificationEnCours As Boolean

    ' Options de calage
    Private _intOptionCalageDroite As Integer
    ''' <summary>
    ''' Both option fields use the same codes: 0 for the Standard button, 1 for Semaine and 2 for
    ''' Jour.
    ''' </summary>
    Private _intOptionCalageGauche As Integer
    ' Heure de début de journée par défaut
    Private _intHeureDebutJournee As Integer
#End Region
#Region " Constructeurs "
    Public Sub New(ByRef p_oBag As claBag)

        MyBase.New(p_oBag)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()

        _blnModificationEnCours = False
    End Sub
#End Region
#Region " Description de la propriété héritée "
    ''' <summary>
    ''' Initialiser le contrôle
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()
        ' The title is resolved at initialisation rather than in Controle_Localiser.
        _strCode_Localisation = "_#0000"
        _strTitre = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#2622", "Aide à la planification", New String() {})
    End Sub
#End Region
#Region " Description de la méthode héritée "
    ''' <summary>
    ''' Localiser les constantes graphiques
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Controle_Localiser()
        'assignation des champs 
        MyBase.Controle_Localiser()
        ' Each caption comes from Bag.Local.GetText, called with the resource id, a text code, the
        ' French wording and an empty argument array.
        lin_Calage_Droite.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#3255", "Calage au plus tard", New String() {})
        lin_Calage_Gauche.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#3256", "Calage au plus tôt", New String() {})
        lin_Elements.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#3257", "Eléments de configuration utiles à l'aide à la planification", New String() {})
        grp_Calage_Gauche.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#3258", "Dans le cadre du « calage au plus tôt », une tâche peut être automatiquement déplacée à gauche jusqu'à la date suivante :", New String() {})
        grp_Calage_Droite.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#3259", "Dans le cadre du « calage au plus tard », une tâche peut être automatiquement déplacée à droite jusqu'à la date suivante :", New String() {})
        dte_Heure_Debut_Jour.LabelText = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#3260", "Heure de début de journée : ", New String() {})
        rdo_CG_Jour.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#3261", "Le début de journée courante de chaque tâche. Une tâche ne change donc pas de journée avec cette configuration du calage.", New String() {})
        rdo_CG_Semaine.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#3262", "Le début de semaine courante de chaque tâche. Une tâche ne change donc pas de semaine avec cette configuration du calage.", New String() {})
        rdo_CG_Standard.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#3263", "La date début d'aide à la planification définie par l’utilisateur.", New String() {})
        rdo_CD_Jour.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#3264", "La fin de journée courante de chaque tâche. Une tâche ne change donc pas de journée avec cette configuration du calage.", New String() {})
        rdo_CD_Semaine.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#3265", "La fin de semaine courante de chaque tâche. Une tâche ne change donc pas de semaine avec cette configuration du calage.", New String() {})
        rdo_CD_Standard.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#3266", "La date de fin d'aide à la planification définie par l’utilisateur.", New String() {})
    End Sub
#End Region
#Region " Description de la méthode héritée "
    ''' <summary>
    ''' Méthode de chargement, 
    ''' Initialise dans le contrôle les valeurs servant de base au contrôle (méthode abstraite)
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function Controle_Charger(ByRef _oPlanning As ClaAppPlanning) As Boolean
        MyBase.Controle_Charger(_oPlanning)
        ' Raised before any radio button or date is set, so the flag covers every change the load
        ' makes to the controls.
        _blnModificationEnCours = True
        _intOptionCalageDroite = _oPlanning.SysRegistre.Option_Calage_Droite
        _intOptionCalageGauche = _oPlanning.SysRegistre.Option_Calage_Gauche
        _intHeureDebutJournee = _oPlanning.SysRegistre.Heure_Debut_Journee

        ' A stored value outside 0 to 2 matches no Case, so no button is checked here and the
        ' group keeps whatever state it already had.
        Select Case _intOptionCalageDroite
            Case 0
                rdo_CD_Standard.Checked = True
            Case 1
                rdo_CD_Semaine.Checked = True
            Case 2
                rdo_CD_Jour.Checked = True
        End Select

        Select Case _intOptionCalageGauche
            Case 0
                rdo_CG_Standard.Checked = True
            Case 1
                rdo_CG_Semaine.Checked = True
            Case 2
                rdo_CG_Jour.Checked = True
        End Select

        ' The start of day is stored as minutes and shown as an offset from the control's MinDate;
        ' for example, 510 is added as 510 minutes, which shows 08:30 when MinDate falls at
        ' midnight.
        dte_Heure_Debut_Jour.BoxDate = dte_Heure_Debut_Jour.MinDate.AddMinutes(_intHeureDebutJournee)

        _blnModificationEnCours = False
        Return True
    End Function
#End Region
#Region " Description de la méthode héritée "
    ''' <summary>
    ''' Méthode de dechargement
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function Controle_Sauvegarder(ByRef _oPlanning As ClaAppPlanning) As Boolean
        MyBase.Controle_Sauvegarder(_oPlanning)
        ' When no button in the group is checked, the Else branch saves code 1, so an unmatched
        ' loaded value comes back as 1.
        If rdo_CD_Standard.Checked Then
            _intOptionCalageDroite = 0
        ElseIf rdo_CD_Jour.Checked Then
            _intOptionCalageDroite = 2
        Else
            _intOptionCalageDroite = 1
        End If

        If rdo_CG_Standard.Checked Then
            _intOptionCalageGauche = 0
        ElseIf rdo_CG_Jour.Checked Then
            _intOptionCalageGauche = 2
        Else
            _intOptionCalageGauche = 1
        End If

        ' Only Hour and Minute are read, so seconds and any date part are dropped; for example,
        ' 08:30 gives 8 * 60 + 30 = 510.
        _intHeureDebutJournee = dte_Heure_Debut_Jour.BoxDate.Hour * 60
        _intHeureDebutJournee += dte_Heure_Debut_Jour.BoxDate.Minute

        ' The fields are written back only after both groups and the time have been read, and the
        ' base save runs before any of them.
        _oPlanning.SysRegistre.Option_Calage_Droite = _intOptionCalageDroite
        _oPlanning.SysRegistre.Option_Calage_Gauche = _intOptionCalageGauche
        _oPlanning.SysRegistre.Heure_Debut_Journee = _intHeureDebutJournee
        Return True
    End Function
#End Region
#Region " Description de la méthode héritée "
    ''' <summary>
    ''' No checks are made here, so any combination of options and any time is accepted.
    ''' </summary>
    Public Overrides Function Controle_Valider(ByRef _oPlanning As ClaAppPlanning) As Boolean
        Return True
    End Function
#End Region

End Class
