Imports System.Text.RegularExpressions
Imports CalreVo.Kernel

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'une semaine type (SEMAINE_TYPE) et de ses sept jours : chaque jour porte un jour
    ''' type (FLAG_Jn_JOUR_TYPE_ACTIF) ou un horaire spécifique (FLAG_Jn_HORAIRE_EXCEPTIONNEL_ACTIF),
    ''' ou n'est pas travaillé (code vide). Les semaines types standard (catégorie 1) forment la
    ''' liste des semaines types ; les semaines exceptionnelles d'un calendrier (catégorie 2) ont
    ''' pour code &lt;calendrier&gt;-aaaa-mm-jj-ST. Une semaine type utilisée par un calendrier ne
    ''' peut pas être supprimée.
    ''' </summary>
    Public Class claAppGestionSemaine
        Inherits claAppGestionRoot

#Region "Constantes"

        ' Code d'une semaine datée : <calendrier>-aaaa-mm-jj-ST (exceptionnelle) ou -SH (hebdomadaire)
        Friend Shared ReadOnly _oRegexSemaineDate As New Regex("^(.*)-(\d{4})-(\d{2})-(\d{2})-S[TH]$")

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsCalendrier.SEMAINE_TYPE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsCalendrier.SEMAINE_TYPERow
            Get
                Return CType(MyBase.Enregistrement, dsCalendrier.SEMAINE_TYPERow)
            End Get
        End Property

        ''' <summary>Code de la semaine type chargée ; chaîne vide sans semaine chargée.</summary>
        Public ReadOnly Property Code_Semaine_Type() As String
            Get
                If Enregistrement Is Nothing Then Return String.Empty
                Return Enregistrement.COD_SEMAINE_TYPE
            End Get
        End Property

#End Region

#Region "Création"

        ''' <summary>
        ''' Nouvelle semaine type : Ajouter(code, eSemaineType). Sans code, un code ST_n libre ;
        ''' sans type, une semaine standard. Les sept jours ne sont pas travaillés.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            Dim l_oSemaine As dsCalendrier.SEMAINE_TYPERow = CType(p_oRow, dsCalendrier.SEMAINE_TYPERow)
            Dim l_blnCopie As Boolean = Not l_oSemaine.IsNull("COD_SEMAINE_TYPE")
            Dim l_strCode As String = If(p_tabParametres.Length > 0, Convert.ToString(p_tabParametres(0)), String.Empty)

            If p_tabParametres.Length > 1 AndAlso p_tabParametres(1) IsNot Nothing AndAlso CInt(p_tabParametres(1)) <> 0 Then
                l_oSemaine.CATEGORIE_SEMAINE_TYPE = CInt(p_tabParametres(1))
            ElseIf Not l_blnCopie OrElse l_oSemaine.IsCATEGORIE_SEMAINE_TYPENull Then
                l_oSemaine.CATEGORIE_SEMAINE_TYPE = eSemaineType.Hebdo
            End If
            If l_strCode.Trim.Length = 0 Then
                Dim l_intNumero As Integer = 1
                While Table.Rows.Find("ST_" & l_intNumero) IsNot Nothing
                    l_intNumero += 1
                End While
                l_strCode = "ST_" & l_intNumero
            End If
            l_oSemaine.COD_SEMAINE_TYPE = l_strCode
            Dim l_oMax As Object = Table.Compute("MAX(ORDRE)", "CATEGORIE_SEMAINE_TYPE = " & l_oSemaine.CATEGORIE_SEMAINE_TYPE)
            l_oSemaine.ORDRE = If(IsDBNull(l_oMax), 1, CInt(l_oMax) + 1)
            If l_blnCopie Then Exit Sub

            Dim l_oMatch As Match = _oRegexSemaineDate.Match(l_strCode)
            If l_oMatch.Success Then
                l_oSemaine.LIB_SEMAINE_TYPE = "Semaine du " & l_oMatch.Groups(4).Value & "/" & l_oMatch.Groups(3).Value & "/" & l_oMatch.Groups(2).Value & " (" & l_oMatch.Groups(1).Value & ")"
            Else
                l_oSemaine.LIB_SEMAINE_TYPE = String.Empty
            End If
            l_oSemaine.COULEUR = Get_Couleur_Suivante().ToArgb
            For l_intJour As Integer = 1 To 7
                f_Definir(l_oSemaine, l_intJour, True, String.Empty)
            Next
        End Sub

        ''' <summary>
        ''' Code d'une semaine de calendrier : &lt;calendrier&gt;-aaaa-mm-jj (lundi de la semaine
        ''' de p_dteDate) suivi de -ST pour la semaine exceptionnelle, -SH pour l'hebdomadaire.
        ''' </summary>
        Public Function GetCodeSemaine(ByVal p_eType As eSemaineType, ByVal p_strCodeCalendrier As String, ByVal p_dteDate As Date) As String
            Return p_strCodeCalendrier & "-" & DateTimeTools.GetFirstDayOfWeek(p_dteDate).ToString("yyyy-MM-dd") & If(p_eType = eSemaineType.Exceptionnelle, "-ST", "-SH")
        End Function

#End Region

#Region "Jours de la semaine"

        ''' <summary>
        ''' Jour n° p_intJour (lundi = 1) : jour type (p_blnJour) ou horaire spécifique ; un code
        ''' vide le rend non travaillé.
        ''' </summary>
        Public Sub Definit_Jour(ByVal p_intJour As Integer, ByVal p_blnJour As Boolean, ByVal p_strCodeJour As String)
            f_Definir(Enregistrement, p_intJour, p_blnJour, p_strCodeJour)
        End Sub

        ''' <summary>
        ''' Vrai si le jour n° p_intJour a un jour type ; p_strCodeJour reçoit son code et
        ''' p_blnJour vrai pour un jour type, faux pour un horaire spécifique.
        ''' </summary>
        Public Function Est_Jour_Definit(ByVal p_intJour As Integer, ByRef p_strCodeJour As String, ByRef p_blnJour As Boolean) As Boolean
            Return f_Est_Definit(Enregistrement, p_intJour, p_strCodeJour, p_blnJour)
        End Function

        ''' <summary>
        ''' Libellé du jour type du jour n° p_intJour ; chaîne vide s'il n'en a pas.
        ''' </summary>
        Public Function getLibelleJourType(ByVal p_intJour As Integer) As String
            Dim l_strCode As String = String.Empty
            If Enregistrement Is Nothing OrElse Not f_Est_Definit(Enregistrement, p_intJour, l_strCode, False) Then Return String.Empty
            Dim l_oJour As dsCalendrier.JOUR_TYPERow = _oPlanning.dsCalendrier.JOUR_TYPE.FindByCOD_JOUR_TYPE(l_strCode)
            If l_oJour Is Nothing OrElse l_oJour.IsLIB_JOUR_TYPENull Then Return String.Empty
            Return l_oJour.LIB_JOUR_TYPE
        End Function

        Friend Shared Sub f_Definir(ByVal p_oSemaine As dsCalendrier.SEMAINE_TYPERow, ByVal p_intJour As Integer, ByVal p_blnJour As Boolean, ByVal p_strCodeJour As String)
            Dim l_strCode As String = If(p_strCodeJour, String.Empty).Trim
            p_oSemaine("J" & p_intJour & "_COD_JOUR_TYPE") = l_strCode
            p_oSemaine("FLAG_J" & p_intJour & "_JOUR_TYPE_ACTIF") = (l_strCode.Length > 0 AndAlso p_blnJour)
            p_oSemaine("FLAG_J" & p_intJour & "_HORAIRE_EXCEPTIONNEL_ACTIF") = (l_strCode.Length > 0 AndAlso Not p_blnJour)
        End Sub

        Friend Shared Function f_Est_Definit(ByVal p_oSemaine As dsCalendrier.SEMAINE_TYPERow, ByVal p_intJour As Integer, ByRef p_strCodeJour As String, ByRef p_blnJour As Boolean) As Boolean
            p_strCodeJour = String.Empty
            p_blnJour = False
            If p_oSemaine Is Nothing OrElse p_intJour < 1 OrElse p_intJour > 7 Then Return False
            If p_oSemaine.IsNull("J" & p_intJour & "_COD_JOUR_TYPE") Then Return False
            p_strCodeJour = CStr(p_oSemaine("J" & p_intJour & "_COD_JOUR_TYPE"))
            If p_strCodeJour.Length = 0 Then Return False
            p_blnJour = Not p_oSemaine.IsNull("FLAG_J" & p_intJour & "_JOUR_TYPE_ACTIF") AndAlso CBool(p_oSemaine("FLAG_J" & p_intJour & "_JOUR_TYPE_ACTIF"))
            Return True
        End Function

#End Region

#Region "Validation, enregistrement, suppression"

        ''' <summary>
        ''' Une semaine type standard a un libellé (erreur 2), unique parmi les semaines types
        ''' standard (erreur 1).
        ''' </summary>
        Protected Overrides Function f_Controler(ByRef p_intErreur As Integer) As Boolean
            If Enregistrement.CATEGORIE_SEMAINE_TYPE <> eSemaineType.Hebdo Then Return True
            Dim l_strLibelle As String = If(Enregistrement.IsLIB_SEMAINE_TYPENull, String.Empty, Enregistrement.LIB_SEMAINE_TYPE.Trim)
            If l_strLibelle.Length = 0 Then
                p_intErreur = 2
                f_Message("La désignation de la semaine type doit être saisie.", MessageBoxIcon.Error)
                Return False
            End If
            For Each l_oAutre As dsCalendrier.SEMAINE_TYPERow In Table.Select("CATEGORIE_SEMAINE_TYPE = " & CInt(eSemaineType.Hebdo), String.Empty, DataViewRowState.CurrentRows)
                If l_oAutre Is Enregistrement OrElse l_oAutre.COD_SEMAINE_TYPE = Enregistrement.COD_SEMAINE_TYPE Then Continue For
                If Not l_oAutre.IsLIB_SEMAINE_TYPENull AndAlso String.Equals(l_oAutre.LIB_SEMAINE_TYPE.Trim, l_strLibelle, StringComparison.CurrentCultureIgnoreCase) Then
                    p_intErreur = 1
                    f_Message("Une semaine type nommée « " & l_strLibelle & " » existe déjà.", MessageBoxIcon.Error)
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Enregistre la semaine ; les horaires spécifiques qu'elle ne porte plus et que rien
        ''' n'utilise sont supprimés.
        ''' </summary>
        Public Overrides Function Enregistrer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            Dim l_colAnciens As New List(Of String)
            If Not EstNouveau AndAlso Enregistrement.HasVersion(DataRowVersion.Original) Then
                For l_intJour As Integer = 1 To 7
                    Dim l_oAncien As Object = Enregistrement("J" & l_intJour & "_COD_JOUR_TYPE", DataRowVersion.Original)
                    If Not IsDBNull(l_oAncien) Then l_colAnciens.Add(CStr(l_oAncien))
                Next
            End If
            If Not MyBase.Enregistrer() Then Return False
            f_Supprimer_Jours_Orphelins(_oPlanning.dsCalendrier, l_colAnciens)
            Return True
        End Function

        ''' <summary>
        ''' Supprime la semaine type chargée après confirmation ; refusé si un calendrier l'utilise
        ''' (le message dit lesquels). Ses horaires spécifiques devenus inutilisés partent avec
        ''' elle.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            If EstNouveau Then
                Decharger()
                Return True
            End If
            Dim l_strCode As String = Enregistrement.COD_SEMAINE_TYPE
            Dim l_strDesignation As String = Designation_Semaine(Enregistrement)
            Dim l_colEmplois As New List(Of String)
            For Each l_oAnnee As dsCalendrier.CALENDRIER_ANNEERow In getListeCalendrierAnneeEmploi()
                l_colEmplois.Add("le calendrier " & l_oAnnee.COD_CALENDRIER & " (année " & l_oAnnee.ANNEE & ")")
            Next
            For Each l_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow In _oPlanning.dsCalendrier.CALENDRIER_SEMAINE.Select( _
                    "COD_SEMAINE_TYPE_HEBDO = " & SqlTools.PrepareString(l_strCode) & " OR COD_SEMAINE_EXCEPTIONNELLE = " & SqlTools.PrepareString(l_strCode), _
                    "COD_CALENDRIER, DATE_DEBUT_SEMAINE", DataViewRowState.CurrentRows)
                l_colEmplois.Add("le calendrier " & l_oSemaine.COD_CALENDRIER & " (semaine du " & l_oSemaine.DATE_DEBUT_SEMAINE.ToString("dd/MM/yyyy") & ")")
            Next
            If l_colEmplois.Count > 0 Then
                f_Message(l_strDesignation & " ne peut pas être supprimée : elle est utilisée par " & String.Join(", ", l_colEmplois.ToArray) & ".", MessageBoxIcon.Exclamation)
                Return False
            End If
            If f_Message("Voulez-vous supprimer " & l_strDesignation & " ?", MessageBoxIcon.Question, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button2) = DialogResult.No Then Return False
            f_Supprimer_Semaine_Type(_oPlanning.dsCalendrier, l_strCode)
            Decharger()
            Return True
        End Function

        ''' <summary>
        ''' Supprime une semaine type et ceux de ses horaires spécifiques que rien d'autre
        ''' n'utilise.
        ''' </summary>
        Friend Shared Sub f_Supprimer_Semaine_Type(ByVal p_dsCalendrier As dsCalendrier, ByVal p_strCode As String)
            Dim l_oSemaine As dsCalendrier.SEMAINE_TYPERow = p_dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(p_strCode)
            If l_oSemaine Is Nothing Then Exit Sub
            Dim l_colJours As New List(Of String)
            For l_intJour As Integer = 1 To 7
                If Not l_oSemaine.IsNull("J" & l_intJour & "_COD_JOUR_TYPE") Then l_colJours.Add(CStr(l_oSemaine("J" & l_intJour & "_COD_JOUR_TYPE")))
            Next
            l_oSemaine.Delete()
            f_Supprimer_Jours_Orphelins(p_dsCalendrier, l_colJours)
        End Sub

        ''' <summary>
        ''' Supprime ceux des jours types p_colCodes qui ne sont pas des jours types standard et
        ''' qu'aucune semaine n'utilise plus (horaires spécifiques et exceptionnels).
        ''' </summary>
        Friend Shared Sub f_Supprimer_Jours_Orphelins(ByVal p_dsCalendrier As dsCalendrier, ByVal p_colCodes As IEnumerable(Of String))
            For Each l_strCode As String In p_colCodes.Distinct
                If l_strCode.Length = 0 Then Continue For
                Dim l_oJour As dsCalendrier.JOUR_TYPERow = p_dsCalendrier.JOUR_TYPE.FindByCOD_JOUR_TYPE(l_strCode)
                If l_oJour Is Nothing OrElse l_oJour.IsCATEGORIE_JOUR_TYPENull OrElse l_oJour.CATEGORIE_JOUR_TYPE = eJourType.Standard Then Continue For
                Dim l_blnUtilise As Boolean = False
                For l_intJour As Integer = 1 To 7
                    If p_dsCalendrier.SEMAINE_TYPE.Select("J" & l_intJour & "_COD_JOUR_TYPE = " & SqlTools.PrepareString(l_strCode), String.Empty, DataViewRowState.CurrentRows).Length > 0 Then
                        l_blnUtilise = True
                        Exit For
                    End If
                Next
                If Not l_blnUtilise Then claAppGestionJour.f_Supprimer_Jour_Type(p_dsCalendrier, l_strCode)
            Next
        End Sub

#End Region

#Region "Emplois"

        ''' <summary>
        ''' Années de calendrier dont la semaine type annuelle est la semaine chargée.
        ''' </summary>
        Public Function getListeCalendrierAnneeEmploi() As DataRow()
            If Enregistrement Is Nothing Then Return New DataRow() {}
            Return _oPlanning.dsCalendrier.CALENDRIER_ANNEE.Select("COD_SEMAINE_TYPE_ANNUELLE = " & SqlTools.PrepareString(Enregistrement.COD_SEMAINE_TYPE), _
                                                                   "COD_CALENDRIER, ANNEE", DataViewRowState.CurrentRows)
        End Function

        ''' <summary>
        ''' Semaines de calendrier dont la semaine hebdomadaire active est la semaine chargée.
        ''' </summary>
        Public Function getListeCalendrierEmploi() As DataRow()
            If Enregistrement Is Nothing Then Return New DataRow() {}
            Return _oPlanning.dsCalendrier.CALENDRIER_SEMAINE.Select("COD_SEMAINE_TYPE_HEBDO = " & SqlTools.PrepareString(Enregistrement.COD_SEMAINE_TYPE) & _
                                                                     " AND FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True", "COD_CALENDRIER, DATE_DEBUT_SEMAINE", DataViewRowState.CurrentRows)
        End Function

        ''' <summary>
        ''' Désignation d'une semaine dans les messages : la semaine type et son libellé, ou la
        ''' semaine de calendrier et sa date.
        ''' </summary>
        Friend Shared Function Designation_Semaine(ByVal p_oSemaine As dsCalendrier.SEMAINE_TYPERow) As String
            Dim l_oMatch As Match = _oRegexSemaineDate.Match(p_oSemaine.COD_SEMAINE_TYPE)
            If l_oMatch.Success Then
                Return "la semaine du " & l_oMatch.Groups(4).Value & "/" & l_oMatch.Groups(3).Value & "/" & l_oMatch.Groups(2).Value & " du calendrier " & l_oMatch.Groups(1).Value
            End If
            Return "la semaine type « " & If(p_oSemaine.IsLIB_SEMAINE_TYPENull, p_oSemaine.COD_SEMAINE_TYPE, p_oSemaine.LIB_SEMAINE_TYPE) & " »"
        End Function

        ''' <summary>
        ''' Les couleurs de la liste sont celles des semaines types standard.
        ''' </summary>
        Protected Overrides Function f_Filtre_Couleur() As String
            Return "CATEGORIE_SEMAINE_TYPE = " & CInt(eSemaineType.Hebdo)
        End Function

#End Region

    End Class

End Namespace
