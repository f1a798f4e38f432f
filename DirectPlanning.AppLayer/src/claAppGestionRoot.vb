Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Base des classes de gestion d'un enregistrement (claAppGestion*) : chargement par clé,
    ''' création, duplication, validation, enregistrement dans la table du planning, annulation,
    ''' suppression, et messages remontés à l'interface. Chaque classe dérivée donne sa table et
    ''' ses contrôles.
    ''' </summary>
    Public MustInherit Class claAppGestionRoot

#Region "Variables"

        Protected _oBag As claBag
        Protected _oPlanning As ClaAppPlanning

        Private _oEnregistrement As DataRow
        ' Valeurs de l'enregistrement au chargement (pour EstModifie et Annuler)
        Private _tabValeursChargees() As Object
        Private _blnEstNouveau As Boolean
        Private _blnASupprimer As Boolean
        Private _blnActive_Evenement_Message As Boolean = True
        Private _blnLecture_Seule As Boolean
        Private _strDernier_Message As String = String.Empty

        ' Couleurs proposées dans l'ordre aux nouveaux éléments
        Private Shared ReadOnly _tabCouleurs() As Color = { _
            Color.SteelBlue, Color.IndianRed, Color.MediumSeaGreen, Color.Goldenrod, Color.MediumPurple, _
            Color.DarkOrange, Color.CadetBlue, Color.Olive, Color.Orchid, Color.Peru, _
            Color.LightSkyBlue, Color.LightCoral, Color.LightGreen, Color.Khaki, Color.Plum}

#End Region

#Region "Evènements"

        Public Event Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As MessageBoxButtons, _
                             ByVal p_Options As MessageBoxOptions, ByVal p_BouttonDefaut As MessageBoxDefaultButton, _
                             ByVal p_Icon As MessageBoxIcon, ByRef p_Args As AppGestionArg)

        Public Event Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As MessageBoxButtons, _
                                   ByVal p_Icon As MessageBoxIcon, ByRef p_Args As AppGestionArg)

        ''' <summary>
        ''' Valeurs de l'enregistrement changées par la classe (durées, dates...) : les fiches et
        ''' contrôles qui le montrent se redessinent (eType : parties concernées).
        ''' </summary>
        Public Event Actualise_Affichage(ByRef sender As Object, ByVal eType As eTypeActualisation)

        Protected Sub f_Signaler(ByVal p_eType As eTypeActualisation)
            RaiseEvent Actualise_Affichage(Me, p_eType)
        End Sub

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            _oBag = p_oBag
            _oPlanning = p_oPlanning
        End Sub

#End Region

#Region "A définir par les classes dérivées"

        ''' <summary>
        ''' Table du planning dont la classe gère les enregistrements.
        ''' </summary>
        Protected MustOverride ReadOnly Property Table() As DataTable

        ''' <summary>
        ''' Contrôles propres à la classe, avant l'enregistrement ; p_intErreur reçoit le numéro
        ''' de l'erreur trouvée. Par défaut aucun.
        ''' </summary>
        Protected Overridable Function f_Controler(ByRef p_intErreur As Integer) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Valeurs d'un nouvel enregistrement (clé comprise) à partir des paramètres d'Ajouter ;
        ''' par défaut la clé est prise dans l'ordre des paramètres.
        ''' </summary>
        Protected Overridable Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            For i As Integer = 0 To Math.Min(p_tabParametres.Length, Table.PrimaryKey.Length) - 1
                p_oRow(Table.PrimaryKey(i)) = p_tabParametres(i)
            Next
        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Enregistrement chargé ou en création (Nothing sinon).
        ''' </summary>
        Public ReadOnly Property Enregistrement() As DataRow
            Get
                Return _oEnregistrement
            End Get
        End Property

        Public ReadOnly Property EstCharger() As Boolean
            Get
                Return _oEnregistrement IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Enregistrement créé par Ajouter ou Dupliquer et pas encore enregistré.
        ''' </summary>
        Public ReadOnly Property EstNouveau() As Boolean
            Get
                Return _oEnregistrement IsNot Nothing AndAlso _blnEstNouveau
            End Get
        End Property

        ''' <summary>
        ''' Vrai si une valeur de l'enregistrement a changé depuis son chargement.
        ''' </summary>
        Public ReadOnly Property EstModifie() As Boolean
            Get
                If _oEnregistrement Is Nothing Then Return False
                If _blnEstNouveau OrElse _blnASupprimer Then Return True
                For i As Integer = 0 To _tabValeursChargees.Length - 1
                    If Not Object.Equals(_oEnregistrement(i), _tabValeursChargees(i)) Then Return True
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' A False, les messages ne sont plus envoyés à l'interface ; ils restent lisibles dans
        ''' Dernier_Message.
        ''' </summary>
        Public Property Active_Evenement_Message() As Boolean
            Get
                Return _blnActive_Evenement_Message
            End Get
            Set(ByVal value As Boolean)
                _blnActive_Evenement_Message = value
            End Set
        End Property

        ''' <summary>
        ''' En lecture seule, rien n'est enregistré.
        ''' </summary>
        Public Property Lecture_Seule() As Boolean
            Get
                Return _blnLecture_Seule
            End Get
            Set(ByVal value As Boolean)
                _blnLecture_Seule = value
            End Set
        End Property

        Public ReadOnly Property Dernier_Message() As String
            Get
                Return _strDernier_Message
            End Get
        End Property

#End Region

#Region "Chargement"

        ''' <summary>
        ''' Charge l'enregistrement de clé p_tabCle ; False (et un message) s'il n'existe pas.
        ''' </summary>
        Public Overridable Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            Decharger()
            Dim l_oRow As DataRow = Table.Rows.Find(p_tabCle)
            If l_oRow Is Nothing Then
                f_Message_Court("L'élément '" & String.Join(" ", Array.ConvertAll(p_tabCle, Function(x) Convert.ToString(x))) & "' n'existe pas.", MessageBoxIcon.Error)
                Return False
            End If
            _oEnregistrement = l_oRow
            _tabValeursChargees = l_oRow.ItemArray
            Return True
        End Function

        ''' <summary>
        ''' Prend p_oRow comme enregistrement chargé (enregistrement déjà lu par ailleurs).
        ''' </summary>
        Protected Sub f_Charger_Enregistrement(ByVal p_oRow As DataRow)
            Decharger()
            _oEnregistrement = p_oRow
            _tabValeursChargees = p_oRow.ItemArray
            _blnEstNouveau = (p_oRow.RowState = DataRowState.Detached)
        End Sub

        Public Overridable Sub Decharger()
            _oEnregistrement = Nothing
            _tabValeursChargees = Nothing
            _blnEstNouveau = False
            _blnASupprimer = False
        End Sub

        ''' <summary>
        ''' Prépare un nouvel enregistrement (non encore ajouté à la table).
        ''' </summary>
        Public Overridable Function Ajouter(ByVal ParamArray p_tabParametres() As Object) As Boolean
            Decharger()
            Dim l_oRow As DataRow = Table.NewRow()
            f_Initialiser_Nouveau(l_oRow, p_tabParametres)
            _oEnregistrement = l_oRow
            _tabValeursChargees = l_oRow.ItemArray
            _blnEstNouveau = True
            Return True
        End Function

        ''' <summary>
        ''' Prépare un nouvel enregistrement copie de l'enregistrement chargé ; sa clé est prise
        ''' dans les paramètres comme pour Ajouter.
        ''' </summary>
        Public Overridable Function Dupliquer(ByVal ParamArray p_tabParametres() As Object) As Boolean
            If _oEnregistrement Is Nothing Then
                f_Message("Aucun élément n'est chargé : duplication impossible.", MessageBoxIcon.Error)
                Return False
            End If
            f_Noter_Code_Dupliquer()
            Dim l_tabValeurs() As Object = _oEnregistrement.ItemArray
            Decharger()
            Dim l_oRow As DataRow = Table.NewRow()
            l_oRow.ItemArray = l_tabValeurs
            f_Initialiser_Nouveau(l_oRow, p_tabParametres)
            _oEnregistrement = l_oRow
            _tabValeursChargees = l_oRow.ItemArray
            _blnEstNouveau = True
            Return True
        End Function

        ''' <summary>
        ''' Marque l'enregistrement chargé pour suppression (faite par Enregistrer).
        ''' </summary>
        Public Overridable Function Supprimer() As Boolean
            If _oEnregistrement Is Nothing Then Return False
            _blnASupprimer = True
            Return True
        End Function

#End Region

#Region "Validation et enregistrement"

        ''' <summary>
        ''' Contrôle l'enregistrement avant Enregistrer : clé renseignée et unique pour un nouvel
        ''' élément, puis contrôles de la classe. p_intErreur reçoit le numéro de l'erreur.
        ''' </summary>
        Public Overridable Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            p_intErreur = 0
            If _oEnregistrement Is Nothing Then
                p_intErreur = -1
                f_Message("Aucun élément n'est chargé.", MessageBoxIcon.Error)
                Return False
            End If
            If _blnASupprimer Then Return f_Controler(p_intErreur)
            For Each l_oColonne As DataColumn In Table.PrimaryKey
                If IsDBNull(_oEnregistrement(l_oColonne)) OrElse _oEnregistrement(l_oColonne).ToString.Trim.Length = 0 Then
                    p_intErreur = -2
                    f_Message("La zone '" & l_oColonne.ColumnName & "' doit être renseignée.", MessageBoxIcon.Error)
                    Return False
                End If
            Next
            If _blnEstNouveau AndAlso Table.PrimaryKey.Length > 0 Then
                Dim l_tabCle(Table.PrimaryKey.Length - 1) As Object
                For i As Integer = 0 To Table.PrimaryKey.Length - 1
                    l_tabCle(i) = _oEnregistrement(Table.PrimaryKey(i))
                Next
                If Table.Rows.Find(l_tabCle) IsNot Nothing Then
                    p_intErreur = -3
                    f_Message("Un élément de même code existe déjà.", MessageBoxIcon.Error)
                    Return False
                End If
            End If
            Return f_Controler(p_intErreur)
        End Function

        ''' <summary>
        ''' Reporte l'enregistrement dans la table du planning (ajout, modification ou
        ''' suppression).
        ''' </summary>
        Public Overridable Function Enregistrer() As Boolean
            If _oEnregistrement Is Nothing OrElse _blnLecture_Seule Then Return False
            If _blnASupprimer Then
                If _oEnregistrement.RowState <> DataRowState.Detached Then _oEnregistrement.Delete()
                Decharger()
                Return True
            End If
            If _blnEstNouveau Then
                Table.Rows.Add(_oEnregistrement)
                _blnEstNouveau = False
            End If
            _tabValeursChargees = _oEnregistrement.ItemArray
            Return True
        End Function

        ''' <summary>
        ''' Abandonne les changements faits depuis le chargement (un nouvel élément est oublié).
        ''' </summary>
        Public Overridable Sub Annuler()
            If _oEnregistrement Is Nothing Then Exit Sub
            If _blnEstNouveau Then
                Decharger()
                Exit Sub
            End If
            _blnASupprimer = False
            If _oEnregistrement.RowState = DataRowState.Deleted OrElse _oEnregistrement.RowState = DataRowState.Detached Then Exit Sub
            For i As Integer = 0 To _tabValeursChargees.Length - 1
                If Table.Columns(i).Expression.Length > 0 Then Continue For
                If Not Object.Equals(_oEnregistrement(i), _tabValeursChargees(i)) Then _oEnregistrement(i) = _tabValeursChargees(i)
            Next
        End Sub

#End Region

#Region "Outils"

        ''' <summary>
        ''' Première couleur de la palette qu'aucun élément de la table n'utilise (colonne
        ''' COULEUR), sinon la suivante dans l'ordre de la palette.
        ''' </summary>
        Public Function Get_Couleur_Suivante() As Color
            Dim l_colUtilisees As New List(Of Integer)
            Dim l_intColonne As Integer = Table.Columns.IndexOf("COULEUR")
            Dim l_intNombre As Integer = 0
            For Each l_oRow As DataRow In Table.Rows
                If l_oRow.RowState = DataRowState.Deleted Then Continue For
                l_intNombre += 1
                If l_intColonne >= 0 AndAlso Not IsDBNull(l_oRow(l_intColonne)) Then l_colUtilisees.Add(Convert.ToInt32(l_oRow(l_intColonne)))
            Next
            For Each l_oCouleur As Color In _tabCouleurs
                If Not l_colUtilisees.Contains(l_oCouleur.ToArgb) Then Return l_oCouleur
            Next
            Return _tabCouleurs(l_intNombre Mod _tabCouleurs.Length)
        End Function

        ''' <summary>
        ''' Note le message et, si les messages sont actifs, le transmet à l'interface ; rend la
        ''' réponse de l'utilisateur (OK sans interface).
        ''' </summary>
        Protected Function f_Message(ByVal p_strMessage As String, ByVal p_eIcon As MessageBoxIcon, _
                                     Optional ByVal p_eBoutons As MessageBoxButtons = MessageBoxButtons.OK, _
                                     Optional ByVal p_eDefaut As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            _strDernier_Message = p_strMessage
            Dim l_oArgs As New AppGestionArg(DialogResult.OK)
            If _blnActive_Evenement_Message Then
                RaiseEvent Message(p_strMessage, "DirectPlanning 2", p_eBoutons, 0, p_eDefaut, p_eIcon, l_oArgs)
            End If
            Return l_oArgs.Retour
        End Function

        ''' <summary>
        ''' Comme f_Message, par l'évènement Message_Court (sans options ni bouton par défaut).
        ''' </summary>
        Protected Function f_Message_Court(ByVal p_strMessage As String, ByVal p_eIcon As MessageBoxIcon, _
                                           Optional ByVal p_eBoutons As MessageBoxButtons = MessageBoxButtons.OK) As DialogResult
            _strDernier_Message = p_strMessage
            Dim l_oArgs As New AppGestionArg(DialogResult.OK)
            If _blnActive_Evenement_Message Then
                RaiseEvent Message_Court(p_strMessage, "DirectPlanning 2", p_eBoutons, p_eIcon, l_oArgs)
            End If
            Return l_oArgs.Retour
        End Function

#End Region

    End Class

End Namespace
