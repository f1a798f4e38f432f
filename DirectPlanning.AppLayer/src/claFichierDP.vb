Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports DirectPlanning.AppLayer

Namespace DirectPlanning

    ''' <summary>
    ''' Fichier planning DirectPlanning 2 : export (.dpl2) ou modèle (.mdpl2). Un document XML qui
    ''' porte un en-tête (type, titre, origine, versions, description, date) puis chaque dataset
    ''' enregistré du planning (registre compris), sous le nom de sa propriété dans le planning.
    ''' Les datasets marqués DatasetVideAttibut (tampons de copie) ne sont pas écrits.
    ''' </summary>
    Public Class claFichierDP

#Region "Variables"

        ''' <summary>
        ''' Root element name; Chargement returns False for any document whose root has another name
        ''' or lacks an Entete or Donnees child.
        ''' </summary>
        Private Const cst_RACINE As String = "FichierDirectPlanning"
        ''' <summary>
        ''' Written as the Version attribute of the root element; Chargement does not read it back.
        ''' </summary>
        Private Const cst_VERSION_FORMAT As String = "1"
        Private Const cst_ENTETE As String = "Entete"
        Private Const cst_DONNEES As String = "Donnees"
        Private Const cst_DATASET As String = "DataSet"
        Private Const cst_NOM As String = "Nom"

        ' Etapes signalées par Etape_Progression
        Private Const cst_ETAPE_SAUVEGARDE_ENTETE As Integer = 1000
        ''' <summary>
        ''' Step codes are raised in order: 1000 then 1001 while saving, 2000, 2001 then 2002 while
        ''' loading, each just before its phase starts.
        ''' </summary>
        Private Const cst_ETAPE_SAUVEGARDE_DONNEES As Integer = 1001
        Private Const cst_ETAPE_DECODAGE As Integer = 2000
        Private Const cst_ETAPE_CHARGEMENT_ENTETE As Integer = 2001
        Private Const cst_ETAPE_CHARGEMENT_DONNEES As Integer = 2002

        ''' <summary>
        ''' Planning whose public dataset properties are written by Sauvegarde and refilled by
        ''' Chargement.
        ''' </summary>
        Private _oPlanning As ClaAppPlanning
        ''' <summary>
        ''' Cleared at the start of each Sauvegarde and Chargement, so it only describes the latest
        ''' call.
        ''' </summary>
        Private _strMessage_Erreur As String = String.Empty

#End Region

#Region "Evènements"

        ''' <summary>
        ''' Raz_Progression carries 0 at the start, Set_Max_Progression the number of datasets,
        ''' Etape_Progression a step code, and Increment_Progression the name of each dataset once
        ''' it is done.
        ''' </summary>
        Public Event Etape_Progression(ByVal e As FichierEventArg)
        Public Event Increment_Progression(ByVal e As FichierEventArg)
        Public Event Raz_Progression(ByVal e As FichierEventArg)
        Public Event Set_Max_Progression(ByVal e As FichierEventArg)

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' The planning is kept by reference; its dataset properties are looked up again on every
        ''' save and load.
        ''' </summary>
        Public Sub New(ByVal p_oPlanning As ClaAppPlanning)
            _oPlanning = p_oPlanning
        End Sub

#End Region

#Region "En-tête"

        ''' <summary>
        ''' "2" pour un export (eTypeFichier.Export), "1" pour un modèle (eTypeFichier.Modele).
        ''' </summary>
        Public Property Type_Fichier As String = String.Empty
        Public Property Titre_Document As String = String.Empty
        Public Property Base_Origine As String = String.Empty
        Public Property Machine_Origine As String = String.Empty
        Public Property Version_Base As String = String.Empty
        Public Property Version_Logicielle As String = String.Empty
        Public Property Description As String = String.Empty
        ''' <summary>
        ''' Date de création au format "dd/MM/yyyy HH:mm".
        ''' </summary>
        Public Property Date_Creation_Fichier As String = String.Empty

        ''' <summary>
        ''' Raison de l'échec de la dernière sauvegarde ou du dernier chargement.
        ''' </summary>
        Public ReadOnly Property Message_Erreur() As String
            Get
                Return _strMessage_Erreur
            End Get
        End Property

        ''' <summary>
        ''' Keys are the element names under Entete, in a fixed order; f_Lire_Entete reads the same
        ''' eight names back.
        ''' </summary>
        Private Function f_Entete() As Dictionary(Of String, String)
            Dim l_dic As New Dictionary(Of String, String)
            l_dic.Add("Type_Fichier", Type_Fichier)
            l_dic.Add("Titre_Document", Titre_Document)
            l_dic.Add("Base_Origine", Base_Origine)
            l_dic.Add("Machine_Origine", Machine_Origine)
            l_dic.Add("Version_Base", Version_Base)
            l_dic.Add("Version_Logicielle", Version_Logicielle)
            l_dic.Add("Description", Description)
            l_dic.Add("Date_Creation_Fichier", Date_Creation_Fichier)
            Return l_dic
        End Function

        ''' <summary>
        ''' Every header property is overwritten, so a value left over from an earlier load or
        ''' assignment does not survive a file that lacks the element.
        ''' </summary>
        Private Sub f_Lire_Entete(ByVal p_xEntete As XmlElement)
            Type_Fichier = f_Valeur(p_xEntete, "Type_Fichier")
            Titre_Document = f_Valeur(p_xEntete, "Titre_Document")
            Base_Origine = f_Valeur(p_xEntete, "Base_Origine")
            Machine_Origine = f_Valeur(p_xEntete, "Machine_Origine")
            Version_Base = f_Valeur(p_xEntete, "Version_Base")
            Version_Logicielle = f_Valeur(p_xEntete, "Version_Logicielle")
            Description = f_Valeur(p_xEntete, "Description")
            Date_Creation_Fichier = f_Valeur(p_xEntete, "Date_Creation_Fichier")
        End Sub

        ''' <summary>
        ''' Item finds the first child element with that name; a missing element gives an empty
        ''' string rather than Nothing.
        ''' </summary>
        Private Shared Function f_Valeur(ByVal p_xEntete As XmlElement, ByVal p_strNom As String) As String
            Dim l_xElement As XmlNode = p_xEntete.Item(p_strNom)
            If l_xElement Is Nothing Then Return String.Empty
            Return l_xElement.InnerText
        End Function

#End Region

#Region "Sauvegarde"

        ''' <summary>
        ''' Ecrit l'en-tête et les datasets du planning dans p_strFichier (remplacé s'il existe).
        ''' False et Message_Erreur si le fichier ne peut pas être écrit.
        ''' </summary>
        Public Function Sauvegarde(ByVal p_strFichier As String) As Boolean
            _strMessage_Erreur = String.Empty
            ' The dataset list is taken before writing so that the maximum given to the progress
            ' bar equals the number of sections written.
            Dim l_colDataSets As List(Of KeyValuePair(Of String, DataSet)) = f_DataSets_Planning()
            ' The document is built in a temporary file next to the target, so the target is only
            ' replaced once the whole document has been written.
            Dim l_strTemporaire As String = p_strFichier & ".tmp"
            RaiseEvent Raz_Progression(New FichierEventArg(0))
            RaiseEvent Set_Max_Progression(New FichierEventArg(l_colDataSets.Count))
            Try
                Dim l_oReglages As New XmlWriterSettings
                l_oReglages.Indent = True
                ' The Using block closes the writer before File.Move, which could not move a file
                ' that is still open.
                Using l_oEcriture As XmlWriter = XmlWriter.Create(l_strTemporaire, l_oReglages)
                    l_oEcriture.WriteStartDocument()
                    l_oEcriture.WriteStartElement(cst_RACINE)
                    l_oEcriture.WriteAttributeString("Version", cst_VERSION_FORMAT)

                    RaiseEvent Etape_Progression(New FichierEventArg(cst_ETAPE_SAUVEGARDE_ENTETE))
                    l_oEcriture.WriteStartElement(cst_ENTETE)
                    For Each l_oChamp As KeyValuePair(Of String, String) In f_Entete()
                        ' A header property set to Nothing is written as an empty element.
                        l_oEcriture.WriteElementString(l_oChamp.Key, If(l_oChamp.Value, String.Empty))
                    Next
                    l_oEcriture.WriteEndElement()

                    RaiseEvent Etape_Progression(New FichierEventArg(cst_ETAPE_SAUVEGARDE_DONNEES))
                    l_oEcriture.WriteStartElement(cst_DONNEES)
                    For Each l_oDataSet As KeyValuePair(Of String, DataSet) In l_colDataSets
                        l_oEcriture.WriteStartElement(cst_DATASET)
                        l_oEcriture.WriteAttributeString(cst_NOM, l_oDataSet.Key)
                        ' IgnoreSchema writes rows only; loading gets the table structure from the
                        ' planning's own typed datasets instead.
                        l_oDataSet.Value.WriteXml(l_oEcriture, XmlWriteMode.IgnoreSchema)
                        l_oEcriture.WriteEndElement()
                        RaiseEvent Increment_Progression(New FichierEventArg(l_oDataSet.Key))
                    Next
                    l_oEcriture.WriteEndElement()

                    l_oEcriture.WriteEndElement()
                    l_oEcriture.WriteEndDocument()
                End Using
                ' File.Move throws when the destination exists, so the old file is deleted first.
                If File.Exists(p_strFichier) Then File.Delete(p_strFichier)
                File.Move(l_strTemporaire, p_strFichier)
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException _
                                     OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is NotSupportedException
                ' Only these exception types are turned into False; any other exception leaves the
                ' method.
                _strMessage_Erreur = ex.Message
                ' The partial temporary file is removed so a later save starts clean.
                If File.Exists(l_strTemporaire) Then File.Delete(l_strTemporaire)
                Return False
            End Try
            Return True
        End Function

#End Region

#Region "Chargement"

        ''' <summary>
        ''' Lit l'en-tête et les datasets de p_strFichier dans le planning. Les données du fichier
        ''' remplacent celles du planning, sauf les ajouts et modifications en mémoire non encore
        ''' enregistrés (ceux d'un planning en création), qui sont gardés. False et Message_Erreur
        ''' si le fichier est illisible ou n'est pas un planning.
        ''' </summary>
        Public Function Chargement(ByVal p_strFichier As String) As Boolean
            _strMessage_Erreur = String.Empty
            RaiseEvent Raz_Progression(New FichierEventArg(0))

            RaiseEvent Etape_Progression(New FichierEventArg(cst_ETAPE_DECODAGE))
            Dim l_xDocument As New XmlDocument
            Try
                ' The whole file is parsed into memory before any dataset is touched, so an
                ' unreadable file leaves the planning unchanged.
                l_xDocument.Load(p_strFichier)
            Catch ex As Exception When TypeOf ex Is XmlException OrElse TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                _strMessage_Erreur = String.Format("Le fichier '{0}' n'est pas un planning DirectPlanning lisible : {1}", p_strFichier, ex.Message)
                Return False
            End Try
            Dim l_xRacine As XmlElement = l_xDocument.DocumentElement
            ' A well-formed XML file with another root, for example one named Planning, returns
            ' False here without changing the header or the datasets.
            If l_xRacine Is Nothing OrElse l_xRacine.Name <> cst_RACINE OrElse l_xRacine.Item(cst_ENTETE) Is Nothing OrElse l_xRacine.Item(cst_DONNEES) Is Nothing Then
                _strMessage_Erreur = String.Format("Le fichier '{0}' n'est pas un planning DirectPlanning.", p_strFichier)
                Return False
            End If

            RaiseEvent Etape_Progression(New FichierEventArg(cst_ETAPE_CHARGEMENT_ENTETE))
            ' The header is read before the data, so its properties are already replaced if a
            ' dataset fails to load afterwards.
            f_Lire_Entete(l_xRacine.Item(cst_ENTETE))

            RaiseEvent Etape_Progression(New FichierEventArg(cst_ETAPE_CHARGEMENT_DONNEES))
            ' Sections are indexed by their Nom attribute; other nodes are skipped, and if two
            ' sections share a name the last one wins.
            Dim l_dicSections As New Dictionary(Of String, XmlElement)
            For Each l_xSection As XmlNode In l_xRacine.Item(cst_DONNEES).ChildNodes
                If TypeOf l_xSection Is XmlElement AndAlso l_xSection.Name = cst_DATASET Then
                    l_dicSections(CType(l_xSection, XmlElement).GetAttribute(cst_NOM)) = CType(l_xSection, XmlElement)
                End If
            Next
            ' The planning's datasets drive the loop, not the file: a section whose name matches
            ' no property is ignored, and a property with no section is emptied.
            Dim l_colDataSets As List(Of KeyValuePair(Of String, DataSet)) = f_DataSets_Planning()
            RaiseEvent Set_Max_Progression(New FichierEventArg(l_colDataSets.Count))
            Try
                For Each l_oDataSet As KeyValuePair(Of String, DataSet) In l_colDataSets
                    Dim l_xSection As XmlElement = Nothing
                    ' TryGetValue leaves l_xSection as Nothing when the file has no section for
                    ' this dataset.
                    l_dicSections.TryGetValue(l_oDataSet.Key, l_xSection)
                    f_Charger_DataSet(l_oDataSet.Value, l_xSection)
                    RaiseEvent Increment_Progression(New FichierEventArg(l_oDataSet.Key))
                Next
            Catch ex As Exception When TypeOf ex Is XmlException OrElse TypeOf ex Is DataException OrElse TypeOf ex Is FormatException
                ' Datasets loaded before the failing one keep their new content.
                _strMessage_Erreur = String.Format("Les données du fichier '{0}' sont invalides : {1}", p_strFichier, ex.Message)
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Remplace le contenu du dataset par celui de la section du fichier (vide sans section),
        ''' en gardant les lignes ajoutées ou modifiées en mémoire.
        ''' </summary>
        Private Sub f_Charger_DataSet(ByVal p_oDataSet As DataSet, ByVal p_xSection As XmlElement)
            ' Clone copies tables, columns and constraints but no rows, so the file is read into
            ' the same structure as the planning.
            Dim l_oLu As DataSet = p_oDataSet.Clone()
            ' The first child of the section is the element that WriteXml produced; a section
            ' without it leaves the clone empty.
            If p_xSection IsNot Nothing AndAlso p_xSection.FirstChild IsNot Nothing Then
                Using l_oLecture As New XmlNodeReader(p_xSection.FirstChild)
                    ' With IgnoreSchema, elements that match no table or column of the clone are
                    ' dropped.
                    l_oLu.ReadXml(l_oLecture, XmlReadMode.IgnoreSchema)
                End Using
            End If

            ' Lignes en attente d'enregistrement, par table
            Dim l_dicEnAttente As New Dictionary(Of String, List(Of Object()))
            For Each l_oTable As DataTable In p_oDataSet.Tables
                Dim l_colLignes As New List(Of Object())
                For Each l_oRow As DataRow In l_oTable.Rows
                    ' Only Added and Modified rows are kept, as value snapshots; a row deleted in
                    ' memory but present in the file comes back after the load.
                    If l_oRow.RowState = DataRowState.Added OrElse l_oRow.RowState = DataRowState.Modified Then l_colLignes.Add(l_oRow.ItemArray)
                Next
                ' Every table gets an entry, even an empty one, so the lookup by table name below
                ' always finds it.
                l_dicEnAttente(l_oTable.TableName) = l_colLignes
            Next

            ' Constraints are off while rows are cleared, merged and reinserted, so a child row
            ' added before its parent does not throw; turning them back on can raise a
            ' ConstraintException, a DataException that Chargement catches.
            Dim l_blnContraintes As Boolean = p_oDataSet.EnforceConstraints
            p_oDataSet.EnforceConstraints = False
            Try
                ' Clear also removes the pending rows; their values were copied above.
                p_oDataSet.Clear()
                p_oDataSet.Merge(l_oLu)
                ' AcceptChanges marks the file rows as Unchanged, so only the pending rows put
                ' back below stay Added or Modified.
                p_oDataSet.AcceptChanges()
                For Each l_oTable As DataTable In p_oDataSet.Tables
                    For Each l_tabValeurs As Object() In l_dicEnAttente(l_oTable.TableName)
                        Dim l_oExistante As DataRow = Nothing
                        If l_oTable.PrimaryKey.Length > 0 Then
                            ' The key is rebuilt from the snapshot at the key columns' ordinals:
                            ' with a key at ordinal 0 and a snapshot {12, "A"}, the row with key
                            ' 12 is looked for.
                            l_oExistante = l_oTable.Rows.Find(Array.ConvertAll(l_oTable.PrimaryKey, Function(c) l_tabValeurs(c.Ordinal)))
                        End If
                        ' Without a primary key a pending row is always added, even if the file
                        ' holds the same row.
                        If l_oExistante Is Nothing Then
                            ' The row is added with state Added, so it is still waiting to be
                            ' saved.
                            l_oTable.Rows.Add(l_tabValeurs)
                        Else
                            ' Overwriting marks the file row Modified, so the value from memory
                            ' wins over the file and stays pending.
                            l_oExistante.ItemArray = l_tabValeurs
                        End If
                    Next
                Next
            Finally
                ' Restored in Finally so an error during the merge does not leave constraints
                ' switched off.
                p_oDataSet.EnforceConstraints = l_blnContraintes
            End Try
        End Sub

#End Region

#Region "Datasets du planning"

        ''' <summary>
        ''' Datasets enregistrés du planning, par nom de propriété : les propriétés de type dataset
        ''' typé, sauf celles marquées DatasetVideAttibut.
        ''' </summary>
        Private Function f_DataSets_Planning() As List(Of KeyValuePair(Of String, DataSet))
            Dim l_col As New List(Of KeyValuePair(Of String, DataSet))
            ' Only public instance properties of the planning are considered.
            For Each l_oPropriete As PropertyInfo In _oPlanning.GetType.GetProperties(BindingFlags.Instance Or BindingFlags.Public)
                ' A BaseType check keeps typed datasets that derive directly from DataSet; a
                ' property declared as DataSet itself, or as a class two levels down, is skipped.
                If l_oPropriete.PropertyType.BaseType IsNot GetType(DataSet) Then Continue For
                ' The attribute is looked for on the property only, not inherited.
                If l_oPropriete.IsDefined(GetType(DatasetVideAttibut), False) Then Continue For
                l_col.Add(New KeyValuePair(Of String, DataSet)(l_oPropriete.Name, CType(l_oPropriete.GetValue(_oPlanning, Nothing), DataSet)))
            Next
            ' Sorting by name with an ordinal comparison gives the same section and progress order
            ' on every run, whatever order reflection returns.
            l_col.Sort(Function(a, b) String.CompareOrdinal(a.Key, b.Key))
            Return l_col
        End Function

#End Region

    End Class

End Namespace
