Imports CalreVo.Kernel
Imports DirectPlanning.AppData

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Base des années et des semaines d'un calendrier : lignes du calendrier dans leur table ;
    ''' rien n'est écrit quand le calendrier est en lecture seule.
    ''' </summary>
    Public MustInherit Class claAppGestionCalendrierCurseur
        Inherits claAppGestionRoot

#Region "Variables"

        Protected _oCalendrier As claAppGestionCalendrier
        Protected _strCodeCalendrier As String

#End Region

#Region "Constructeur"

        Friend Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning, ByVal p_oCalendrier As claAppGestionCalendrier, ByVal p_strCodeCalendrier As String)
            MyBase.New(p_oBag, p_oPlanning)
            _oCalendrier = p_oCalendrier
            _strCodeCalendrier = p_strCodeCalendrier
        End Sub

#End Region

#Region "Méthodes"

        ''' <summary>Lignes du calendrier dans la table, triées par p_strTri.</summary>
        Protected Function f_Lignes_Calendrier(ByVal p_strTri As String) As DataRow()
            Return Table.Select("COD_CALENDRIER = " & SqlTools.PrepareString(_strCodeCalendrier), p_strTri, DataViewRowState.CurrentRows)
        End Function

        Public Overrides Function Enregistrer() As Boolean
            If _oCalendrier.Lecture_Seule Then Return False
            Return MyBase.Enregistrer()
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Années d'un calendrier (CALENDRIER_ANNEE) : l'année courante, choisie par
    ''' SetAnneeCourante ou créée par Ajouter, porte la semaine type annuelle. Supprimer une année
    ''' supprime aussi ses semaines.
    ''' </summary>
    Public Class claAppGestionCalendrierAnnee
        Inherits claAppGestionCalendrierCurseur

#Region "Constructeur"

        Friend Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning, ByVal p_oCalendrier As claAppGestionCalendrier, ByVal p_strCodeCalendrier As String)
            MyBase.New(p_oBag, p_oPlanning, p_oCalendrier, p_strCodeCalendrier)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsCalendrier.CALENDRIER_ANNEE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsCalendrier.CALENDRIER_ANNEERow
            Get
                Return CType(MyBase.Enregistrement, dsCalendrier.CALENDRIER_ANNEERow)
            End Get
        End Property

        ''' <summary>Années du calendrier, dans l'ordre.</summary>
        Public ReadOnly Property Enregistrements() As dsCalendrier.CALENDRIER_ANNEERow()
            Get
                Return CType(f_Lignes_Calendrier("ANNEE"), dsCalendrier.CALENDRIER_ANNEERow())
            End Get
        End Property

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Rend courante l'année p_intAnnee du calendrier ; False si elle n'existe pas (l'année
        ''' courante reste alors celle d'avant).
        ''' </summary>
        Public Function SetAnneeCourante(ByVal p_intAnnee As Integer) As Boolean
            If Enregistrement IsNot Nothing AndAlso Enregistrement.RowState <> DataRowState.Deleted AndAlso Enregistrement.ANNEE = p_intAnnee Then Return True
            Dim l_oAnnee As dsCalendrier.CALENDRIER_ANNEERow = _oPlanning.dsCalendrier.CALENDRIER_ANNEE.FindByCOD_CALENDRIERANNEE(_strCodeCalendrier, p_intAnnee)
            If l_oAnnee Is Nothing Then Return False
            f_Charger_Enregistrement(l_oAnnee)
            Return True
        End Function

        ''' <summary>
        ''' Nouvelle année : Ajouter(code du calendrier, année), sans semaine type annuelle.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            MyBase.f_Initialiser_Nouveau(p_oRow, p_tabParametres)
            p_oRow("COD_SEMAINE_TYPE_ANNUELLE") = String.Empty
        End Sub

        ''' <summary>
        ''' La semaine type annuelle doit exister (erreur 1).
        ''' </summary>
        Protected Overrides Function f_Controler(ByRef p_intErreur As Integer) As Boolean
            Dim l_strCode As String = If(Enregistrement.IsCOD_SEMAINE_TYPE_ANNUELLENull, String.Empty, Enregistrement.COD_SEMAINE_TYPE_ANNUELLE)
            If _oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(l_strCode) Is Nothing Then
                p_intErreur = 1
                f_Message("La semaine type annuelle de l'année " & Enregistrement.ANNEE & " n'existe pas : « " & l_strCode & " ».", MessageBoxIcon.Error)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Supprime l'année courante et les semaines du calendrier qui lui appartiennent.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse _oCalendrier.Lecture_Seule Then Return False
            If Not EstNouveau Then
                Dim l_intAnnee As Integer = Enregistrement.ANNEE
                For Each l_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow In _oPlanning.dsCalendrier.CALENDRIER_SEMAINE.Select( _
                        "COD_CALENDRIER = " & SqlTools.PrepareString(_strCodeCalendrier), String.Empty, DataViewRowState.CurrentRows)
                    If _oCalendrier.GetCalendarYear(l_oSemaine.DATE_DEBUT_SEMAINE) = l_intAnnee Then claAppGestionCalendrierSemaine.f_Supprimer_Semaine(_oPlanning.dsCalendrier, l_oSemaine)
                Next
                Enregistrement.Delete()
            End If
            Decharger()
            Return True
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Semaines d'un calendrier (CALENDRIER_SEMAINE) : la semaine courante, trouvée par Find ou
    ''' créée par Ajouter, peut porter une semaine hebdomadaire (une semaine type qui remplace la
    ''' semaine annuelle) et une semaine exceptionnelle (semaine type propre au calendrier et à la
    ''' semaine, code &lt;calendrier&gt;-aaaa-mm-jj-ST, dont les jours définis remplacent ceux des
    ''' autres : jours exceptionnels, horaires spécifiques, jours fériés JT_FERIE).
    ''' </summary>
    Public Class claAppGestionCalendrierSemaine
        Inherits claAppGestionCalendrierCurseur

#Region "Variables"

        ' Semaines du calendrier triées par date (recherche dichotomique)
        Private _oVueDates As DataView

#End Region

#Region "Constructeur"

        Friend Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning, ByVal p_oCalendrier As claAppGestionCalendrier, ByVal p_strCodeCalendrier As String)
            MyBase.New(p_oBag, p_oPlanning, p_oCalendrier, p_strCodeCalendrier)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsCalendrier.CALENDRIER_SEMAINE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsCalendrier.CALENDRIER_SEMAINERow
            Get
                Return CType(MyBase.Enregistrement, dsCalendrier.CALENDRIER_SEMAINERow)
            End Get
        End Property

        ''' <summary>Semaines du calendrier, dans l'ordre des dates.</summary>
        Public ReadOnly Property Enregistrements() As dsCalendrier.CALENDRIER_SEMAINERow()
            Get
                Return CType(f_Lignes_Calendrier("DATE_DEBUT_SEMAINE"), dsCalendrier.CALENDRIER_SEMAINERow())
            End Get
        End Property

        Public ReadOnly Property SemaineHebdomadaireActive() As Boolean
            Get
                Return Enregistrement IsNot Nothing AndAlso claAppGestionCalendrier.f_Drapeau(Enregistrement, "FLAG_SEMAINE_TYPE_HEBDO_ACTIVE")
            End Get
        End Property

        ''' <summary>
        ''' Code de la semaine hebdomadaire ; l'affecter l'active, un code vide la retire.
        ''' </summary>
        Public Property CodeSemaineHebdomadaire() As String
            Get
                If Enregistrement Is Nothing OrElse Enregistrement.IsCOD_SEMAINE_TYPE_HEBDONull Then Return String.Empty
                Return Enregistrement.COD_SEMAINE_TYPE_HEBDO
            End Get
            Set(ByVal value As String)
                Dim l_strCode As String = If(value, String.Empty).Trim
                Enregistrement.COD_SEMAINE_TYPE_HEBDO = l_strCode
                Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = (l_strCode.Length > 0)
            End Set
        End Property

        Public ReadOnly Property SemaineExceptionnelleActive() As Boolean
            Get
                Return Enregistrement IsNot Nothing AndAlso claAppGestionCalendrier.f_Drapeau(Enregistrement, "FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE")
            End Get
        End Property

        Public ReadOnly Property CodeSemaineExceptionnelle() As String
            Get
                If Enregistrement Is Nothing OrElse Enregistrement.IsCOD_SEMAINE_EXCEPTIONNELLENull Then Return String.Empty
                Return Enregistrement.COD_SEMAINE_EXCEPTIONNELLE
            End Get
        End Property

#End Region

#Region "Recherche et création"

        ''' <summary>
        ''' Rend courante la semaine de p_dte ; False (plus de semaine courante) si le calendrier
        ''' n'en a pas.
        ''' </summary>
        Public Function Find(ByVal p_dte As Date) As Boolean
            Dim l_dteSemaine As Date = DateTimeTools.GetFirstDayOfWeek(p_dte)
            If f_Est_Courante(l_dteSemaine) Then Return True
            Return f_Positionner(_oPlanning.dsCalendrier.CALENDRIER_SEMAINE.FindByCOD_CALENDRIERDATE_DEBUT_SEMAINE(_strCodeCalendrier, l_dteSemaine))
        End Function

        ''' <summary>
        ''' Comme Find, par recherche dichotomique dans les semaines du calendrier triées par date
        ''' (parcours de nombreuses semaines à la suite).
        ''' </summary>
        Public Function Find_Dich(ByVal p_dte As Date) As Boolean
            Dim l_dteSemaine As Date = DateTimeTools.GetFirstDayOfWeek(p_dte)
            If f_Est_Courante(l_dteSemaine) Then Return True
            If _oVueDates Is Nothing Then
                _oVueDates = New DataView(Table, "COD_CALENDRIER = " & SqlTools.PrepareString(_strCodeCalendrier), "DATE_DEBUT_SEMAINE", DataViewRowState.CurrentRows)
            End If
            Dim l_intIndex As Integer = _oVueDates.Find(l_dteSemaine)
            Return f_Positionner(If(l_intIndex < 0, Nothing, CType(_oVueDates(l_intIndex).Row, dsCalendrier.CALENDRIER_SEMAINERow)))
        End Function

        Private Function f_Est_Courante(ByVal p_dteSemaine As Date) As Boolean
            Return Enregistrement IsNot Nothing AndAlso Enregistrement.RowState <> DataRowState.Deleted AndAlso Enregistrement.DATE_DEBUT_SEMAINE = p_dteSemaine
        End Function

        Private Function f_Positionner(ByVal p_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow) As Boolean
            If p_oSemaine Is Nothing Then
                Decharger()
                Return False
            End If
            f_Charger_Enregistrement(p_oSemaine)
            Return True
        End Function

        ''' <summary>
        ''' Nouvelle semaine : Ajouter(code du calendrier, date), sans semaine hebdomadaire ni
        ''' exceptionnelle ; la semaine commence le lundi de la date.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            Dim l_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow = CType(p_oRow, dsCalendrier.CALENDRIER_SEMAINERow)
            l_oSemaine.COD_CALENDRIER = If(p_tabParametres.Length > 0, Convert.ToString(p_tabParametres(0)), _strCodeCalendrier)
            l_oSemaine.DATE_DEBUT_SEMAINE = DateTimeTools.GetFirstDayOfWeek(If(p_tabParametres.Length > 1, CDate(p_tabParametres(1)), Today))
            l_oSemaine.COD_SEMAINE_TYPE_HEBDO = String.Empty
            l_oSemaine.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = False
            l_oSemaine.COD_SEMAINE_EXCEPTIONNELLE = String.Empty
            l_oSemaine.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = False
        End Sub

#End Region

#Region "Semaine exceptionnelle"

        ''' <summary>
        ''' Donne à la semaine courante sa semaine exceptionnelle (sans jour défini) ; une semaine
        ''' exceptionnelle de même code restée sans semaine est reprise, vidée.
        ''' </summary>
        Public Function Ajoute_Semaine_Exceptionnelle() As Boolean
            If Enregistrement Is Nothing OrElse _oCalendrier.Lecture_Seule Then Return False
            Dim l_oGestion As New claAppGestionSemaine(_oBag, _oPlanning)
            Dim l_strCode As String = l_oGestion.GetCodeSemaine(eSemaineType.Exceptionnelle, _strCodeCalendrier, Enregistrement.DATE_DEBUT_SEMAINE)
            Dim l_oExceptionnelle As dsCalendrier.SEMAINE_TYPERow = _oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(l_strCode)
            If l_oExceptionnelle Is Nothing Then
                l_oGestion.Active_Evenement_Message = False
                If Not (l_oGestion.Ajouter(l_strCode, eSemaineType.Exceptionnelle) AndAlso l_oGestion.Valider() AndAlso l_oGestion.Enregistrer()) Then
                    f_Message(l_oGestion.Dernier_Message, MessageBoxIcon.Error)
                    Return False
                End If
            Else
                For l_intJour As Integer = 1 To 7
                    claAppGestionSemaine.f_Definir(l_oExceptionnelle, l_intJour, True, String.Empty)
                Next
            End If
            Enregistrement.COD_SEMAINE_EXCEPTIONNELLE = l_strCode
            Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = True
            Return True
        End Function

        ''' <summary>
        ''' Retire la semaine exceptionnelle de la semaine courante ; la semaine type
        ''' exceptionnelle, que plus rien n'utilise, est supprimée.
        ''' </summary>
        Public Sub Supprimer_Exceptionnelle()
            If Enregistrement Is Nothing OrElse _oCalendrier.Lecture_Seule Then Exit Sub
            Dim l_strCode As String = CodeSemaineExceptionnelle
            Enregistrement.COD_SEMAINE_EXCEPTIONNELLE = String.Empty
            Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = False
            f_Supprimer_Exceptionnelle_Inutilisee(_oPlanning.dsCalendrier, l_strCode)
        End Sub

        ''' <summary>
        ''' Jour n° p_intJour (lundi = 1) de la semaine exceptionnelle : jour type (p_blnJour) ou
        ''' horaire spécifique ; un code vide retire le jour. La semaine exceptionnelle est créée
        ''' au besoin ; un jour exceptionnel remplacé que rien n'utilise plus est supprimé.
        ''' </summary>
        Public Sub Definit_Jour(ByVal p_intJour As Integer, ByVal p_blnJour As Boolean, ByVal p_strCodeJour As String)
            If Enregistrement Is Nothing OrElse _oCalendrier.Lecture_Seule Then Exit Sub
            Dim l_strCode As String = If(p_strCodeJour, String.Empty).Trim
            Dim l_oExceptionnelle As dsCalendrier.SEMAINE_TYPERow = f_Semaine(False)
            If l_oExceptionnelle Is Nothing Then
                If l_strCode.Length = 0 OrElse Not Ajoute_Semaine_Exceptionnelle() Then Exit Sub
                l_oExceptionnelle = f_Semaine(False)
            End If
            Dim l_strAncien As String = String.Empty
            claAppGestionSemaine.f_Est_Definit(l_oExceptionnelle, p_intJour, l_strAncien, False)
            claAppGestionSemaine.f_Definir(l_oExceptionnelle, p_intJour, p_blnJour, l_strCode)
            If l_strAncien <> l_strCode Then claAppGestionSemaine.f_Supprimer_Jours_Orphelins(_oPlanning.dsCalendrier, New String() {l_strAncien})
        End Sub

        ''' <summary>
        ''' Vrai si le jour n° p_intJour est défini dans la semaine exceptionnelle (dans la semaine
        ''' hebdomadaire avec p_blnHebdo) ; p_strCodeJour reçoit son code, p_blnJour vrai pour un
        ''' jour type, faux pour un horaire spécifique.
        ''' </summary>
        Public Function Est_Jour_Definit(ByVal p_intJour As Integer, ByRef p_strCodeJour As String, ByRef p_blnJour As Boolean, Optional ByVal p_blnHebdo As Boolean = False) As Boolean
            Return claAppGestionSemaine.f_Est_Definit(f_Semaine(p_blnHebdo), p_intJour, p_strCodeJour, p_blnJour)
        End Function

        ''' <summary>Vrai sans semaine exceptionnelle ou si elle ne définit aucun jour.</summary>
        Public Function Exceptionnelle_Est_Vide() As Boolean
            Dim l_oExceptionnelle As dsCalendrier.SEMAINE_TYPERow = f_Semaine(False)
            For l_intJour As Integer = 1 To 7
                If claAppGestionSemaine.f_Est_Definit(l_oExceptionnelle, l_intJour, String.Empty, False) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Vrai si la semaine n'apporte rien : ni semaine hebdomadaire, ni jour exceptionnel.
        ''' </summary>
        Public Function Est_Vide() As Boolean
            Return Not SemaineHebdomadaireActive AndAlso Exceptionnelle_Est_Vide()
        End Function

        ''' <summary>
        ''' Vrai si la semaine hebdomadaire ou la semaine exceptionnelle a le jour type p_strCodeJour.
        ''' </summary>
        Public Function ContientJour(ByVal p_strCodeJour As String) As Boolean
            For Each l_blnHebdo As Boolean In New Boolean() {True, False}
                Dim l_oSemaine As dsCalendrier.SEMAINE_TYPERow = f_Semaine(l_blnHebdo)
                Dim l_strCode As String = String.Empty
                For l_intJour As Integer = 1 To 7
                    If claAppGestionSemaine.f_Est_Definit(l_oSemaine, l_intJour, l_strCode, False) AndAlso l_strCode = p_strCodeJour Then Return True
                Next
            Next
            Return False
        End Function

        ''' <summary>
        ''' Vrai si la semaine exceptionnelle ne définit que des jours fériés (au moins un).
        ''' </summary>
        Public Function OnlyHollyday() As Boolean
            Dim l_oExceptionnelle As dsCalendrier.SEMAINE_TYPERow = f_Semaine(False)
            Dim l_blnFerie As Boolean = False
            Dim l_strCode As String = String.Empty
            For l_intJour As Integer = 1 To 7
                If Not claAppGestionSemaine.f_Est_Definit(l_oExceptionnelle, l_intJour, l_strCode, False) Then Continue For
                If l_strCode <> claAppGestionJour.JOUR_FERIE Then Return False
                l_blnFerie = True
            Next
            Return l_blnFerie
        End Function

        ' Semaine type hebdomadaire ou exceptionnelle active de la semaine courante
        Private Function f_Semaine(ByVal p_blnHebdo As Boolean) As dsCalendrier.SEMAINE_TYPERow
            Dim l_strCode As String
            If p_blnHebdo Then
                If Not SemaineHebdomadaireActive Then Return Nothing
                l_strCode = CodeSemaineHebdomadaire
            Else
                If Not SemaineExceptionnelleActive Then Return Nothing
                l_strCode = CodeSemaineExceptionnelle
            End If
            If l_strCode.Length = 0 Then Return Nothing
            Return _oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(l_strCode)
        End Function

#End Region

#Region "Validation, enregistrement, suppression"

        ''' <summary>
        ''' Les semaines types hebdomadaire (erreur 1) et exceptionnelle (erreur 2) actives
        ''' doivent exister.
        ''' </summary>
        Protected Overrides Function f_Controler(ByRef p_intErreur As Integer) As Boolean
            If SemaineHebdomadaireActive AndAlso _oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(CodeSemaineHebdomadaire) Is Nothing Then
                p_intErreur = 1
                f_Message("La semaine type « " & CodeSemaineHebdomadaire & " » n'existe pas.", MessageBoxIcon.Error)
                Return False
            End If
            If SemaineExceptionnelleActive AndAlso f_Semaine(False) Is Nothing Then
                p_intErreur = 2
                f_Message("La semaine exceptionnelle « " & CodeSemaineExceptionnelle & " » n'existe pas.", MessageBoxIcon.Error)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Supprime la semaine courante du calendrier, avec sa semaine exceptionnelle.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse _oCalendrier.Lecture_Seule Then Return False
            If EstNouveau Then
                Dim l_strCode As String = CodeSemaineExceptionnelle
                Decharger()
                f_Supprimer_Exceptionnelle_Inutilisee(_oPlanning.dsCalendrier, l_strCode)
            Else
                Dim l_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow = Enregistrement
                Decharger()
                f_Supprimer_Semaine(_oPlanning.dsCalendrier, l_oSemaine)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Supprime une semaine de calendrier et sa semaine exceptionnelle si rien d'autre ne
        ''' l'utilise.
        ''' </summary>
        Friend Shared Sub f_Supprimer_Semaine(ByVal p_dsCalendrier As dsCalendrier, ByVal p_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow)
            Dim l_strCode As String = If(p_oSemaine.IsCOD_SEMAINE_EXCEPTIONNELLENull, String.Empty, p_oSemaine.COD_SEMAINE_EXCEPTIONNELLE)
            p_oSemaine.Delete()
            f_Supprimer_Exceptionnelle_Inutilisee(p_dsCalendrier, l_strCode)
        End Sub

        Private Shared Sub f_Supprimer_Exceptionnelle_Inutilisee(ByVal p_dsCalendrier As dsCalendrier, ByVal p_strCode As String)
            If p_strCode.Length = 0 Then Exit Sub
            Dim l_oSemaineType As dsCalendrier.SEMAINE_TYPERow = p_dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(p_strCode)
            If l_oSemaineType Is Nothing OrElse l_oSemaineType.IsCATEGORIE_SEMAINE_TYPENull OrElse l_oSemaineType.CATEGORIE_SEMAINE_TYPE <> eSemaineType.Exceptionnelle Then Exit Sub
            If p_dsCalendrier.CALENDRIER_SEMAINE.Select("COD_SEMAINE_EXCEPTIONNELLE = " & SqlTools.PrepareString(p_strCode), String.Empty, DataViewRowState.CurrentRows).Length > 0 Then Exit Sub
            claAppGestionSemaine.f_Supprimer_Semaine_Type(p_dsCalendrier, p_strCode)
        End Sub

#End Region

#Region "Copie"

        ''' <summary>
        ''' Copie la semaine p_oSource (d'un calendrier quelconque, dont l'année a pour semaine
        ''' annuelle p_strAnnuelleSource) sur la semaine de p_dteDestination de ce calendrier (dont
        ''' l'année a pour semaine annuelle p_strAnnuelleDest), selon les options.
        ''' Une source Nothing est une semaine sans enregistrement, qui suit sa
        ''' semaine annuelle. Avec l'option semaine hebdomadaire, la destination prend la semaine
        ''' hebdomadaire de la source ou, à défaut, sa semaine annuelle si elle diffère de la sienne ;
        ''' avec les options jours exceptionnels et jours fériés, elle prend les jours de la semaine
        ''' exceptionnelle de la source et perd les siens. Une semaine devenue vide est supprimée.
        ''' </summary>
        Public Function Copie(ByVal p_oSource As dsCalendrier.CALENDRIER_SEMAINERow, ByVal p_dteDestination As Date, ByVal p_Options As sOptionsCopie, _
                              ByVal p_strAnnuelleSource As String, ByVal p_strAnnuelleDest As String) As Boolean
            If _oCalendrier.Lecture_Seule Then Return False
            Dim l_dteDestination As Date = DateTimeTools.GetFirstDayOfWeek(p_dteDestination)
            If p_oSource IsNot Nothing AndAlso p_oSource.RowState <> DataRowState.Deleted AndAlso p_oSource.RowState <> DataRowState.Detached _
               AndAlso p_oSource.COD_CALENDRIER = _strCodeCalendrier AndAlso p_oSource.DATE_DEBUT_SEMAINE = l_dteDestination Then Return True

            ' Valeurs de la source, lues avant de changer de semaine courante
            Dim l_strHebdo As String = String.Empty
            Dim l_tabCodes(7) As String
            Dim l_tabJours(7) As Boolean
            If p_oSource IsNot Nothing AndAlso p_oSource.RowState <> DataRowState.Deleted Then
                If claAppGestionCalendrier.f_Drapeau(p_oSource, "FLAG_SEMAINE_TYPE_HEBDO_ACTIVE") AndAlso Not p_oSource.IsCOD_SEMAINE_TYPE_HEBDONull Then l_strHebdo = p_oSource.COD_SEMAINE_TYPE_HEBDO
                If claAppGestionCalendrier.f_Drapeau(p_oSource, "FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE") AndAlso Not p_oSource.IsCOD_SEMAINE_EXCEPTIONNELLENull Then
                    Dim l_oExceptionnelle As dsCalendrier.SEMAINE_TYPERow = _oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(p_oSource.COD_SEMAINE_EXCEPTIONNELLE)
                    For l_intJour As Integer = 1 To 7
                        claAppGestionSemaine.f_Est_Definit(l_oExceptionnelle, l_intJour, l_tabCodes(l_intJour), l_tabJours(l_intJour))
                    Next
                End If
            End If
            If l_strHebdo.Length = 0 AndAlso p_strAnnuelleSource <> p_strAnnuelleDest Then l_strHebdo = p_strAnnuelleSource

            If Not Find(l_dteDestination) Then
                If Not Ajouter(_strCodeCalendrier, l_dteDestination) Then Return False
            End If
            If p_Options.blnSemaineHebdo Then CodeSemaineHebdomadaire = l_strHebdo
            For l_intJour As Integer = 1 To 7
                Dim l_strCodeSource As String = If(l_tabCodes(l_intJour), String.Empty)
                Dim l_strCodeDest As String = String.Empty
                Dim l_blnJourDest As Boolean
                Est_Jour_Definit(l_intJour, l_strCodeDest, l_blnJourDest)
                If l_strCodeSource.Length > 0 AndAlso f_Option_Jour(p_Options, l_strCodeSource) Then
                    If l_strCodeSource <> l_strCodeDest OrElse l_tabJours(l_intJour) <> l_blnJourDest Then Definit_Jour(l_intJour, l_tabJours(l_intJour), l_strCodeSource)
                ElseIf l_strCodeDest.Length > 0 AndAlso f_Option_Jour(p_Options, l_strCodeDest) Then
                    Definit_Jour(l_intJour, l_blnJourDest, String.Empty)
                End If
            Next
            If SemaineExceptionnelleActive AndAlso Exceptionnelle_Est_Vide() Then Supprimer_Exceptionnelle()
            If Est_Vide() Then Return Supprimer()
            If Not Valider() Then
                Annuler()
                Return False
            End If
            Return Enregistrer()
        End Function

        ' L'option qui couvre un jour de la semaine exceptionnelle : fériés ou autres jours
        Private Shared Function f_Option_Jour(ByVal p_Options As sOptionsCopie, ByVal p_strCodeJour As String) As Boolean
            If p_strCodeJour = claAppGestionJour.JOUR_FERIE Then Return p_Options.blnJoursFeries
            Return p_Options.blnJoursExceptionnels
        End Function

#End Region

    End Class

End Namespace
