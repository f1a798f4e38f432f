Imports CalreVo.Kernel
Imports DirectPlanning.AppData

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'un calendrier : ses années (CALENDRIER_ANNEE, semaine type annuelle, voir
    ''' Annees) et ses semaines (CALENDRIER_SEMAINE, semaine hebdomadaire et semaine
    ''' exceptionnelle, voir Semaines). Un calendrier est désigné par son code : celui d'une
    ''' ressource (RESSOURCE.COD_CALENDRIER) ou BaseCalendar, le calendrier de l'échelle des temps
    ''' condensée ; il existe dès qu'une ressource le nomme ou qu'il a une année ou une semaine.
    ''' Les semaines sont des semaines ISO : du lundi au dimanche, la semaine 1 d'une année étant
    ''' celle du 4 janvier.
    ''' </summary>
    Public Class claAppGestionCalendrier
        Inherits claAppGestionRoot

#Region "Variables"

        ' Identité du calendrier chargé (code, libellé) : les calendriers n'ont pas de table
        ' propre dans le planning.
        Private _oTable As DataTable
        Private _oAnnees As claAppGestionCalendrierAnnee
        Private _oSemaines As claAppGestionCalendrierSemaine

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
            _oTable = New DataTable("CALENDRIER")
            _oTable.Columns.Add("COD_CALENDRIER", GetType(String))
            _oTable.Columns.Add("LIB_CALENDRIER", GetType(String))
            _oTable.PrimaryKey = New DataColumn() {_oTable.Columns("COD_CALENDRIER")}
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oTable
            End Get
        End Property

        ''' <summary>Code du calendrier chargé ; chaîne vide sans calendrier chargé.</summary>
        Public ReadOnly Property CodeCalendrier() As String
            Get
                If Enregistrement Is Nothing Then Return String.Empty
                Return CStr(Enregistrement("COD_CALENDRIER"))
            End Get
        End Property

        ''' <summary>
        ''' Libellé du calendrier : celui de la (première) ressource qui l'utilise.
        ''' </summary>
        Public ReadOnly Property Libelle() As String
            Get
                If Enregistrement Is Nothing Then Return String.Empty
                Return Convert.ToString(Enregistrement("LIB_CALENDRIER"))
            End Get
        End Property

        ''' <summary>Années du calendrier chargé (Nothing sans calendrier chargé).</summary>
        Public ReadOnly Property Annees() As claAppGestionCalendrierAnnee
            Get
                Return _oAnnees
            End Get
        End Property

        ''' <summary>Semaines du calendrier chargé (Nothing sans calendrier chargé).</summary>
        Public ReadOnly Property Semaines() As claAppGestionCalendrierSemaine
            Get
                Return _oSemaines
            End Get
        End Property

#End Region

#Region "Chargement et création"

        ''' <summary>
        ''' Charge le calendrier de code p_tabCle(0) ; False s'il n'existe pas.
        ''' </summary>
        Public Overrides Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            Dim l_strCode As String = If(p_tabCle.Length > 0, Convert.ToString(p_tabCle(0)), String.Empty)
            Decharger()
            _oTable.Rows.Clear()
            If l_strCode.Trim.Length > 0 AndAlso f_Existe(l_strCode) Then
                _oTable.Rows.Add(l_strCode, f_Libelle(l_strCode))
                _oTable.AcceptChanges()
            End If
            If Not MyBase.Charger(l_strCode) Then Return False
            f_Creer_Curseurs(l_strCode)
            Return True
        End Function

        Public Overrides Sub Decharger()
            MyBase.Decharger()
            If _oAnnees IsNot Nothing Then _oAnnees.Decharger()
            If _oSemaines IsNot Nothing Then _oSemaines.Decharger()
            _oAnnees = Nothing
            _oSemaines = Nothing
        End Sub

        ''' <summary>
        ''' Nouveau calendrier de code p_tabParametres(0), sans année ni semaine.
        ''' </summary>
        Public Overrides Function Ajouter(ByVal ParamArray p_tabParametres() As Object) As Boolean
            _oTable.Rows.Clear()
            If Not MyBase.Ajouter(p_tabParametres) Then Return False
            f_Creer_Curseurs(CodeCalendrier)
            Return True
        End Function

        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            Dim l_strCode As String = If(p_tabParametres.Length > 0, Convert.ToString(p_tabParametres(0)), String.Empty)
            p_oRow("COD_CALENDRIER") = l_strCode
            p_oRow("LIB_CALENDRIER") = f_Libelle(l_strCode)
        End Sub

        ''' <summary>
        ''' Ajoute au calendrier l'année (de semaine) de p_dte et la rend courante ; si elle existe
        ''' déjà, elle devient courante.
        ''' </summary>
        Public Function AjouteAnnee(ByVal p_dte As Date) As Boolean
            If _oAnnees Is Nothing Then Return False
            Dim l_intAnnee As Integer = GetCalendarYear(p_dte)
            If _oAnnees.SetAnneeCourante(l_intAnnee) Then Return True
            Return _oAnnees.Ajouter(CodeCalendrier, l_intAnnee)
        End Function

        Private Sub f_Creer_Curseurs(ByVal p_strCode As String)
            _oAnnees = New claAppGestionCalendrierAnnee(_oBag, _oPlanning, Me, p_strCode)
            _oSemaines = New claAppGestionCalendrierSemaine(_oBag, _oPlanning, Me, p_strCode)
        End Sub

        ''' <summary>
        ''' Vrai si un calendrier de ce code existe : BaseCalendar, nommé par une ressource, ou
        ''' décrit par une année ou une semaine.
        ''' </summary>
        Private Function f_Existe(ByVal p_strCode As String) As Boolean
            If p_strCode = claAppChronoDP.CALENDRIER_BASE Then Return True
            If _oPlanning.dsRessource.RESSOURCE.FindByCodCalendrier(p_strCode).Length > 0 Then Return True
            Return f_Est_Decrit(p_strCode)
        End Function

        ''' <summary>
        ''' Vrai si le calendrier a au moins une année ou une semaine.
        ''' </summary>
        Private Function f_Est_Decrit(ByVal p_strCode As String) As Boolean
            Dim l_strFiltre As String = "COD_CALENDRIER = " & SqlTools.PrepareString(p_strCode)
            Return _oPlanning.dsCalendrier.CALENDRIER_ANNEE.Select(l_strFiltre, String.Empty, DataViewRowState.CurrentRows).Length > 0 _
                OrElse _oPlanning.dsCalendrier.CALENDRIER_SEMAINE.Select(l_strFiltre, String.Empty, DataViewRowState.CurrentRows).Length > 0
        End Function

        Private Function f_Libelle(ByVal p_strCode As String) As String
            If p_strCode = claAppChronoDP.CALENDRIER_BASE Then Return "Echelle des temps condensée"
            Dim l_tabRessources() As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCodCalendrier(p_strCode)
            If l_tabRessources.Length > 0 AndAlso Not l_tabRessources(0).IsLIB_RESSOURCENull Then Return l_tabRessources(0).LIB_RESSOURCE
            Return p_strCode
        End Function

#End Region

#Region "Validation et enregistrement"

        ''' <summary>
        ''' Un nouveau calendrier a un code libre ; l'année et la semaine courantes doivent être
        ''' valides.
        ''' </summary>
        Protected Overrides Function f_Controler(ByRef p_intErreur As Integer) As Boolean
            If EstNouveau AndAlso f_Est_Decrit(CodeCalendrier) Then
                p_intErreur = -3
                f_Message("Un calendrier de code « " & CodeCalendrier & " » existe déjà.", MessageBoxIcon.Error)
                Return False
            End If
            For Each l_oCurseur As claAppGestionRoot In New claAppGestionRoot() {_oAnnees, _oSemaines}
                If l_oCurseur Is Nothing OrElse Not l_oCurseur.EstCharger OrElse Not l_oCurseur.EstModifie Then Continue For
                l_oCurseur.Active_Evenement_Message = False
                Dim l_blnValide As Boolean = l_oCurseur.Valider(p_intErreur)
                l_oCurseur.Active_Evenement_Message = True
                If Not l_blnValide Then
                    f_Message(l_oCurseur.Dernier_Message, MessageBoxIcon.Error)
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Enregistre l'année et la semaine courantes valides (celles qui ne le sont pas sont
        ''' abandonnées) puis le calendrier.
        ''' </summary>
        Public Overrides Function Enregistrer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            For Each l_oCurseur As claAppGestionRoot In New claAppGestionRoot() {_oAnnees, _oSemaines}
                If l_oCurseur Is Nothing OrElse Not l_oCurseur.EstCharger OrElse Not l_oCurseur.EstModifie Then Continue For
                l_oCurseur.Active_Evenement_Message = False
                If l_oCurseur.Valider() Then
                    l_oCurseur.Enregistrer()
                Else
                    l_oCurseur.Annuler()
                End If
                l_oCurseur.Active_Evenement_Message = True
            Next
            Return MyBase.Enregistrer()
        End Function

        Public Overrides Sub Annuler()
            If _oAnnees IsNot Nothing Then _oAnnees.Annuler()
            If _oSemaines IsNot Nothing Then _oSemaines.Annuler()
            MyBase.Annuler()
        End Sub

#End Region

#Region "Années"

        ''' <summary>
        ''' Vrai si l'année peut être retirée sans laisser de trou : elle existe et c'est la
        ''' première ou la dernière du calendrier.
        ''' </summary>
        Public Function Supprime_Annee_Possible(ByVal p_intAnnee As Integer) As Boolean
            If _oAnnees Is Nothing Then Return False
            Dim l_tab() As dsCalendrier.CALENDRIER_ANNEERow = _oAnnees.Enregistrements
            If Not l_tab.Any(Function(a) a.ANNEE = p_intAnnee) Then Return False
            Return p_intAnnee = l_tab.Min(Function(a) a.ANNEE) OrElse p_intAnnee = l_tab.Max(Function(a) a.ANNEE)
        End Function

        ''' <summary>
        ''' Vrai si l'année peut être ajoutée sans laisser de trou : elle n'existe pas et le
        ''' calendrier n'a pas d'année, ou elle suit la dernière ou précède la première.
        ''' </summary>
        Public Function Ajoute_Annee_Possible(ByVal p_intAnnee As Integer) As Boolean
            If _oAnnees Is Nothing Then Return False
            Dim l_tab() As dsCalendrier.CALENDRIER_ANNEERow = _oAnnees.Enregistrements
            If l_tab.Length = 0 Then Return True
            If l_tab.Any(Function(a) a.ANNEE = p_intAnnee) Then Return False
            Return p_intAnnee = l_tab.Min(Function(a) a.ANNEE) - 1 OrElse p_intAnnee = l_tab.Max(Function(a) a.ANNEE) + 1
        End Function

        ''' <summary>
        ''' Épuration : retire les années antérieures à p_intAnnee, et leurs semaines ; rend le
        ''' nombre d'années retirées.
        ''' </summary>
        Public Function Purger(ByVal p_intAnnee As Integer) As Integer
            If _oAnnees Is Nothing OrElse Lecture_Seule Then Return 0
            Dim l_intNombre As Integer = 0
            For Each l_oAnnee As dsCalendrier.CALENDRIER_ANNEERow In _oAnnees.Enregistrements
                If l_oAnnee.ANNEE >= p_intAnnee Then Continue For
                If _oAnnees.SetAnneeCourante(l_oAnnee.ANNEE) AndAlso _oAnnees.Supprimer() Then l_intNombre += 1
            Next
            Return l_intNombre
        End Function

#End Region

#Region "Copie"

        ''' <summary>
        ''' Copie l'année p_intAnnee du calendrier p_oSource dans le calendrier chargé, tout
        ''' compris.
        ''' </summary>
        Public Function Copie(ByVal p_oSource As claAppGestionCalendrier, ByVal p_intAnnee As Integer) As Boolean
            Dim l_oOptions As New sOptionsCopie
            l_oOptions.Defaut()
            Return Copie(p_oSource, p_intAnnee, l_oOptions)
        End Function

        ''' <summary>
        ''' Copie l'année p_intAnnee du calendrier p_oSource dans le calendrier chargé, selon les
        ''' options : semaine type annuelle, puis chaque semaine de l'année (semaine hebdomadaire,
        ''' jours exceptionnels, jours fériés). Une semaine sans enregistrement dans la source suit
        ''' sa semaine annuelle. False si la source n'a pas cette année.
        ''' </summary>
        Public Function Copie(ByVal p_oSource As claAppGestionCalendrier, ByVal p_intAnnee As Integer, ByVal p_Options As sOptionsCopie) As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule OrElse p_oSource Is Nothing OrElse Not p_oSource.EstCharger Then Return False
            Dim l_oAnneeSource As dsCalendrier.CALENDRIER_ANNEERow = _oPlanning.dsCalendrier.CALENDRIER_ANNEE.FindByCOD_CALENDRIERANNEE(p_oSource.CodeCalendrier, p_intAnnee)
            If l_oAnneeSource Is Nothing Then
                f_Message("Le calendrier « " & p_oSource.Libelle & " » n'a pas d'année " & p_intAnnee & ".", MessageBoxIcon.Error)
                Return False
            End If
            Dim l_strAnnuelleSource As String = If(l_oAnneeSource.IsCOD_SEMAINE_TYPE_ANNUELLENull, String.Empty, l_oAnneeSource.COD_SEMAINE_TYPE_ANNUELLE)

            If Not _oAnnees.SetAnneeCourante(p_intAnnee) Then
                If Not _oAnnees.Ajouter(CodeCalendrier, p_intAnnee) Then Return False
                _oAnnees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE = l_strAnnuelleSource
            ElseIf p_Options.blnSemaineAnnuelle Then
                _oAnnees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE = l_strAnnuelleSource
            End If
            If Not _oAnnees.Valider() Then
                f_Message(_oAnnees.Dernier_Message, MessageBoxIcon.Error)
                _oAnnees.Annuler()
                Return False
            End If
            _oAnnees.Enregistrer()
            Dim l_strAnnuelleDest As String = _oAnnees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE

            Dim l_dteSemaine As Date = Get1stDayOfYear(p_intAnnee)
            Dim l_dteFin As Date = Get1stDayOfYear(p_intAnnee + 1)
            While l_dteSemaine < l_dteFin
                Dim l_oSemaineSource As dsCalendrier.CALENDRIER_SEMAINERow = _oPlanning.dsCalendrier.CALENDRIER_SEMAINE.FindByCOD_CALENDRIERDATE_DEBUT_SEMAINE(p_oSource.CodeCalendrier, l_dteSemaine)
                If Not _oSemaines.Copie(l_oSemaineSource, l_dteSemaine, p_Options, l_strAnnuelleSource, l_strAnnuelleDest) Then Return False
                l_dteSemaine = l_dteSemaine.AddDays(7)
            End While
            Return True
        End Function

#End Region

#Region "Dates"

        ''' <summary>
        ''' Année de la semaine de p_dte : les premiers jours de janvier peuvent appartenir à la
        ''' dernière semaine de l'année précédente, les derniers jours de décembre à la première
        ''' semaine de l'année suivante.
        ''' </summary>
        Public Function GetCalendarYear(ByVal p_dte As Date) As Integer
            Dim l_intAnnee As Integer = p_dte.Year
            If p_dte.Month = 1 AndAlso DateTimeTools.GetFirstDayOfFirstWeek(l_intAnnee) > p_dte.Date Then Return l_intAnnee - 1
            If p_dte.Month = 12 AndAlso DateTimeTools.GetFirstDayOfFirstWeek(l_intAnnee + 1) <= p_dte.Date Then Return l_intAnnee + 1
            Return l_intAnnee
        End Function

        ''' <summary>Lundi de la semaine 1 de l'année p_intAnnee.</summary>
        Public Function Get1stDayOfYear(ByVal p_intAnnee As Integer) As Date
            Return DateTimeTools.GetFirstDayOfFirstWeek(p_intAnnee)
        End Function

        ''' <summary>Lundi de la semaine de p_dte.</summary>
        Public Function Get1stDayOfWeek(ByVal p_dte As Date) As Date
            Return DateTimeTools.GetFirstDayOfWeek(p_dte)
        End Function

        ''' <summary>
        ''' Numéro de la semaine de p_dte, compté dans les semaines de l'année p_intAnnee quand la
        ''' date y tombe, sinon dans celles de sa propre année de semaine.
        ''' </summary>
        Public Sub GetWeekOfYear(ByVal p_dte As Date, ByRef p_intNumSemaine As Integer, ByVal p_intAnnee As Integer)
            Dim l_dteSemaine As Date = DateTimeTools.GetFirstDayOfWeek(p_dte)
            Dim l_intAnnee As Integer = p_intAnnee
            If l_dteSemaine < Get1stDayOfYear(l_intAnnee) OrElse l_dteSemaine >= Get1stDayOfYear(l_intAnnee + 1) Then l_intAnnee = GetCalendarYear(p_dte)
            p_intNumSemaine = CInt((l_dteSemaine - Get1stDayOfYear(l_intAnnee)).TotalDays) \ 7 + 1
        End Sub

#End Region

#Region "Jour type d'une date"

        ''' <summary>
        ''' Code du jour type de p_dte dans le calendrier chargé : celui de la semaine
        ''' exceptionnelle s'il y est défini, sinon celui de la semaine hebdomadaire, sinon celui
        ''' de la semaine annuelle (JT_NT pour un jour qu'elles ne définissent pas) ; chaîne vide
        ''' sans année pour cette date. Les semaines types lues sont gardées dans p_colSemaines.
        ''' Les positions d'Annees et de Semaines ne changent pas.
        ''' </summary>
        Public Function getJourType(ByVal p_dte As Date, ByVal p_colSemaines As SortedList(Of String, claAppGestionSemaine)) As String
            If Enregistrement Is Nothing Then Return String.Empty
            Dim l_oAnnee As dsCalendrier.CALENDRIER_ANNEERow = _oPlanning.dsCalendrier.CALENDRIER_ANNEE.FindByCOD_CALENDRIERANNEE(CodeCalendrier, GetCalendarYear(p_dte))
            If l_oAnnee Is Nothing Then Return String.Empty
            Dim l_intJour As Integer = DateTimeTools.GetDayOfWeek(p_dte)
            Dim l_strCode As String = String.Empty
            Dim l_blnJour As Boolean

            Dim l_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow = _oPlanning.dsCalendrier.CALENDRIER_SEMAINE.FindByCOD_CALENDRIERDATE_DEBUT_SEMAINE(CodeCalendrier, DateTimeTools.GetFirstDayOfWeek(p_dte))
            If l_oSemaine IsNot Nothing Then
                If f_Drapeau(l_oSemaine, "FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE") AndAlso Not l_oSemaine.IsCOD_SEMAINE_EXCEPTIONNELLENull Then
                    Dim l_oExceptionnelle As claAppGestionSemaine = f_Semaine(p_colSemaines, l_oSemaine.COD_SEMAINE_EXCEPTIONNELLE)
                    If l_oExceptionnelle IsNot Nothing AndAlso l_oExceptionnelle.Est_Jour_Definit(l_intJour, l_strCode, l_blnJour) Then Return l_strCode
                End If
                If f_Drapeau(l_oSemaine, "FLAG_SEMAINE_TYPE_HEBDO_ACTIVE") AndAlso Not l_oSemaine.IsCOD_SEMAINE_TYPE_HEBDONull Then
                    Dim l_oHebdo As claAppGestionSemaine = f_Semaine(p_colSemaines, l_oSemaine.COD_SEMAINE_TYPE_HEBDO)
                    If l_oHebdo IsNot Nothing Then
                        If l_oHebdo.Est_Jour_Definit(l_intJour, l_strCode, l_blnJour) Then Return l_strCode
                        Return claAppGestionJour.JOUR_NON_TRAVAILLE
                    End If
                End If
            End If
            If Not l_oAnnee.IsCOD_SEMAINE_TYPE_ANNUELLENull Then
                Dim l_oAnnuelle As claAppGestionSemaine = f_Semaine(p_colSemaines, l_oAnnee.COD_SEMAINE_TYPE_ANNUELLE)
                If l_oAnnuelle IsNot Nothing AndAlso l_oAnnuelle.Est_Jour_Definit(l_intJour, l_strCode, l_blnJour) Then Return l_strCode
            End If
            Return claAppGestionJour.JOUR_NON_TRAVAILLE
        End Function

        ' Semaine type chargée en lecture seule, prise dans le cache ou ajoutée au cache
        Private Function f_Semaine(ByVal p_colSemaines As SortedList(Of String, claAppGestionSemaine), ByVal p_strCode As String) As claAppGestionSemaine
            If p_strCode.Trim.Length = 0 Then Return Nothing
            Dim l_oSemaine As claAppGestionSemaine = Nothing
            If p_colSemaines IsNot Nothing AndAlso p_colSemaines.TryGetValue(p_strCode, l_oSemaine) Then Return l_oSemaine
            l_oSemaine = New claAppGestionSemaine(_oBag, _oPlanning)
            l_oSemaine.Lecture_Seule = True
            l_oSemaine.Active_Evenement_Message = False
            If Not l_oSemaine.Charger(p_strCode) Then Return Nothing
            If p_colSemaines IsNot Nothing Then p_colSemaines.Add(p_strCode, l_oSemaine)
            Return l_oSemaine
        End Function

        Friend Shared Function f_Drapeau(ByVal p_oRow As DataRow, ByVal p_strColonne As String) As Boolean
            Return Not p_oRow.IsNull(p_strColonne) AndAlso CBool(p_oRow(p_strColonne))
        End Function

#End Region

    End Class

End Namespace
