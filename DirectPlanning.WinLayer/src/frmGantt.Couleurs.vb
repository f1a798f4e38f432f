Imports DirectPlanning.AppLayer
Imports NETRONIC.XGantt
Imports DirectPlanning.Planning.Common

Partial Public Class frmGantt
    Inherits frmMDIRoot


#Region "Constantes"

    ' Code couleur inactif

#End Region

    Public Delegate Sub Selection_Aucune_TacheEventHandler(ByVal e As EventArgs)

    Public Delegate Sub Selection_Tache_MultiplesEventHandler(ByVal e As EventArgs)

    Public Delegate Sub Selection_Tache_UniqueEventHandler(ByVal e As EventArgs)

    Public Delegate Function delGantt() As VcGantt

    Public Delegate Sub setGanttEnable(ByVal p_blnEnable As Boolean)

    Public Delegate Sub setGanttSuspendUpdate(ByVal p_blnSuspend As Boolean)

    Public Delegate Sub setGanttUpdate()

    ' Objet Gantt

    ' Statut du formulaire

    ' Chargement du formulaire achevé

#Region "Couleur par layer"

    ' Liste des couleurs de ressource affichables par code
    ' Liste des couleurs de groupe ressource affichables par code
    ' Liste des couleurs d'entité affichables par code
    ' Liste des couleurs d'element technique affichables par code
    ' Liste des couleurs d'unité oeuvre affichables par code
    ' Liste des couleurs d'operation affichables par code


#End Region
    ''' <summary>
    ''' Mettre en évidence des tâches
    ''' </summary>
    ''' <param name="p_couleur">Couleur à appliquée aux tâches</param>
    ''' <param name="p_Elements">Liste de Id de taches à mettre en évidence</param>
    ''' <remarks></remarks>
    Public Sub fa_gantt_MettreEnEvidence(ByVal p_couleur As String, ByVal p_Elements As List(Of ListElementsEvidence))

        ' Si le formulaire n'est pas chargé
        If Not _Formulaire_Charge Then
            Exit Sub
        End If

        ' Vérifier si le noeud doit s'afficher avec la couleur modifiée
        Dim v_Retour As Boolean = False

        ' Identifiant du noeud courant
        Dim v_IdNoeud As Integer

        ' parcourir tous les noeuds du gantt
        For Each v_node As VcNode In _obj_Gantt.NodeCollection

            ' The node ID is the task ID matched against p_Elements; every node is either
            ' highlighted or greyed, so an empty list greys the whole chart.
            v_IdNoeud = CInt(v_node.ID)

            ' Passing INACTIF as the colour sends every node to the greyed branch, even those
            ' in the list.
            If p_couleur <> INACTIF And p_Elements.Exists(Function(x) x.ID_TACHE = v_IdNoeud) Then
                ' Fields 16 and 22 take the same colour, as the task colour does in
                ' fa_gantt_Coloriser when transition colouring is off.
                v_node.DataField(16) = p_couleur
                v_node.DataField(22) = p_couleur

                v_Retour = True
            Else

                ' Nodes that are not chosen get INACTIF on the bar fields and, below, on the
                ' five layer colours and on fields 35 to 44.
                v_node.DataField(16) = INACTIF
                v_node.DataField(22) = INACTIF

                ' Fields 17 to 21 are the colours of layers 1 to 5, paired with the layer text
                ' in fields 11 to 15.
                For v_niv As Integer = 0 To 4
                    If v_node.DataField(11 + v_niv).ToString.Trim.Length = 0 Then
                        v_node.DataField(17 + v_niv) = INACTIF
                    Else
                        v_node.DataField(17 + v_niv) = INACTIF
                    End If
                Next

                ' A zero in fields 35 to 44 is left at zero, so only fields that already hold
                ' a value are greyed.
                If v_node.DataField(35) <> 0 Then v_node.DataField(35) = INACTIF
                If v_node.DataField(36) <> 0 Then v_node.DataField(36) = INACTIF
                If v_node.DataField(37) <> 0 Then v_node.DataField(37) = INACTIF
                If v_node.DataField(38) <> 0 Then v_node.DataField(38) = INACTIF
                If v_node.DataField(39) <> 0 Then v_node.DataField(39) = INACTIF
                If v_node.DataField(40) <> 0 Then v_node.DataField(40) = INACTIF
                If v_node.DataField(41) <> 0 Then v_node.DataField(41) = INACTIF
                If v_node.DataField(42) <> 0 Then v_node.DataField(42) = INACTIF
                If v_node.DataField(43) <> 0 Then v_node.DataField(43) = INACTIF
                If v_node.DataField(44) <> 0 Then v_node.DataField(44) = INACTIF

                v_Retour = True
            End If

            ' Every node reaches this point with v_Retour set, so each node is redrawn once
            ' per call.
            If v_Retour Then
                v_node.Update()
                v_Retour = False
            End If

        Next
    End Sub

    ''' <summary>
    ''' Recolours every node from the colouring key p_Cle and the layer settings of the active
    ''' display; p_Layout False changes the data without redrawing the nodes.
    ''' </summary>
    Public Sub fa_gantt_Coloriser(ByRef p_Cle As claStrDonnee, ByRef p_Layout As Boolean, ByVal p_Events As Boolean)

        ' Index couleur pour les 5 layers
        Dim v_Index As Short
        ' True when no visible layer has an imposed colour; only the bar colour in field 16 is
        ' then written.
        Dim v_Application_Single As Boolean

        ' Réinitialiser la valeur de reA_Application_Singleou
        Dim v_Retour As Boolean = False

        ' Affichage courant
        Dim v_Affichage As claGanttAffichage

        Dim v_CoulTache As String
        Dim v_CoulLayer As String

        ' Debut de la periode affichée
        Dim v_Date_Debut As DateTime
        Dim v_Date_Fin As DateTime

        ' Index 0 to 4 stands for layers 1 to 5 of the active display.
        Dim v_flagCoul(4) As Boolean
        Dim v_ClauseKey(4) As String
        Dim v_ClauseKeyCoul As claStrDonnee

        v_Application_Single = True

        ' Récupérer l'affichage courant
        v_Affichage = _oFormStatus.AffichageActif

        ' Stocker toutes les valeurs de flag couleur et clause de couleur dans des tableaux
        ' Premier Layer
        v_flagCoul(0) = v_Affichage.Enregistrement.FLAG_IMPOSE_COULEUR_LAYER_1
        v_ClauseKey(0) = v_Affichage.Enregistrement.ZONE_COULEUR_LAYER_1
        ' Deuxième Layer
        v_flagCoul(1) = v_Affichage.Enregistrement.FLAG_IMPOSE_COULEUR_LAYER_2
        v_ClauseKey(1) = v_Affichage.Enregistrement.ZONE_COULEUR_LAYER_2
        ' Troisième Layer
        v_flagCoul(2) = v_Affichage.Enregistrement.FLAG_IMPOSE_COULEUR_LAYER_3
        v_ClauseKey(2) = v_Affichage.Enregistrement.ZONE_COULEUR_LAYER_3
        ' Quatrième Layer
        v_flagCoul(3) = v_Affichage.Enregistrement.FLAG_IMPOSE_COULEUR_LAYER_4
        v_ClauseKey(3) = v_Affichage.Enregistrement.ZONE_COULEUR_LAYER_4
        ' Cinquième Layer
        v_flagCoul(4) = v_Affichage.Enregistrement.FLAG_IMPOSE_COULEUR_LAYER_5
        v_ClauseKey(4) = v_Affichage.Enregistrement.ZONE_COULEUR_LAYER_5

        ' A layer only counts when it is shown: with NB_LIGNE_PAR_TACHE = 2 and only layer 3
        ' imposed, single mode is kept.
        If v_Affichage.Enregistrement.NB_LIGNE_PAR_TACHE >= 1 AndAlso v_flagCoul(0) = True Then
            v_Application_Single = False
        End If
        If v_Affichage.Enregistrement.NB_LIGNE_PAR_TACHE >= 2 AndAlso v_flagCoul(1) = True Then
            v_Application_Single = False
        End If
        If v_Affichage.Enregistrement.NB_LIGNE_PAR_TACHE >= 3 AndAlso v_flagCoul(2) = True Then
            v_Application_Single = False
        End If
        If v_Affichage.Enregistrement.NB_LIGNE_PAR_TACHE >= 4 AndAlso v_flagCoul(3) = True Then
            v_Application_Single = False
        End If
        If v_Affichage.Enregistrement.NB_LIGNE_PAR_TACHE = 5 AndAlso v_flagCoul(4) = True Then
            v_Application_Single = False
        End If

        ' déterminer les dates de la vue courantes
        _obj_Gantt.GetCurrentViewDates(v_Date_Debut, v_Date_Fin)

        ' Si le formulaire est chargé exécuter le code
        If _Formulaire_Charge Then

            ' parcourir tous les noeuds du gantt
            _obj_Gantt.NodeCollection.SelectNodes(VcSelectionType.vcAll)
            For Each v_node As VcNode In _obj_Gantt.NodeCollection

                ' Récupérer la Date de début de tache
                v_Date_Debut = CType(v_node.DataField(1), DateTime)
                ' Récupérer la Date de fin de tache
                v_Date_Fin = CType(v_node.DataField(5), DateTime)

                ' Récupérer la couleur du noeud
                v_CoulTache = fa_Tache_GetCouleur(v_node, p_Cle)

                ' Layer mode: the bar is written only if its colour changed, and each layer is
                ' checked on its own.
                If v_Application_Single = False Then

                    ' verifier si la couleur a changée
                    If v_node.DataField(16) <> v_CoulTache Then
                        v_node.DataField(16) = v_CoulTache

                        v_Retour = True
                    End If

                    ' All five layers are checked whatever NB_LIGNE_PAR_TACHE is; a layer with
                    ' empty text in fields 11 to 15 keeps its colour.
                    For v_Index = 0 To 4
                        ' Layer sans couleur imposée
                        If v_flagCoul(v_Index) = False Then

                            ' A layer without an imposed colour follows the task colour.
                            If v_node.DataField(17 + v_Index) <> v_CoulTache AndAlso _
                                v_node.DataField(11 + v_Index).ToString.Trim.Length > 0 Then
                                v_node.DataField(17 + v_Index) = v_CoulTache
                                v_Retour = True
                            End If
                            ' Layer avec couleur imposée
                        Else
                            ' An imposed layer gets its own key from its clause, so its colour
                            ' can come from another element than p_Cle.
                            v_ClauseKeyCoul = New claStrDonnee(v_ClauseKey(v_Index))

                            ' Récupérer la couleur du noeud
                            v_CoulLayer = fa_Tache_GetCouleur(v_node, v_ClauseKeyCoul)

                            If v_node.DataField(11 + v_Index).ToString.Trim.Length > 0 AndAlso _
                                v_node.DataField(17 + v_Index) <> v_CoulLayer Then
                                v_node.DataField(17 + v_Index) = v_CoulLayer
                                v_Retour = True
                            End If
                        End If
                    Next
                Else
                    ' Single mode writes the bar colour and marks the node for redraw even if
                    ' the colour did not change.
                    v_node.DataField(16) = v_CoulTache
                    v_Retour = True
                End If

                ' Field 22 follows the task colour only when transition colouring is off;
                ' otherwise its current value is kept.
                If v_Affichage.Enregistrement.FLAG_ACTIVE_COULEUR_TRANSITION = False AndAlso v_node.DataField(22) <> v_CoulTache Then
                    v_node.DataField(22) = v_CoulTache
                    v_Retour = True

                End If

                If v_Retour Then
                    If p_Layout Then v_node.Update()
                    ' v_Retour is reset so the next node is only redrawn if it changes itself.
                    v_Retour = False
                End If
            Next


            If p_Events Then Application.DoEvents()
        End If

        ' si le formulaire est chargé
        If _Formulaire_Charge Then

            If p_Events Then Application.DoEvents()
        End If
    End Sub

#Region "Methodes couleur"

    ''' <summary>
    ''' Récupérer la couleur d'un noeud dans la clé spécifiée
    ''' </summary>
    ''' <param name="p_Noeud">Noeud du gantt</param>
    ''' <param name="p_Cle">Clé de colorisation</param>
    ''' <returns>Couleur de la tache</returns>
    ''' <remarks></remarks>
    Public Function fa_Tache_GetCouleur(ByRef p_Noeud As VcNode, ByVal p_Cle As claStrDonnee) As String

        ' The task is looked up by data field 0, not by the node ID.
        Dim v_rowTache As dsTache1.TACHERow = Me._oPlanning.dsTache.TACHE.FindByID_TACHE(CType(p_Noeud.DataField(0), Integer))

        If Not v_rowTache Is Nothing Then
            Return fa_Tache_GetCouleur(v_rowTache, p_Cle)
        Else
            ' The function returns a String, so this default comes back as "-99999999"; it is
            ' used whenever the task row is missing.
            Return -99999999
        End If
    End Function


    ''' <summary>
    ''' Empties all six colour caches, so the next lookups read the colours from the datasets
    ''' again.
    ''' </summary>
    Private Sub f_ResetCouleur()

        _lstCoulRessource.Clear()
        _lstCoulGrpRessource.Clear()
        _lstCoulEntite.Clear()
        _lstCoulTechnique.Clear()
        _lstCoulUnite.Clear()
        _lstCoulOperation.Clear()
    End Sub

    ''' <summary>
    ''' Récupérer la couleur d'une tache dans la clé spécifiée
    ''' </summary>
    ''' <param name="p_rowTache">Tache</param>
    ''' <param name="p_Cle">Clé de colorisation</param>
    ''' <returns>Couleur de la tache</returns>
    ''' <remarks></remarks>
    Public Function fa_Tache_GetCouleur(ByRef p_rowTache As dsTache1.TACHERow, ByVal p_Cle As claStrDonnee) As String

        ' Default colour returned when the task has no code for the key or no row matches the
        ' code.
        Dim v_Retour As String = -99999999
        Dim v_NiveauStructure As Integer = 0
        Dim v_NiveauDetail As Integer = 0
        Dim v_ClefStructure As claStrDonnee = Nothing
        Dim v_CoulTache As String = String.Empty
        Dim v_rowCouleur As DataRow


        Dim v_Element_Donnee As String

        ' Si la tâche est à 100% d'avancement, on retourne blanc
        If p_rowTache.DEGRE_AVANCEMENT = 100 Then
            ' A finished task is white whatever the key, and this result is never cached.
            Return Color.White.ToArgb.ToString
        Else

            v_Element_Donnee = "COULEUR"
            v_rowCouleur = Nothing

            ' Récupérer le code de l'élément
            v_CoulTache = f_Get_Donnee_Layer(p_rowTache, p_Cle)

            ' Si aucun code, quitter avec la couleur par défaut
            If v_CoulTache.Trim.Length = 0 Then
                ' Also reached for an unknown Element, since f_Get_Donnee_Layer then returns
                ' an empty code, so nothing is cached in that case.
                Return v_Retour
            End If

            ' Rouler tout de suite dans le premier if pour le cas ou la couleur a déjà été récupérée 
            Select Case p_Cle.Element
                Case "RESSOURCE"

                    If _lstCoulRessource.TryGetValue(v_CoulTache, v_Retour) = False Then
                        'On n'a pas trouvé la couleur dans le dictionnaire
                        'il faudra récupérer la couleur du type d'entité depuis la row appropriée
                        v_Element_Donnee = "COULEUR"
                        v_rowCouleur = Me._oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(v_CoulTache)
                    Else
                        'La couleur a été trouvée dans le dictionnaire donc on retourne directement la valeur
                        Return v_Retour
                    End If


                Case "GROUPE_RESSOURCE"
                    If _lstCoulGrpRessource.TryGetValue(v_CoulTache, v_Retour) = False Then
                        'On n'a pas trouvé la couleur dans le dictionnaire
                        'il faudra récupérer la couleur du type d'entité depuis la row appropriée
                        v_Element_Donnee = "COULEUR"
                        v_rowCouleur = Me._oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(v_CoulTache)
                    Else
                        'La couleur a été trouvée dans le dictionnaire donc on retourne directement la valeur
                        Return v_Retour
                    End If

                Case "ENTITE"

                    ' Entity and technical element codes are cached per data number, e.g. key
                    ' "3-A1" for number 3 and code "A1", so the same code under two numbers
                    ' gets two entries.
                    If _lstCoulEntite.TryGetValue(p_Cle.NumDonnee & "-" & v_CoulTache, v_Retour) = False Then
                        'On n'a pas trouvé la couleur dans le dictionnaire
                        'il faudra récupérer la couleur du type d'entité depuis la row appropriée
                        v_Element_Donnee = "COULEUR"
                        v_rowCouleur = Me._oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(CType(p_Cle.NumDonnee, Short), v_CoulTache)
                    Else
                        'La couleur a été trouvée dans le dictionnaire donc on retourne directement la valeur
                        Return v_Retour
                    End If

                Case "ELEMENT_TECHNIQUE"

                    If _lstCoulTechnique.TryGetValue(p_Cle.NumDonnee & "-" & v_CoulTache, v_Retour) = False Then
                        'On n'a pas trouvé la couleur dans le dictionnaire
                        'il faudra récupérer la couleur du type d'entité depuis la row appropriée
                        v_Element_Donnee = "COULEUR"
                        v_rowCouleur = Me._oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(CType(p_Cle.NumDonnee, Short), v_CoulTache)
                    Else
                        'La couleur a été trouvée dans le dictionnaire donc on retourne directement la valeur
                        Return v_Retour
                    End If

                Case "UNITE_OEUVRE"

                    ' Cached by work unit code, so every resource of the same unit shares one
                    ' entry.
                    If _lstCoulUnite.TryGetValue(v_CoulTache, v_Retour) = False Then
                        'On n'a pas trouvé la couleur dans le dictionnaire
                        'il faudra récupérer la couleur du type d'entité depuis la row appropriée
                        v_Element_Donnee = "COULEUR"
                        v_rowCouleur = Me._oPlanning.dsUniteOeuvre.UNITE_OEUVRE.FindByCOD_UNITE_OEUVRE(v_CoulTache)
                    Else
                        'La couleur a été trouvée dans le dictionnaire donc on retourne directement la valeur
                        Return v_Retour
                    End If

                Case "OPERATION", "ACTIVITE"

                    If _lstCoulOperation.TryGetValue(v_CoulTache, v_Retour) = False Then
                        'On n'a pas trouvé la couleur dans le dictionnaire
                        'il faudra récupérer la couleur du type d'entité depuis la row appropriée
                        v_Element_Donnee = "COULEUR"
                        v_rowCouleur = Me._oPlanning.dsActivite.ACTIVITE.FindByCOD_ACTIVITE(v_CoulTache)
                    Else
                        'La couleur a été trouvée dans le dictionnaire donc on retourne directement la valeur
                        Return v_Retour
                    End If

            End Select

            ' A code with no matching row is cached too, with the default colour, so it is not
            ' searched for again until f_ResetCouleur.
            If Not v_rowCouleur Is Nothing Then
                v_Retour = (v_rowCouleur.Item(v_Element_Donnee).ToString)
            Else
                v_Retour = -99999999
            End If

            ' Mémoriser la couleur récupérée dans le dictionnaire approprié
            Select Case p_Cle.Element
                ' Add is only reached after TryGetValue failed for the same key, so a
                ' duplicate key cannot happen here.
                Case "RESSOURCE"

                    _lstCoulRessource.Add(v_CoulTache, v_Retour)

                Case "GROUPE_RESSOURCE"

                    _lstCoulGrpRessource.Add(v_CoulTache, v_Retour)

                Case "ENTITE"
                    _lstCoulEntite.Add(p_Cle.NumDonnee & "-" & v_CoulTache, v_Retour)

                Case "ELEMENT_TECHNIQUE"

                    _lstCoulTechnique.Add(p_Cle.NumDonnee & "-" & v_CoulTache, v_Retour)

                Case "UNITE_OEUVRE"

                    _lstCoulUnite.Add(v_CoulTache, v_Retour)

                Case "OPERATION", "ACTIVITE"

                    _lstCoulOperation.Add(v_CoulTache, v_Retour)

            End Select

            Return v_Retour
        End If
    End Function

    ''' <summary>
    ''' Returns the task's code for the element of the key, or an empty string for a missing row
    ''' or an unknown element.
    ''' </summary>
    Public Function f_Get_Donnee_Layer(ByRef p_rowTache As dsTache1.TACHERow, ByVal p_Element As claStrDonnee) As String
        Dim v_Retour As String = String.Empty

        If p_rowTache IsNot Nothing Then

            ' Rechercher la couleur dans la clef en cours
            Select Case p_Element.Element
                Case "ENTITE"
                    ' NumDonnee picks which of the task's entity codes is used.
                    v_Retour = p_rowTache.COD_ENTITE(p_Element.NumDonnee)
                Case "RESSOURCE"
                    v_Retour = p_rowTache.COD_RESSOURCE
                Case "ELEMENT_TECHNIQUE"
                    v_Retour = p_rowTache.COD_ELEMENT_TECHNIQUE(p_Element.NumDonnee)
                Case "GROUPE_RESSOURCE"
                    v_Retour = p_rowTache.COD_GROUPE_RESSOURCE
                Case "UNITE_OEUVRE"
                    ' The work unit comes from the task's resource; if the resource is not
                    ' found the code stays empty and the default colour is used.
                    If Me._oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(p_rowTache.COD_RESSOURCE) IsNot Nothing Then
                        v_Retour = Me._oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(p_rowTache.COD_RESSOURCE).COD_UNITE_OEUVRE
                    End If

                Case "OPERATION", "ACTIVITE"
                    v_Retour = p_rowTache.COD_ACTIVITE
            End Select
        End If
        Return v_Retour
    End Function
#End Region

    ' Fonctions de constructions de paramètres dans un message Windows
    Public Function MakeParam(ByVal wLow As Integer, ByVal wHigh As Integer) As IntPtr
        Dim Result As Integer
        ' Shift binds tighter than And, and And tighter than Or, so this is (wHigh << 16) Or
        ' (wLow And &HFFFF): MakeParam(400, 300) gives 300 * 65536 + 400 = 19661200, and
        ' MakeParam(16, 0) gives 16.
        Result = wHigh << 16 Or wLow And &HFFFF
        Dim Res As New IntPtr(Result)
        Return Res
    End Function

    Public Function LoWord(ByVal lDWord As Integer) As Integer
        ' Sign-extends the low 16 bits: &H0001FFFF gives -1, &H00017FFF gives 32767.
        If Not ((lDWord And &H8000) = 0) Then
            Return lDWord Or &HFFFF0000
        Else
            Return (lDWord And &HFFFF)
        End If
    End Function

    Public Sub Active_Mode_Deplacement()
        Dim tmp As Integer
        ' Puts the cursor in the middle of the client area; CInt rounds halves to even, so a
        ' width of 801 gives 400.
        Cursor.Position = PointToScreen(New System.Drawing.Point(CInt((ClientRectangle.Width - ClientRectangle.Left) / 2), CInt((ClientRectangle.Height - ClientRectangle.Top) / 2)))

        ' Activation sends &H207 then &H208 at the centre point, the x in the low word and the
        ' y in the high word of the last argument.
        tmp = SendMessage(CInt(Gantt.Handle), &H207, MakeParam(16, 0), MakeParam(CInt((ClientRectangle.Width - ClientRectangle.Left) / 2), CInt((ClientRectangle.Height - ClientRectangle.Top) / 2)))
        tmp = SendMessage(CInt(Gantt.Handle), &H208, MakeParam(16, 0), MakeParam(CInt((ClientRectangle.Width - ClientRectangle.Left) / 2), CInt((ClientRectangle.Height - ClientRectangle.Top) / 2)))
    End Sub

    Public Sub Desactive_Mode_Deplacement()
        Dim tmp As Integer

        ' Deactivation sends only &H208, with the same arguments as activation.
        tmp = SendMessage(CInt(Gantt.Handle), &H208, MakeParam(16, 0), MakeParam(CInt((ClientRectangle.Width - ClientRectangle.Left) / 2), CInt((ClientRectangle.Height - ClientRectangle.Top) / 2)))
    End Sub

    Private Sub frmGantt_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub
End Class
