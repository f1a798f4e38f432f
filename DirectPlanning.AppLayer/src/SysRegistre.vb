Imports System.Globalization
Imports DirectPlanning.AppLayer

Namespace DirectPlanning

    ''' <summary>
    ''' Registre système d'un planning : les réglages du planning, rangés en lignes SYS_REGISTRE
    ''' (CHAPITRE, SOUS_CHAPITRE, CLE, VALEUR) dans le dataset que le planning lui confie.
    ''' Chapitre, sous-chapitre et clé sont rangés sous la Description de leur membre d'énumération
    ''' (une clé donnée en texte est rangée telle quelle) ; la valeur est rangée en texte invariant
    ''' et relue dans le type de la valeur par défaut de la clé. Une clé jamais écrite rend sa
    ''' valeur par défaut.
    ''' </summary>
    Partial Public Class SysRegistre

#Region "Déclarations"

        Private Const SEPARATEUR_TABLEAU As Char = ";"c
        Private Const FORMAT_DATE As String = "yyyy-MM-dd HH:mm:ss"

        ' Clés des propriétés typées (chapitre, sous-chapitre, clé)
        Private Const CLE_QUALITE_RECHERCHE As String = "QUALITE_RECHERCHE"
        Private Const CLE_MODE_CALAGE_DROITE As String = "MODE_CALAGE_DROITE"
        Private Const CLE_MODE_CALAGE_GAUCHE As String = "MODE_CALAGE_GAUCHE"
        Private Const CLE_OPTION_CALAGE_DROITE As String = "OPTION_CALAGE_DROITE"
        Private Const CLE_OPTION_CALAGE_GAUCHE As String = "OPTION_CALAGE_GAUCHE"
        Private Const CLE_MODE_AIDE_PLANIFICATION As String = "MODE_AIDE_PLANIFICATION"
        Private Const CLE_MODE_TEMPS_TRANSITION As String = "MODE_TEMPS_TRANSITION"
        Private Const CLE_HEURE_DEBUT_JOURNEE As String = "HEURE_DEBUT_JOURNEE"
        Private Const CLE_DATE_DEBUT_ORDONNANCEMENT As String = "DATE_DEBUT_ORDONNANCEMENT"
        Private Const CLE_DATE_FIN_ORDONNANCEMENT As String = "DATE_FIN_ORDONNANCEMENT"
        Private Const CLE_DELTA_JOURS_ORDONNANCEMENT As String = "DELTA_JOURS_ORDONNANCEMENT"
        Private Const CLE_ALERTE_TROP_TOT As String = "ALERTE_TROP_TOT"
        Private Const CLE_ALERTE_TROP_TARD As String = "ALERTE_TROP_TARD"
        Private Const CLE_ALERTE_RISQUE_TROP_TARD As String = "ALERTE_RISQUE_TROP_TARD"
        Private Const CLE_DELTA_ALERTE_TROP_TOT As String = "DELTA_ALERTE_TROP_TOT"
        Private Const CLE_DELTA_ALERTE_TROP_TARD As String = "DELTA_ALERTE_TROP_TARD"
        Private Const CLE_DELTA_ALERTE_RISQUE_TROP_TARD As String = "DELTA_ALERTE_RISQUE_TROP_TARD"

        Private _dsRegistre As dsSYS_REGISTRE

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' Registre rangé dans la table SYS_REGISTRE de p_dsRegistre (le dataset du planning, lu
        ''' et écrit avec lui).
        ''' </summary>
        Public Sub New(ByVal p_dsRegistre As dsSYS_REGISTRE)
            If p_dsRegistre Is Nothing Then Throw New ArgumentNullException("p_dsRegistre")
            _dsRegistre = p_dsRegistre
        End Sub

#End Region

#Region "Accès génériques"

        ''' <summary>
        ''' Valeur d'une clé, dans le type de sa valeur par défaut ; la valeur par défaut si la clé
        ''' n'a jamais été écrite. La clé est un membre d'énumération ou un texte.
        ''' </summary>
        Public Function Get_Valeur_Registre(ByVal p_Chapitre As Object, ByVal p_SousChapitre As Object, ByVal p_Cle As Object) As Object
            Return f_Get_Valeur_Registre(p_Chapitre, p_SousChapitre, p_Cle, TypeOf p_Cle Is [Enum])
        End Function

        ''' <summary>
        ''' Ecrit la valeur d'une clé (Nothing efface la ligne : la clé rend de nouveau sa valeur
        ''' par défaut).
        ''' </summary>
        Public Sub Set_Valeur_Registre(ByVal p_Chapitre As Object, ByVal p_SousChapitre As Object, ByVal p_Cle As Object, ByVal p_Valeur As Object)
            f_Set_Valeur_Registre(p_Chapitre, p_SousChapitre, p_Cle, p_Valeur, TypeOf p_Cle Is [Enum])
        End Sub

        ''' <summary>
        ''' Comme Get_Valeur_Registre ; p_blnCleEnumeree à False range la clé sous son texte
        ''' (ToString) même quand c'est un membre d'énumération.
        ''' </summary>
        Public Function f_Get_Valeur_Registre(ByVal p_Chapitre As Object, ByVal p_SousChapitre As Object, ByVal p_Cle As Object, ByVal p_blnCleEnumeree As Boolean) As Object
            Dim l_oDefaut As Object = f_Valeur_Defaut_Cle(p_Cle, p_blnCleEnumeree)
            Dim l_oLigne As dsSYS_REGISTRE.SYS_REGISTRERow = f_Ligne(p_Chapitre, p_SousChapitre, p_Cle, p_blnCleEnumeree)
            If l_oLigne Is Nothing OrElse l_oLigne.IsVALEURNull Then Return l_oDefaut
            Return f_Lire_Valeur(l_oLigne.VALEUR, l_oDefaut)
        End Function

        ''' <summary>
        ''' Comme Set_Valeur_Registre ; p_blnCleEnumeree à False range la clé sous son texte.
        ''' </summary>
        Public Sub f_Set_Valeur_Registre(ByVal p_Chapitre As Object, ByVal p_SousChapitre As Object, ByVal p_Cle As Object, ByVal p_Valeur As Object, ByVal p_blnCleEnumeree As Boolean)
            Dim l_oTable As dsSYS_REGISTRE.SYS_REGISTREDataTable = _dsRegistre.SYS_REGISTRE
            Dim l_oLigne As dsSYS_REGISTRE.SYS_REGISTRERow = f_Ligne(p_Chapitre, p_SousChapitre, p_Cle, p_blnCleEnumeree)

            If p_Valeur Is Nothing Then
                If l_oLigne IsNot Nothing Then l_oLigne.Delete()
                Return
            End If

            Dim l_strValeur As String = f_Ecrire_Valeur(p_Valeur)
            If l_oLigne Is Nothing Then
                l_oTable.AddSYS_REGISTRERow(f_Texte(p_Chapitre, True), f_Texte(p_SousChapitre, True), f_Texte(p_Cle, p_blnCleEnumeree), l_strValeur)
            ElseIf l_oLigne.IsVALEURNull OrElse l_oLigne.VALEUR <> l_strValeur Then
                l_oLigne.VALEUR = l_strValeur
            End If
        End Sub

#End Region

#Region "Propriétés typées"

        ''' <summary>Niveau de qualité de la recherche de l'ordonnancement (1 à 5).</summary>
        Public Property QUALITE_RECHERCHE() As Integer
            Get
                Return CInt(f_Get(eChapitreSysRegistre.Ordonnancement, eSousChapitreSysRegistre_Ordonnancement.Commun, CLE_QUALITE_RECHERCHE, 3))
            End Get
            Set(ByVal value As Integer)
                f_Set(eChapitreSysRegistre.Ordonnancement, eSousChapitreSysRegistre_Ordonnancement.Commun, CLE_QUALITE_RECHERCHE, value)
            End Set
        End Property

        ''' <summary>Calage des tâches à droite (vers la date de fin) actif.</summary>
        Public Property Mode_Calage_Droite() As Boolean
            Get
                Return CBool(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_MODE_CALAGE_DROITE, False))
            End Get
            Set(ByVal value As Boolean)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_MODE_CALAGE_DROITE, value)
            End Set
        End Property

        ''' <summary>Calage des tâches à gauche (au plus tôt) actif.</summary>
        Public Property Mode_Calage_Gauche() As Boolean
            Get
                Return CBool(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_MODE_CALAGE_GAUCHE, False))
            End Get
            Set(ByVal value As Boolean)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_MODE_CALAGE_GAUCHE, value)
            End Set
        End Property

        ''' <summary>Limite du calage à droite : 0 = date de l'utilisateur, 1 = semaine, 2 = jour.</summary>
        Public Property Option_Calage_Droite() As Integer
            Get
                Return CInt(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_OPTION_CALAGE_DROITE, 0))
            End Get
            Set(ByVal value As Integer)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_OPTION_CALAGE_DROITE, value)
            End Set
        End Property

        ''' <summary>Limite du calage à gauche : 0 = date de l'utilisateur, 1 = semaine, 2 = jour.</summary>
        Public Property Option_Calage_Gauche() As Integer
            Get
                Return CInt(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_OPTION_CALAGE_GAUCHE, 0))
            End Get
            Set(ByVal value As Integer)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_OPTION_CALAGE_GAUCHE, value)
            End Set
        End Property

        ''' <summary>Aide à la planification active.</summary>
        Public Property Mode_Aide_Planification() As Boolean
            Get
                Return CBool(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_MODE_AIDE_PLANIFICATION, False))
            End Get
            Set(ByVal value As Boolean)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_MODE_AIDE_PLANIFICATION, value)
            End Set
        End Property

        ''' <summary>Temps de transition entre tâches gérés.</summary>
        Public Property Mode_Temps_Transition() As Boolean
            Get
                Return CBool(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_MODE_TEMPS_TRANSITION, False))
            End Get
            Set(ByVal value As Boolean)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_MODE_TEMPS_TRANSITION, value)
            End Set
        End Property

        ''' <summary>Heure de début de journée, en minutes depuis minuit.</summary>
        Public Property Heure_Debut_Journee() As Integer
            Get
                Return CInt(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_HEURE_DEBUT_JOURNEE, 480))
            End Get
            Set(ByVal value As Integer)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_HEURE_DEBUT_JOURNEE, value)
            End Set
        End Property

        ''' <summary>Nombre de jours minimum entre le début et la fin de l'aide à la planification.</summary>
        Public Property Delta_Jours_Ordonancement() As Integer
            Get
                Return CInt(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_DELTA_JOURS_ORDONNANCEMENT, 7))
            End Get
            Set(ByVal value As Integer)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_DELTA_JOURS_ORDONNANCEMENT, value)
            End Set
        End Property

        ''' <summary>
        ''' Début de l'aide à la planification et de l'ordonnancement ; à défaut, aujourd'hui à
        ''' l'heure de début de journée.
        ''' </summary>
        Public Property Date_Debut_Ordonnancement() As Date
            Get
                Return CDate(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_DATE_DEBUT_ORDONNANCEMENT, Date.Today.AddMinutes(Heure_Debut_Journee)))
            End Get
            Set(ByVal value As Date)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_DATE_DEBUT_ORDONNANCEMENT, value)
            End Set
        End Property

        ''' <summary>
        ''' Fin de l'aide à la planification et de l'ordonnancement ; à défaut, le début plus le
        ''' nombre de jours minimum.
        ''' </summary>
        Public Property Date_Fin_Ordonnancement() As Date
            Get
                Return CDate(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_DATE_FIN_ORDONNANCEMENT, Date_Debut_Ordonnancement.AddDays(Delta_Jours_Ordonancement)))
            End Get
            Set(ByVal value As Date)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, CLE_DATE_FIN_ORDONNANCEMENT, value)
            End Set
        End Property

        ''' <summary>Alerte des tâches commencées trop tôt active.</summary>
        Public Property Alerte_Trop_Tot() As Boolean
            Get
                Return CBool(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Alertes, CLE_ALERTE_TROP_TOT, True))
            End Get
            Set(ByVal value As Boolean)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Alertes, CLE_ALERTE_TROP_TOT, value)
            End Set
        End Property

        ''' <summary>Alerte des tâches finies trop tard active.</summary>
        Public Property Alerte_Trop_Tard() As Boolean
            Get
                Return CBool(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Alertes, CLE_ALERTE_TROP_TARD, True))
            End Get
            Set(ByVal value As Boolean)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Alertes, CLE_ALERTE_TROP_TARD, value)
            End Set
        End Property

        ''' <summary>Alerte des tâches qui risquent d'être en retard active.</summary>
        Public Property Alerte_Risque_Trop_Tard() As Boolean
            Get
                Return CBool(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Alertes, CLE_ALERTE_RISQUE_TROP_TARD, True))
            End Get
            Set(ByVal value As Boolean)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Alertes, CLE_ALERTE_RISQUE_TROP_TARD, value)
            End Set
        End Property

        ''' <summary>Avance tolérée avant l'alerte trop tôt, en heures.</summary>
        Public Property Delta_Alerte_Trop_Tot() As Short
            Get
                Return CShort(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Alertes, CLE_DELTA_ALERTE_TROP_TOT, CShort(0)))
            End Get
            Set(ByVal value As Short)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Alertes, CLE_DELTA_ALERTE_TROP_TOT, value)
            End Set
        End Property

        ''' <summary>Retard toléré avant l'alerte trop tard, en heures.</summary>
        Public Property Delta_Alerte_Trop_Tard() As Short
            Get
                Return CShort(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Alertes, CLE_DELTA_ALERTE_TROP_TARD, CShort(0)))
            End Get
            Set(ByVal value As Short)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Alertes, CLE_DELTA_ALERTE_TROP_TARD, value)
            End Set
        End Property

        ''' <summary>
        ''' Marge, en heures, sous laquelle une tâche risque d'être en retard (jamais nulle quand
        ''' l'alerte est active).
        ''' </summary>
        Public Property Delta_Alerte_Risque_Trop_Tard() As Short
            Get
                Return CShort(f_Get(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Alertes, CLE_DELTA_ALERTE_RISQUE_TROP_TARD, CShort(24)))
            End Get
            Set(ByVal value As Short)
                f_Set(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Alertes, CLE_DELTA_ALERTE_RISQUE_TROP_TARD, value)
            End Set
        End Property

#End Region

#Region "Conversion"

        ''' <summary>
        ''' Dates de l'aide à la planification sous la forme d'une ligne SYS_REGISTRE_HORAIRE.
        ''' </summary>
        Public Shared Narrowing Operator CType(ByVal p_oRegistre As SysRegistre) As dsRegistreHoraire.SYS_REGISTRE_HORAIRERow
            If p_oRegistre Is Nothing Then Return Nothing
            Dim l_oTable As New dsRegistreHoraire.SYS_REGISTRE_HORAIREDataTable
            Return l_oTable.AddSYS_REGISTRE_HORAIRERow(p_oRegistre.Date_Debut_Ordonnancement, p_oRegistre.Date_Fin_Ordonnancement)
        End Operator

#End Region

#Region "Procédures privées"

        ' Lecture / écriture d'une clé en texte avec une valeur par défaut donnée (propriétés typées).
        Private Function f_Get(ByVal p_Chapitre As [Enum], ByVal p_SousChapitre As [Enum], ByVal p_strCle As String, ByVal p_oDefaut As Object) As Object
            Dim l_oLigne As dsSYS_REGISTRE.SYS_REGISTRERow = f_Ligne(p_Chapitre, p_SousChapitre, p_strCle, False)
            If l_oLigne Is Nothing OrElse l_oLigne.IsVALEURNull Then Return p_oDefaut
            Return f_Lire_Valeur(l_oLigne.VALEUR, p_oDefaut)
        End Function

        Private Sub f_Set(ByVal p_Chapitre As [Enum], ByVal p_SousChapitre As [Enum], ByVal p_strCle As String, ByVal p_oValeur As Object)
            f_Set_Valeur_Registre(p_Chapitre, p_SousChapitre, p_strCle, p_oValeur, False)
        End Sub

        ' Ligne (non supprimée) de la clé, ou Nothing.
        Private Function f_Ligne(ByVal p_Chapitre As Object, ByVal p_SousChapitre As Object, ByVal p_Cle As Object, ByVal p_blnCleEnumeree As Boolean) As dsSYS_REGISTRE.SYS_REGISTRERow
            Dim l_oLigne As dsSYS_REGISTRE.SYS_REGISTRERow = _dsRegistre.SYS_REGISTRE.FindByCHAPITRESOUS_CHAPITRECLE(f_Texte(p_Chapitre, True), f_Texte(p_SousChapitre, True), f_Texte(p_Cle, p_blnCleEnumeree))
            If l_oLigne IsNot Nothing AndAlso l_oLigne.RowState = DataRowState.Deleted Then Return Nothing
            Return l_oLigne
        End Function

        ' Texte sous lequel un chapitre, un sous-chapitre ou une clé est rangé.
        Private Shared Function f_Texte(ByVal p_oElement As Object, ByVal p_blnEnumere As Boolean) As String
            If p_oElement Is Nothing Then Return String.Empty
            If p_blnEnumere AndAlso TypeOf p_oElement Is [Enum] Then Return claEnumAcces.GetDescription(DirectCast(p_oElement, [Enum]))
            Return p_oElement.ToString
        End Function

        Private Shared Function f_Valeur_Defaut_Cle(ByVal p_Cle As Object, ByVal p_blnCleEnumeree As Boolean) As Object
            Dim l_oDefaut As Object = Nothing
            If p_blnCleEnumeree Then l_oDefaut = f_Valeur_Defaut(p_Cle)
            ' Une clé en texte, ou sans valeur par défaut connue, rend une chaîne vide.
            If l_oDefaut Is Nothing Then Return String.Empty
            Return l_oDefaut
        End Function

        ' Valeur rangée en texte invariant.
        Private Shared Function f_Ecrire_Valeur(ByVal p_oValeur As Object) As String
            If TypeOf p_oValeur Is Boolean() Then
                Dim l_tab As Boolean() = DirectCast(p_oValeur, Boolean())
                Return String.Join(SEPARATEUR_TABLEAU, Array.ConvertAll(l_tab, Function(b) If(b, "1", "0")))
            ElseIf TypeOf p_oValeur Is Date Then
                Return DirectCast(p_oValeur, Date).ToString(FORMAT_DATE, CultureInfo.InvariantCulture)
            ElseIf TypeOf p_oValeur Is [Enum] Then
                Return Convert.ToInt64(p_oValeur).ToString(CultureInfo.InvariantCulture)
            ElseIf TypeOf p_oValeur Is Color Then
                Return DirectCast(p_oValeur, Color).ToArgb.ToString(CultureInfo.InvariantCulture)
            ElseIf TypeOf p_oValeur Is IConvertible Then
                Return Convert.ToString(p_oValeur, CultureInfo.InvariantCulture)
            End If
            Return p_oValeur.ToString
        End Function

        ' Texte rangé relu dans le type de la valeur par défaut ; la valeur par défaut si le texte
        ' ne s'y convertit pas (zone laissée vide par l'utilisateur...).
        Friend Shared Function f_Lire_Valeur(ByVal p_strValeur As String, ByVal p_oDefaut As Object) As Object
            If p_oDefaut Is Nothing OrElse TypeOf p_oDefaut Is String Then Return p_strValeur
            Try
                If TypeOf p_oDefaut Is Boolean() Then
                    If p_strValeur.Length = 0 Then Return New Boolean() {}
                    Return Array.ConvertAll(p_strValeur.Split(SEPARATEUR_TABLEAU), Function(s) f_Lire_Booleen(s))
                ElseIf TypeOf p_oDefaut Is Boolean Then
                    Return f_Lire_Booleen(p_strValeur)
                ElseIf TypeOf p_oDefaut Is Date Then
                    Dim l_dte As Date
                    If Date.TryParseExact(p_strValeur, FORMAT_DATE, CultureInfo.InvariantCulture, DateTimeStyles.None, l_dte) Then Return l_dte
                    Return Date.Parse(p_strValeur, CultureInfo.InvariantCulture)
                ElseIf TypeOf p_oDefaut Is Integer OrElse TypeOf p_oDefaut Is Short OrElse TypeOf p_oDefaut Is Long Then
                    ' Une durée en minutes peut avoir été écrite avec des décimales (TotalMinutes).
                    Dim l_dbl As Double = Double.Parse(p_strValeur, NumberStyles.Float, CultureInfo.InvariantCulture)
                    Return Convert.ChangeType(Math.Round(l_dbl), p_oDefaut.GetType, CultureInfo.InvariantCulture)
                Else
                    Return Convert.ChangeType(p_strValeur, p_oDefaut.GetType, CultureInfo.InvariantCulture)
                End If
            Catch ex As FormatException
                Return p_oDefaut
            Catch ex As OverflowException
                Return p_oDefaut
            End Try
        End Function

        ' "1"/"0" (base de données) ou "True"/"False".
        Private Shared Function f_Lire_Booleen(ByVal p_strValeur As String) As Boolean
            Dim l_str As String = p_strValeur.Trim
            If l_str = "1" Then Return True
            If l_str = "0" OrElse l_str.Length = 0 Then Return False
            Return Boolean.Parse(l_str)
        End Function

#End Region

    End Class

End Namespace
