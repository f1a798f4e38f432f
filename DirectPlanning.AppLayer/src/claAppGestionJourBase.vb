Imports CalreVo.Kernel

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Base commune des jours types (JOUR_TYPE, et l'ancienne table JOUR_TYPE_OLD) : code construit
    ''' à la création, catégorie, libellé obligatoire et unique parmi les jours types standard,
    ''' suppression refusée pour un jour système ou utilisé par une semaine.
    ''' </summary>
    Public MustInherit Class claAppGestionJourBase
        Inherits claAppGestionRoot

#Region "Constructeur"

        Protected Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Création"

        ''' <summary>
        ''' Nouveau jour type : (code, code de la semaine, option, catégorie). Un code vide est
        ''' construit à partir de la semaine : pour une semaine de calendrier, date du jour
        ''' (option : la date, ou le numéro du jour 1 à 7 dans la semaine) ; pour une semaine type,
        ''' numéro du jour ; sans semaine, code JT_n libre. Une copie (Dupliquer) garde son contenu
        ''' sous un nouveau code.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            Dim l_blnCopie As Boolean = Not p_oRow.IsNull("COD_JOUR_TYPE")
            Dim l_strCode As String = If(p_tabParametres.Length > 0, Convert.ToString(p_tabParametres(0)), String.Empty)
            Dim l_strSemaine As String = If(p_tabParametres.Length > 1, Convert.ToString(p_tabParametres(1)), String.Empty)
            Dim l_oOption As Object = If(p_tabParametres.Length > 2, p_tabParametres(2), Nothing)

            If p_tabParametres.Length > 3 AndAlso p_tabParametres(3) IsNot Nothing AndAlso CInt(p_tabParametres(3)) <> 0 Then
                p_oRow("CATEGORIE_JOUR_TYPE") = CInt(p_tabParametres(3))
            ElseIf Not l_blnCopie OrElse p_oRow.IsNull("CATEGORIE_JOUR_TYPE") Then
                p_oRow("CATEGORIE_JOUR_TYPE") = eJourType.Standard
            End If
            If l_strCode.Trim.Length = 0 Then l_strCode = claAppGestionJour.f_Nouveau_Code(Table, l_strSemaine, l_oOption)
            p_oRow("COD_JOUR_TYPE") = l_strCode
            p_oRow("FLAG_SUPPRIMABLE") = True
            If Not l_blnCopie Then p_oRow("LIB_JOUR_TYPE") = String.Empty
            f_Initialiser_Jour(p_oRow, l_blnCopie)
        End Sub

        ''' <summary>
        ''' Valeurs propres à la table d'un nouveau jour (p_blnCopie : copie d'un jour existant).
        ''' </summary>
        Protected MustOverride Sub f_Initialiser_Jour(ByVal p_oRow As DataRow, ByVal p_blnCopie As Boolean)

#End Region

#Region "Validation et suppression"

        ''' <summary>
        ''' Le libellé est obligatoire (erreur 2) et unique parmi les jours types standard
        ''' (erreur 1).
        ''' </summary>
        Protected Overrides Function f_Controler(ByRef p_intErreur As Integer) As Boolean
            Dim l_strLibelle As String = f_Libelle()
            If l_strLibelle.Length = 0 Then
                p_intErreur = 2
                f_Message("La désignation du jour type doit être saisie.", MessageBoxIcon.Error)
                Return False
            End If
            If f_Categorie() <> eJourType.Standard Then Return True
            For Each l_oAutre As DataRow In Table.Select("CATEGORIE_JOUR_TYPE = " & CInt(eJourType.Standard), String.Empty, DataViewRowState.CurrentRows)
                If l_oAutre Is Enregistrement OrElse CStr(l_oAutre("COD_JOUR_TYPE")) = CStr(Enregistrement("COD_JOUR_TYPE")) OrElse l_oAutre.IsNull("LIB_JOUR_TYPE") Then Continue For
                If String.Equals(CStr(l_oAutre("LIB_JOUR_TYPE")).Trim, l_strLibelle, StringComparison.CurrentCultureIgnoreCase) Then
                    p_intErreur = 1
                    f_Message("Un jour type nommé « " & l_strLibelle & " » existe déjà.", MessageBoxIcon.Error)
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Supprime le jour type chargé après confirmation. Refusé pour un jour système (non
        ''' supprimable) et pour un jour utilisé par une semaine : le message dit lesquelles.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            If EstNouveau Then
                Decharger()
                Return True
            End If
            Dim l_strLibelle As String = f_Libelle()
            If Enregistrement.IsNull("FLAG_SUPPRIMABLE") OrElse Not CBool(Enregistrement("FLAG_SUPPRIMABLE")) Then
                f_Message("Le jour type « " & l_strLibelle & " » ne peut pas être supprimé.", MessageBoxIcon.Exclamation)
                Return False
            End If
            Dim l_tabSemaines() As dsCalendrier.SEMAINE_TYPERow = getListeSemaineEmploi()
            If l_tabSemaines.Length > 0 Then
                f_Message("Le jour type « " & l_strLibelle & " » ne peut pas être supprimé : il est utilisé par " & _
                          String.Join(", ", Array.ConvertAll(l_tabSemaines, Function(s) claAppGestionSemaine.Designation_Semaine(s))) & ".", MessageBoxIcon.Exclamation)
                Return False
            End If
            If f_Message("Voulez-vous supprimer le jour type « " & l_strLibelle & " » ?", MessageBoxIcon.Question, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button2) = DialogResult.No Then Return False
            f_Supprimer_Jour()
            Decharger()
            Return True
        End Function

        ''' <summary>
        ''' Retire des tables le jour type chargé (et ce qui lui appartient).
        ''' </summary>
        Protected Overridable Sub f_Supprimer_Jour()
            Enregistrement.Delete()
        End Sub

        Private Function f_Libelle() As String
            If Enregistrement.IsNull("LIB_JOUR_TYPE") Then Return String.Empty
            Return CStr(Enregistrement("LIB_JOUR_TYPE")).Trim
        End Function

        Private Function f_Categorie() As Integer
            If Enregistrement.IsNull("CATEGORIE_JOUR_TYPE") Then Return eJourType.Standard
            Return CInt(Enregistrement("CATEGORIE_JOUR_TYPE"))
        End Function

#End Region

#Region "Emplois"

        ''' <summary>
        ''' Semaines types (standard ou de calendrier) dont un jour est ce jour type.
        ''' </summary>
        Public Function getListeSemaineEmploi() As dsCalendrier.SEMAINE_TYPERow()
            Dim l_col As New List(Of dsCalendrier.SEMAINE_TYPERow)
            If Enregistrement Is Nothing Then Return l_col.ToArray
            Dim l_strCode As String = CStr(Enregistrement("COD_JOUR_TYPE"))
            Dim l_strJour As String = String.Empty
            For Each l_oSemaine As dsCalendrier.SEMAINE_TYPERow In _oPlanning.dsCalendrier.SEMAINE_TYPE.Select(String.Empty, "CATEGORIE_SEMAINE_TYPE, ORDRE", DataViewRowState.CurrentRows)
                For l_intJour As Integer = 1 To 7
                    If claAppGestionSemaine.f_Est_Definit(l_oSemaine, l_intJour, l_strJour, False) AndAlso l_strJour = l_strCode Then
                        l_col.Add(l_oSemaine)
                        Exit For
                    End If
                Next
            Next
            Return l_col.ToArray
        End Function

#End Region

    End Class

End Namespace
