Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Echanges de fichiers avec l'ERP.
    ''' Import : les fichiers import_*.csv du dossier d'import (registre) créent ou mettent à jour
    ''' des tâches. Chaque fichier est un CSV UTF-8 séparé par des points-virgules dont la première
    ''' ligne nomme les colonnes : ID_TACHE_ERP (obligatoire, clé de la tâche) puis les zones à
    ''' reprendre, parmi LIB_TACHE, COD_RESSOURCE, COD_ACTIVITE, QTE_PREVUE, QTE_REALISEE,
    ''' DEGRE_AVANCEMENT, DUREE_PASSAGE_PREVUE, DUREE_REGLAGE_PLANIFIEE, DUREE_PASSAGE_REALISEE,
    ''' DUREE_REGLAGE_REALISEE, DUREE_ARRETS_REALISEE, DATE_DEBUT_TACHE,
    ''' DATE_DEBUT_PLUS_TOT_SAISIE, DATE_FIN_PLUS_TARD_SAISIE, FLAG_TACHE_A_PLANIFIER, MEMO_TACHE,
    ''' COD_ENTITE_1..10, DONNEE_PARAM_1..10, ELEMENT_TECHNIQUE_1..20 (dates yyyy-MM-dd HH:mm ou
    ''' dd/MM/yyyy HH:mm, nombres au point ou à la virgule). Une tâche inconnue est créée (à
    ''' planifier sur la première ressource), une tâche connue mise à jour (sauf verrouillée) ;
    ''' une zone invalide est ignorée et la tâche marquée à contrôler. Le fichier traité part dans
    ''' histo\aaaa.MM.jj-HH.mm ; le déroulement est écrit dans journal.log (dossier du registre).
    ''' Export (à chaque enregistrement) : export_taches.csv (version 1), export_taches_detail.csv
    ''' et export_liens.csv (version 2), export_charge.csv et export_charge_hebdo.csv (charge par
    ''' ressource par jour et par semaine) dans le dossier d'export.
    ''' </summary>
    Public Class claImportExportFichier

#Region "Constantes"

        ''' <summary>
        ''' Directory.GetFiles uses this pattern, and the matching files are then sorted by name
        ''' before any of them is read.
        ''' </summary>
        Public Const MASQUE_IMPORT As String = "import_*.csv"
        ''' <summary>
        ''' The journal is appended in the folder named by the ExportLog_Chemin registry key, which
        ''' is not the import folder, so an import error can be logged even when the import folder
        ''' is missing.
        ''' </summary>
        Public Const FICHIER_JOURNAL As String = "journal.log"
        ''' <summary>
        ''' The same character splits import lines in f_Decouper and joins export fields, and
        ''' f_Texte_Export quotes any exported value that contains it, so the export can be read
        ''' back by the import parser.
        ''' </summary>
        Public Const SEPARATEUR As Char = ";"c
        ''' <summary>
        ''' A file whose header lacks this column is skipped whole. Each row's value is matched
        ''' against the ID_TACHE_ERP column of TACHE to choose between creating and updating a task.
        ''' </summary>
        Public Const COLONNE_CLE As String = "ID_TACHE_ERP"

        ''' <summary>
        ''' Only the fixed-name columns are listed here. The numbered families (COD_ENTITE_n,
        ''' DONNEE_PARAM_n, ELEMENT_TECHNIQUE_n) and the key column are recognised separately, in
        ''' f_Colonne_Connue and in the callers.
        ''' </summary>
        Private Shared ReadOnly _tabColonnesImport() As String = { _
            "LIB_TACHE", "COD_RESSOURCE", "COD_ACTIVITE", "QTE_PREVUE", "QTE_REALISEE", "DEGRE_AVANCEMENT", _
            "DUREE_PASSAGE_PREVUE", "DUREE_REGLAGE_PLANIFIEE", "DUREE_PASSAGE_REALISEE", "DUREE_REGLAGE_REALISEE", _
            "DUREE_ARRETS_REALISEE", "DATE_DEBUT_TACHE", "DATE_DEBUT_PLUS_TOT_SAISIE", "DATE_FIN_PLUS_TARD_SAISIE", _
            "FLAG_TACHE_A_PLANIFIER", "MEMO_TACHE"}
        ''' <summary>
        ''' TryParseExact tries these formats in turn with the invariant culture, so only these
        ''' exact shapes are accepted. A value with a single-digit month or day fails, because MM
        ''' and dd need two digits.
        ''' </summary>
        Private Shared ReadOnly _tabFormatsDate() As String = { _
            "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "dd/MM/yyyy HH:mm:ss", "dd/MM/yyyy HH:mm", "dd/MM/yyyy"}

#End Region

#Region "Variables"

        ''' <summary>
        ''' This bag is passed to every claAppGestionTache created per imported line.
        ''' </summary>
        Private _oBag As claBag
        Private _oPlanning As ClaAppPlanning
        ''' <summary>
        ''' Becomes true only once the import folder exists and holds at least one matching file,
        ''' even if every file then fails.
        ''' </summary>
        Private _blnFichierTrouve As Boolean
        ''' <summary>
        ''' Reset at the start of each lanceImport, and also set by lanceExport when writing fails.
        ''' It accumulates over all files and lines of a run.
        ''' </summary>
        Private _blnErreur As Boolean
        ''' <summary>
        ''' Collects the non-blocking problems of a run: empty files, unknown columns, locked tasks,
        ''' rejected zones and archive failures.
        ''' </summary>
        Private _blnWarning As Boolean
        ' Tâches créées ou modifiées par l'import
        Private _colIdTaches As New List(Of Integer)
        ''' <summary>
        ''' lanceImport does not fill this set, and it stays as it was until
        ''' Maj_Liste_Mise_En_Evidence rebuilds it from _colIdTaches. The OrderItemEvidence comparer
        ''' fixes its order.
        ''' </summary>
        Private _colDernierImport As New SortedSet(Of claItemEvidence)(New OrderItemEvidence)

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' Both references are kept without checks and are used by every import and export method.
        ''' </summary>
        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            _oBag = p_oBag
            _oPlanning = p_oPlanning
        End Sub

#End Region

#Region "Résultat de l'import"

        ''' <summary>
        ''' A false value after lanceImport means either a missing folder, in which case
        ''' ErreurRencontre is true, or an empty one, in which case it is false.
        ''' </summary>
        Public ReadOnly Property FichierTrouver() As Boolean
            Get
                Return _blnFichierTrouve
            End Get
        End Property

        ''' <summary>
        ''' Covers unreadable files, a missing key column or key, failed validation or save, a
        ''' missing import folder, and an export write failure.
        ''' </summary>
        Public ReadOnly Property ErreurRencontre() As Boolean
            Get
                Return _blnErreur
            End Get
        End Property

        ''' <summary>
        ''' True when the run went through but some data was skipped or flagged; the details are in
        ''' the journal when it is enabled.
        ''' </summary>
        Public ReadOnly Property WarningRencontre() As Boolean
            Get
                Return _blnWarning
            End Get
        End Property

        ''' <summary>
        ''' Tâches du dernier import, avec leurs dates (après Maj_Liste_Mise_En_Evidence).
        ''' </summary>
        Public ReadOnly Property ListeTaches_DernierImport() As SortedSet(Of claItemEvidence)
            Get
                ' Each call to Maj_Liste_Mise_En_Evidence replaces this reference, so a caller
                ' that keeps the old set does not see later rebuilds.
                Return _colDernierImport
            End Get
        End Property

        ''' <summary>
        ''' Liste du dernier import refaite avec les tâches importées qui existent encore et leurs
        ''' dates actuelles (après la replanification).
        ''' </summary>
        Public Sub Maj_Liste_Mise_En_Evidence()
            ' A new set is built instead of clearing the old one, so earlier references handed out
            ' by the property stay unchanged.
            _colDernierImport = New SortedSet(Of claItemEvidence)(New OrderItemEvidence)
            ' _colIdTaches holds each imported task once, in the order it was first saved (see the
            ' Contains check in f_Importer_Ligne).
            For Each l_intId As Integer In _colIdTaches
                ' Tasks deleted since the import are not found, return Nothing and are left out of
                ' the set.
                Dim l_oTache As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(l_intId)
                ' The start date is read through the untyped indexer, so a null start arrives as
                ' DBNull instead of raising the strong-typing exception of the typed property.
                If l_oTache IsNot Nothing Then _colDernierImport.Add(New claItemEvidence(l_intId, l_oTache("DATE_DEBUT_TACHE")))
            Next
        End Sub

#End Region

#Region "Import"

        ''' <summary>
        ''' Importe les fichiers import_*.csv du dossier d'import, dans l'ordre de leurs noms ;
        ''' p_blnHistoriser note l'import dans un groupe de l'historique. Vrai si au moins un
        ''' fichier a été traité.
        ''' </summary>
        Public Function lanceImport(Optional ByVal p_blnHistoriser As Boolean = True) As Boolean
            ' All four result fields are reset so that each run reports only its own outcome.
            _blnFichierTrouve = False
            _blnErreur = False
            _blnWarning = False
            _colIdTaches.Clear()

            ' CStr of a missing registry value gives Nothing, which the IsNullOrEmpty test below
            ' treats like an empty path.
            Dim l_strDossier As String = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Import, SysRegistre.eCleSysRegistre_Import.IMPORT_DIRECTORY))
            If String.IsNullOrEmpty(l_strDossier) OrElse Not Directory.Exists(l_strDossier) Then
                _blnErreur = True
                f_Journal("Le dossier d'import '" & l_strDossier & "' n'existe pas.")
                Return False
            End If
            Dim l_tabFichiers() As String = Directory.GetFiles(l_strDossier, MASQUE_IMPORT)
            ' No matching file is not an error: the function returns without a journal line,
            ' without a history group and with FichierTrouver still false.
            If l_tabFichiers.Length = 0 Then Return False
            ' The ordinal, case-insensitive sort compares names character by character, so
            ' import_10.csv is handled before import_2.csv. Zero-padded names keep numeric order.
            Array.Sort(l_tabFichiers, StringComparer.OrdinalIgnoreCase)
            _blnFichierTrouve = True

            ' One history group covers the whole run. f_Historiser records elements only while a
            ' group is open, so with p_blnHistoriser False no task change is recorded unless the
            ' caller already opened a group.
            If p_blnHistoriser Then _oPlanning.Historique.Ajouter_Groupe("Import des éléments de l'ERP", eTypeGroupeHistorique.Standard, eTypeActionGroupeHistorique.Aucune, Nothing, Nothing)
            ' Try/Finally closes the history group even when an exception leaves the file loop.
            Try
                ' The archive folder is computed once, so every file of a run lands in the same
                ' subfolder. Two runs in the same minute share it, and f_Archiver then renames
                ' colliding names.
                Dim l_strHisto As String = Path.Combine(Path.Combine(l_strDossier, "histo"), Now.ToString("yyyy.MM.dd-HH.mm"))
                For Each l_strFichier As String In l_tabFichiers
                    f_Importer_Fichier(l_strFichier)
                    ' Each file is moved after its processing even when it was skipped for a
                    ' missing key column or was empty, so it is not read again on the next run.
                    f_Archiver(l_strFichier, l_strHisto)
                Next
            Finally
                If p_blnHistoriser Then _oPlanning.Historique.Valider_Groupe()
            End Try
            ' The count is the number of distinct tasks saved over all files, not the number of
            ' lines.
            f_Journal("Import terminé : " & _colIdTaches.Count.ToString & " tâche(s) créée(s) ou mise(s) à jour.")
            ' True whenever files were found, even with errors; callers read ErreurRencontre and
            ' WarningRencontre for the outcome.
            Return True
        End Function

        Private Sub f_Importer_Fichier(ByVal p_strFichier As String)
            f_Journal("Import du fichier " & Path.GetFileName(p_strFichier))
            Dim l_tabLignes() As String
            Try
                ' The whole file is read at once with UTF-8, and a byte-order mark written by the
                ' export is taken away by the reader.
                l_tabLignes = File.ReadAllLines(p_strFichier, Encoding.UTF8)
            Catch ex As IOException
                _blnErreur = True
                f_Journal("  Erreur : lecture impossible (" & ex.Message & ")")
                Exit Sub
            End Try
            ' An empty file is only a warning and is still archived by the caller.
            If l_tabLignes.Length = 0 Then
                _blnWarning = True
                f_Journal("  Attention : fichier vide")
                Exit Sub
            End If

            Dim l_tabColonnes() As String = f_Decouper(l_tabLignes(0))
            For i As Integer = 0 To l_tabColonnes.Length - 1
                ' Header names are trimmed and upper-cased, so " id_tache_erp" matches the key
                ' column. Data values keep their case.
                l_tabColonnes(i) = l_tabColonnes(i).Trim.ToUpperInvariant
            Next
            ' Without the key no line can be matched to a task, so the whole file is skipped.
            If Array.IndexOf(l_tabColonnes, COLONNE_CLE) < 0 Then
                _blnErreur = True
                f_Journal("  Erreur : la colonne " & COLONNE_CLE & " est absente, fichier ignoré")
                Exit Sub
            End If
            ' An unknown column gives one warning per file, not per line, and its values are
            ' dropped when the rows are read.
            For Each l_strColonne As String In l_tabColonnes
                If l_strColonne <> COLONNE_CLE AndAlso Not f_Colonne_Connue(l_strColonne) Then
                    _blnWarning = True
                    f_Journal("  Attention : colonne " & l_strColonne & " inconnue, ignorée")
                End If
            Next

            ' Index 0 is the header, and blank lines are skipped without any message.
            For l_intLigne As Integer = 1 To l_tabLignes.Length - 1
                If l_tabLignes(l_intLigne).Trim.Length = 0 Then Continue For
                Dim l_tabValeurs() As String = f_Decouper(l_tabLignes(l_intLigne))
                Dim l_dicValeurs As New Dictionary(Of String, String)
                ' Min limits the loop to the shorter of header and row. A short row leaves its
                ' last columns out of the dictionary, so those zones are not touched at all,
                ' unlike an empty field, which is applied as empty. Fields beyond the header are
                ' dropped.
                For i As Integer = 0 To Math.Min(l_tabColonnes.Length, l_tabValeurs.Length) - 1
                    ' If a header repeats a column name, the later field overwrites the earlier
                    ' one in the dictionary.
                    If f_Colonne_Connue(l_tabColonnes(i)) OrElse l_tabColonnes(i) = COLONNE_CLE Then l_dicValeurs(l_tabColonnes(i)) = l_tabValeurs(i).Trim
                Next
                f_Importer_Ligne(l_intLigne + 1, l_dicValeurs)
            Next
        End Sub

        ''' <summary>
        ''' Crée ou met à jour la tâche d'une ligne.
        ''' </summary>
        Private Sub f_Importer_Ligne(ByVal p_intLigne As Integer, ByVal p_dicValeurs As Dictionary(Of String, String))
            Dim l_strCle As String = Nothing
            ' A row shorter than the key column lacks the key entirely, and an empty key is
            ' treated the same way; both are errors for that line only.
            If Not p_dicValeurs.TryGetValue(COLONNE_CLE, l_strCle) OrElse l_strCle.Length = 0 Then
                _blnErreur = True
                f_Journal("  Erreur ligne " & p_intLigne.ToString & " : identifiant ERP absent")
                Exit Sub
            End If

            Dim l_oGestion As New claAppGestionTache(_oBag, _oPlanning)
            l_oGestion.Active_Evenement_Message = False
            ' Doubling apostrophes keeps a key that contains one inside the filter's string
            ' literal. If several current tasks share the key, the sort on ID_TACHE makes the one
            ' with the lowest number the one updated.
            Dim l_tabExistantes() As DataRow = _oPlanning.dsTache.TACHE.Select(COLONNE_CLE & " = '" & l_strCle.Replace("'", "''") & "'", "ID_TACHE", DataViewRowState.CurrentRows)
            Dim l_blnNouvelle As Boolean = (l_tabExistantes.Length = 0)
            If l_blnNouvelle Then
                ' A new task gets the ERP key and starts unplanned; a COD_RESSOURCE zone applied
                ' later can plan it.
                l_oGestion.Ajouter()
                l_oGestion.Identifiant_ERP = l_strCle
                l_oGestion.Non_Planifier()
            Else
                l_oGestion.Charger(CType(l_tabExistantes(0), dsTache.TACHERow).ID_TACHE, False)
                ' A locked task is left entirely untouched: no zone is applied, it gets no history
                ' element and it is not added to _colIdTaches.
                If l_oGestion.Verrouiller Then
                    _blnWarning = True
                    f_Journal("  Attention ligne " & p_intLigne.ToString & " : la tâche " & l_strCle & " est verrouillée, elle n'est pas mise à jour")
                    Exit Sub
                End If
                ' The modification is recorded before any zone is applied, so the history element
                ' is built from the row as it was before the import. A creation is recorded only
                ' after a successful save.
                f_Historiser(eTypeActionModification.Modification, l_oGestion.Enregistrement)
            End If

            Dim l_blnAControler As Boolean = False
            ' The order matters because some zones change what others mean; for example, the
            ' quantity depends on the resource's cadence (see f_Ordonner).
            For Each l_oValeur As KeyValuePair(Of String, String) In f_Ordonner(p_dicValeurs)
                Dim l_strErreur As String = f_Appliquer(l_oGestion, l_oValeur.Key, l_oValeur.Value)
                ' A rejected zone leaves that field as it was, and the remaining zones of the line
                ' are still applied.
                If l_strErreur.Length > 0 Then
                    l_blnAControler = True
                    _blnWarning = True
                    f_Journal("  Attention ligne " & p_intLigne.ToString & " (" & l_strCle & ") : " & l_strErreur)
                End If
            Next
            ' The flag is rewritten on every import, so a line with no rejected zone clears a flag
            ' set by an earlier import.
            l_oGestion.Enregistrement.SUP_A_CONTROLER = If(l_blnAControler, 1, 0)

            ' Valider runs first and Enregistrer only if it succeeds; on either failure Annuler
            ' drops the changes and the task is neither counted nor listed.
            If Not l_oGestion.Valider() OrElse Not l_oGestion.Enregistrer() Then
                _blnErreur = True
                f_Journal("  Erreur ligne " & p_intLigne.ToString & " (" & l_strCle & ") : " & l_oGestion.Dernier_Message)
                l_oGestion.Annuler()
                Exit Sub
            End If
            If l_blnNouvelle Then f_Historiser(eTypeActionModification.Creation, l_oGestion.Enregistrement)

            ' ModifierTout marks every part of the task as changed. The entry goes to the
            ' planning's ColModifTache with Creation for new tasks, which tells later processing
            ' what was touched by this line.
            Dim l_oModif As New claModifTache(l_oGestion.Identifiant)
            l_oModif.ModifierTout()
            If l_blnNouvelle Then l_oModif.Action = eTypeActionModification.Creation
            _oPlanning.ColModifTache.Add(l_oModif)
            ' The Contains check keeps each task once when the same key appears on several lines
            ' or in several files of a run.
            If Not _colIdTaches.Contains(l_oGestion.Identifiant) Then _colIdTaches.Add(l_oGestion.Identifiant)
            f_Journal("  Ligne " & p_intLigne.ToString & " : tâche " & l_strCle & If(l_blnNouvelle, " créée", " mise à jour") & " (n° " & l_oGestion.Identifiant.ToString & ")")
        End Sub

        ''' <summary>
        ''' La ressource d'abord (elle fixe le calendrier et les cadences), puis l'opération, les
        ''' quantités et les durées, enfin le reste.
        ''' </summary>
        Private Shared Function f_Ordonner(ByVal p_dicValeurs As Dictionary(Of String, String)) As List(Of KeyValuePair(Of String, String))
            ' FLAG_TACHE_A_PLANIFIER comes right after COD_RESSOURCE because a resource change
            ' calls Planifier; a flag of 1 on the same line then moves the task back to unplanned.
            ' For a row with LIB_TACHE, QTE_PREVUE and COD_RESSOURCE, the order becomes
            ' COD_RESSOURCE, QTE_PREVUE, LIB_TACHE.
            Dim l_tabPriorite() As String = {"COD_RESSOURCE", "FLAG_TACHE_A_PLANIFIER", "COD_ACTIVITE", "QTE_PREVUE"}
            Dim l_col As New List(Of KeyValuePair(Of String, String))
            For Each l_strColonne As String In l_tabPriorite
                If p_dicValeurs.ContainsKey(l_strColonne) Then l_col.Add(New KeyValuePair(Of String, String)(l_strColonne, p_dicValeurs(l_strColonne)))
            Next
            ' The remaining zones follow in the dictionary's enumeration order, and the key column
            ' is excluded because it is never applied as a zone.
            For Each l_oValeur As KeyValuePair(Of String, String) In p_dicValeurs
                If l_oValeur.Key <> COLONNE_CLE AndAlso Array.IndexOf(l_tabPriorite, l_oValeur.Key) < 0 Then l_col.Add(l_oValeur)
            Next
            Return l_col
        End Function

        ''' <summary>
        ''' Reprend une zone sur la tâche ; rend "" si elle est reprise, sinon la raison.
        ''' </summary>
        Private Function f_Appliquer(ByVal p_oGestion As claAppGestionTache, ByVal p_strColonne As String, ByVal p_strValeur As String) As String
            Dim l_oNombre As Double
            Dim l_dte As Date
            Dim l_intNumero As Integer
            Select Case p_strColonne
                ' Text zones are taken as given, so an empty value empties the label or the notes.
                Case "LIB_TACHE"
                    p_oGestion.Libelle = p_strValeur
                Case "MEMO_TACHE"
                    p_oGestion.Notes = p_strValeur
                Case "COD_RESSOURCE"
                    ' An empty resource code is ignored: the current resource stays and Planifier
                    ' is not called.
                    If p_strValeur.Length = 0 Then Return String.Empty
                    If Not p_oGestion.ChangeCodeRessource(p_strValeur, False, DialogResult.Yes) Then Return p_oGestion.Dernier_Message
                    ' A successful resource change also plans the task; FLAG_TACHE_A_PLANIFIER,
                    ' applied right after, can undo that.
                    p_oGestion.Planifier()
                Case "FLAG_TACHE_A_PLANIFIER"
                    Dim l_blnAPlanifier As Boolean
                    ' f_Booleen accepts 1/0, O/N, OUI/NON, Y/N, YES/NO, TRUE/FALSE and VRAI/FAUX
                    ' in any case, and an empty value counts as false.
                    If Not f_Booleen(p_strValeur, l_blnAPlanifier) Then Return "valeur '" & p_strValeur & "' invalide pour " & p_strColonne
                    ' A true flag means the task is to be planned, which is the unplanned state,
                    ' hence Non_Planifier.
                    If l_blnAPlanifier Then p_oGestion.Non_Planifier() Else p_oGestion.Planifier()
                Case "COD_ACTIVITE"
                    If Not p_oGestion.ChangeCodeActivite(p_strValeur) Then Return p_oGestion.Dernier_Message
                Case "DATE_DEBUT_TACHE", "DATE_DEBUT_PLUS_TOT_SAISIE", "DATE_FIN_PLUS_TARD_SAISIE"
                    ' An empty date becomes Date.MinValue, which the cases below treat per column.
                    If p_strValeur.Length = 0 Then
                        l_dte = Date.MinValue
                    ElseIf Not Date.TryParseExact(p_strValeur, _tabFormatsDate, CultureInfo.InvariantCulture, DateTimeStyles.None, l_dte) Then
                        Return "date '" & p_strValeur & "' invalide pour " & p_strColonne
                    End If
                    Select Case p_strColonne
                        ' An empty start date is ignored, so the import never clears a task's
                        ' start.
                        Case "DATE_DEBUT_TACHE" : If l_dte <> Date.MinValue Then p_oGestion.Date_Debut_Tache = l_dte
                        ' For the earliest-start and latest-end dates, an empty value passes
                        ' Date.MinValue to the task unchanged.
                        Case "DATE_DEBUT_PLUS_TOT_SAISIE" : p_oGestion.Date_Debut_Plus_Tot_Saisie = l_dte
                        Case Else : p_oGestion.Date_Fin_Plus_Tard_Saisie = l_dte
                    End Select
                Case Else
                    ' 11 is the length of "COD_ENTITE_", so "COD_ENTITE_3" gives entity 3. Only
                    ' numbers 1 to 10 get this far, because f_Colonne_Connue has already filtered
                    ' the columns.
                    If p_strColonne.StartsWith("COD_ENTITE_") AndAlso Integer.TryParse(p_strColonne.Substring(11), l_intNumero) Then
                        ' A non-empty code must exist in ENTITE for that entity number; an empty
                        ' code is passed on to ChangeEntite unchecked.
                        If p_strValeur.Length > 0 AndAlso _oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(l_intNumero, p_strValeur) Is Nothing Then Return "valeur '" & p_strValeur & "' inconnue pour l'entité " & l_intNumero.ToString
                        p_oGestion.ChangeEntite(l_intNumero, p_strValeur)
                    ElseIf p_strColonne.StartsWith("DONNEE_PARAM_") AndAlso Integer.TryParse(p_strColonne.Substring(13), l_intNumero) Then
                        p_oGestion.set_Valeur_Parametrable(l_intNumero, p_strValeur)
                    ElseIf p_strColonne.StartsWith("ELEMENT_TECHNIQUE_") AndAlso Integer.TryParse(p_strColonne.Substring(18), l_intNumero) Then
                        If p_strValeur.Length > 0 AndAlso _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(l_intNumero, p_strValeur) Is Nothing Then Return "valeur '" & p_strValeur & "' inconnue pour l'élément technique " & l_intNumero.ToString
                        p_oGestion.set_Code_Element_Technique(l_intNumero, p_strValeur)
                    Else
                        ' Only the numeric column names reach this branch. An empty value counts
                        ' as 0, and negative numbers are rejected.
                        If Not f_Nombre(p_strValeur, l_oNombre) OrElse l_oNombre < 0 Then Return "nombre '" & p_strValeur & "' invalide pour " & p_strColonne
                        Select Case p_strColonne
                            Case "QTE_PREVUE" : p_oGestion.Quantite_Prevue = l_oNombre
                            Case "QTE_REALISEE" : p_oGestion.Quantite_Realisee = l_oNombre
                            ' Values above 100 are capped, so 120 becomes 100. CShort rounds
                            ' halves to even, so 98.5 gives 98.
                            Case "DEGRE_AVANCEMENT" : p_oGestion.Etat_Avancement = CShort(Math.Min(100, l_oNombre))
                            Case "DUREE_PASSAGE_PREVUE"
                                ' The imposition flag is set together with the value; CInt rounds
                                ' halves to even, so 2.5 gives 2.
                                p_oGestion.Imposer_Duree_Passage_Prevue = True
                                p_oGestion.Duree_Passage_Prevue = CInt(l_oNombre)
                            Case "DUREE_REGLAGE_PLANIFIEE"
                                p_oGestion.Imposer_Duree_Reglage_Prevue = True
                                p_oGestion.Duree_Reglage_Prevue = CInt(l_oNombre)
                            Case "DUREE_PASSAGE_REALISEE" : p_oGestion.Duree_Passage_Realise = CInt(l_oNombre)
                            Case "DUREE_REGLAGE_REALISEE" : p_oGestion.Duree_Reglage_Realise = CInt(l_oNombre)
                            Case "DUREE_ARRETS_REALISEE" : p_oGestion.Duree_Arrets_Realise = CInt(l_oNombre)
                        End Select
                    End If
            End Select
            ' An empty string tells f_Importer_Ligne that the zone was taken, including for column
            ' names that match no case.
            Return String.Empty
        End Function

        Private Shared Function f_Colonne_Connue(ByVal p_strColonne As String) As Boolean
            ' Array.IndexOf compares exactly, which works because header names were upper-cased
            ' before this call.
            If Array.IndexOf(_tabColonnesImport, p_strColonne) >= 0 Then Return True
            Dim l_intNumero As Integer
            ' The number after the prefix must be 1 to 10, so "COD_ENTITE_0" and "COD_ENTITE_11"
            ' are unknown columns.
            If p_strColonne.StartsWith("COD_ENTITE_") AndAlso Integer.TryParse(p_strColonne.Substring(11), l_intNumero) Then Return l_intNumero >= 1 AndAlso l_intNumero <= 10
            If p_strColonne.StartsWith("DONNEE_PARAM_") AndAlso Integer.TryParse(p_strColonne.Substring(13), l_intNumero) Then Return l_intNumero >= 1 AndAlso l_intNumero <= 10
            ' Technical elements allow numbers 1 to 20, unlike the entity and parameter families.
            If p_strColonne.StartsWith("ELEMENT_TECHNIQUE_") AndAlso Integer.TryParse(p_strColonne.Substring(18), l_intNumero) Then Return l_intNumero >= 1 AndAlso l_intNumero <= 20
            Return False
        End Function

        Private Shared Function f_Nombre(ByVal p_strValeur As String, ByRef p_dblValeur As Double) As Boolean
            ' An empty numeric zone counts as 0 instead of failing, so it resets the quantity or
            ' duration.
            If p_strValeur.Length = 0 Then
                p_dblValeur = 0
                Return True
            End If
            ' Replacing commas with dots lets "1,5" read as 1.5. A value with a thousands mark
            ' such as "1.234,5" becomes "1.234.5" and fails.
            Return Double.TryParse(p_strValeur.Replace(","c, "."c), NumberStyles.Float, CultureInfo.InvariantCulture, p_dblValeur)
        End Function

        Private Shared Function f_Booleen(ByVal p_strValeur As String, ByRef p_blnValeur As Boolean) As Boolean
            ' Trim and ToUpperInvariant make " oui " and "Oui" read like "OUI".
            Select Case p_strValeur.Trim.ToUpperInvariant
                Case "1", "O", "OUI", "Y", "YES", "TRUE", "VRAI" : p_blnValeur = True
                Case "0", "N", "NON", "NO", "FALSE", "FAUX", "" : p_blnValeur = False
                Case Else : Return False
            End Select
            Return True
        End Function

        ''' <summary>
        ''' Champs d'une ligne CSV (un champ entre guillemets peut contenir le séparateur, "" y
        ''' vaut un guillemet).
        ''' </summary>
        Private Shared Function f_Decouper(ByVal p_strLigne As String) As String()
            ' For the line a;"b;c";"d""e", the fields are a, b;c and d"e. A quote inside an
            ' unquoted field also toggles quoting and is dropped.
            Dim l_colChamps As New List(Of String)
            Dim l_oChamp As New StringBuilder
            Dim l_blnGuillemets As Boolean = False
            Dim i As Integer = 0
            While i < p_strLigne.Length
                Dim l_c As Char = p_strLigne(i)
                If l_blnGuillemets Then
                    ' A doubled quote inside quotes yields one quote, and the index skips the
                    ' second one.
                    If l_c = """"c AndAlso i + 1 < p_strLigne.Length AndAlso p_strLigne(i + 1) = """"c Then
                        l_oChamp.Append(""""c)
                        i += 1
                    ElseIf l_c = """"c Then
                        l_blnGuillemets = False
                    Else
                        l_oChamp.Append(l_c)
                    End If
                ElseIf l_c = """"c Then
                    l_blnGuillemets = True
                ElseIf l_c = SEPARATEUR Then
                    l_colChamps.Add(l_oChamp.ToString)
                    l_oChamp.Length = 0
                Else
                    l_oChamp.Append(l_c)
                End If
                i += 1
            End While
            ' The last field is always added, so "a;" gives two fields and an empty line gives one
            ' empty field.
            l_colChamps.Add(l_oChamp.ToString)
            Return l_colChamps.ToArray
        End Function

        Private Sub f_Historiser(ByVal p_eAction As eTypeActionModification, ByVal p_oTache As DataRow)
            ' Without an open group nothing is recorded, which is how p_blnHistoriser False turns
            ' history off.
            If Not _oPlanning.Historique.Groupe_En_Cours Then Exit Sub
            Dim l_oElement As New claAppHistorique
            ' The row is handed over as it stands at the time of the call; for a modification that
            ' is before any zone is applied.
            l_oElement.Initialiser(p_eAction, eTypeElementModification.Tache, p_oTache)
            _oPlanning.Historique.Ajouter_Element(l_oElement)
        End Sub

        ''' <summary>
        ''' Range le fichier traité dans le dossier d'historique de l'import.
        ''' </summary>
        Private Sub f_Archiver(ByVal p_strFichier As String, ByVal p_strDossier As String)
            Try
                ' CreateDirectory does nothing if the folder already exists.
                Directory.CreateDirectory(p_strDossier)
                Dim l_strCible As String = Path.Combine(p_strDossier, Path.GetFileName(p_strFichier))
                ' On a name clash, seconds and milliseconds are added before the extension, for
                ' example import_a_07123.csv.
                If File.Exists(l_strCible) Then l_strCible = Path.Combine(p_strDossier, Path.GetFileNameWithoutExtension(p_strFichier) & "_" & Now.ToString("ssfff") & Path.GetExtension(p_strFichier))
                File.Move(p_strFichier, l_strCible)
            Catch ex As IOException
                _blnWarning = True
                f_Journal("  Attention : le fichier n'a pas pu être archivé (" & ex.Message & ")")
            End Try
        End Sub

        ''' <summary>
        ''' Ajoute une ligne datée au journal de l'import quand le registre l'active.
        ''' </summary>
        Private Sub f_Journal(ByVal p_strMessage As String)
            ' With logging disabled in the registry, nothing is written, not even errors.
            If Not CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Import, SysRegistre.eCleSysRegistre_Import.ExportLog_Actif)) Then Exit Sub
            Dim l_strDossier As String = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Import, SysRegistre.eCleSysRegistre_Import.ExportLog_Chemin))
            If String.IsNullOrEmpty(l_strDossier) Then Exit Sub
            Try
                Directory.CreateDirectory(l_strDossier)
                ' Each message gets a timestamp and two spaces, and the file is appended, never
                ' truncated.
                File.AppendAllText(Path.Combine(l_strDossier, FICHIER_JOURNAL), Now.ToString("dd/MM/yyyy HH:mm:ss") & "  " & p_strMessage & Environment.NewLine, Encoding.UTF8)
            Catch ex As IOException
                ' Journal indisponible : l'import continue
            End Try
        End Sub

#End Region

#Region "Export automatique"

        ''' <summary>
        ''' Export automatique fait à chaque enregistrement du planning, si la configuration
        ''' l'active : version 1 (tâches), version 2 (tâches en détail et liens), charge par
        ''' ressource et par jour et par semaine. Faux si rien n'est écrit ou si le dossier refuse
        ''' l'écriture (ErreurRencontre, l'enregistrement du planning reste fait).
        ''' </summary>
        Public Function lanceExport() As Boolean
            ' Every export depends on this master switch; when it is off the function returns
            ' False without touching ErreurRencontre.
            If Not CBool(f_Registre_Export(SysRegistre.eCleSysRegistre_Export.Activer)) Then Return False
            Dim l_strDossier As String = CStr(f_Registre_Export(SysRegistre.eCleSysRegistre_Export.Repertoire))
            If String.IsNullOrEmpty(l_strDossier) Then Return False
            Dim l_blnEcrit As Boolean = False
            Try
                ' The folder is created if needed, so only the path and access rights must be
                ' valid.
                Directory.CreateDirectory(l_strDossier)
                ' Each export has its own switch, and l_blnEcrit is true as soon as one of them
                ' has written.
                If CBool(f_Registre_Export(SysRegistre.eCleSysRegistre_Export.Activer_Version_1)) Then
                    f_Exporter_Taches(Path.Combine(l_strDossier, "export_taches.csv"), False)
                    l_blnEcrit = True
                End If
                If CBool(f_Registre_Export(SysRegistre.eCleSysRegistre_Export.Activer_Version_2)) Then
                    f_Exporter_Taches(Path.Combine(l_strDossier, "export_taches_detail.csv"), True)
                    f_Exporter_Liens(Path.Combine(l_strDossier, "export_liens.csv"))
                    l_blnEcrit = True
                End If
                If CBool(f_Registre_Export(SysRegistre.eCleSysRegistre_Export.Activer_Charge)) Then
                    f_Exporter_Charge(l_strDossier)
                    l_blnEcrit = True
                End If
            Catch l_oErreur As Exception When TypeOf l_oErreur Is IOException OrElse TypeOf l_oErreur Is UnauthorizedAccessException
                _blnErreur = True
                Return False
            End Try
            ' False with no error means every sub-export switch was off.
            Return l_blnEcrit
        End Function

        Private Function f_Registre_Export(ByVal p_eCle As SysRegistre.eCleSysRegistre_Export) As Object
            Return _oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Export, p_eCle)
        End Function

        Private Sub f_Exporter_Taches(ByVal p_strFichier As String, ByVal p_blnDetail As Boolean)
            ' Version 1 writes these six columns, and the detail version appends eight more. The
            ' names are also used to read each row's values.
            Dim l_tabColonnes As New List(Of String)(New String() {"ID_TACHE_ERP", "ID_TACHE", "COD_RESSOURCE", "DATE_DEBUT_TACHE", "DATE_FIN_TACHE", "FLAG_TACHE_A_PLANIFIER"})
            If p_blnDetail Then l_tabColonnes.AddRange(New String() {"LIB_TACHE", "COD_ACTIVITE", "QTE_PREVUE", "QTE_REALISEE", "DEGRE_AVANCEMENT", "DUREE_TACHE_PLANIFIEE", "FLAG_TACHE_VERROUILLEE", "NUM_ALERTE_TACHE"})
            Dim l_oTexte As New StringBuilder
            l_oTexte.AppendLine(String.Join(SEPARATEUR, l_tabColonnes.ToArray))
            ' All current tasks are exported, sorted by ID_TACHE. Values are read by column name,
            ' so a null becomes an empty field through f_Texte_Export.
            For Each l_oTache As dsTache.TACHERow In _oPlanning.dsTache.TACHE.Select("", "ID_TACHE", DataViewRowState.CurrentRows)
                Dim l_colValeurs As New List(Of String)
                For Each l_strColonne As String In l_tabColonnes
                    l_colValeurs.Add(f_Texte_Export(l_oTache(l_strColonne)))
                Next
                l_oTexte.AppendLine(String.Join(SEPARATEUR, l_colValeurs.ToArray))
            Next
            ' Each export replaces the previous file, written in UTF-8 with a byte-order mark.
            File.WriteAllText(p_strFichier, l_oTexte.ToString, Encoding.UTF8)
        End Sub

        Private Sub f_Exporter_Liens(ByVal p_strFichier As String)
            Dim l_oTexte As New StringBuilder
            l_oTexte.AppendLine(String.Join(SEPARATEUR, New String() {"ID_TACHE_SOURCE", "ID_TACHE_ERP_SOURCE", "ID_TACHE_DESTINATION", "ID_TACHE_ERP_DESTINATION", "TYPE_LIEN", "DUREE_LIEN"}))
            ' Links are sorted by source and then destination, and each side's ERP key is looked
            ' up through f_Erp.
            For Each l_oLien As dsLien.LIENRow In _oPlanning.dsLien.LIEN.Select("", "ID_TACHE_SOURCE, ID_TACHE_DESTINATION", DataViewRowState.CurrentRows)
                l_oTexte.AppendLine(String.Join(SEPARATEUR, New String() {l_oLien.ID_TACHE_SOURCE.ToString, f_Erp(l_oLien.ID_TACHE_SOURCE), _
                    l_oLien.ID_TACHE_DESTINATION.ToString, f_Erp(l_oLien.ID_TACHE_DESTINATION), l_oLien.TYPE_LIEN.ToString, f_Texte_Export(l_oLien("DUREE_LIEN"))}))
            Next
            File.WriteAllText(p_strFichier, l_oTexte.ToString, Encoding.UTF8)
        End Sub

        Private Function f_Erp(ByVal p_intTache As Integer) As String
            Dim l_oTache As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(p_intTache)
            ' A link to a task missing from TACHE gets an empty ERP key instead of raising.
            Return If(l_oTache Is Nothing, String.Empty, f_Texte_Export(l_oTache("ID_TACHE_ERP")))
        End Function

        ''' <summary>
        ''' Charge (minutes de travail planifiées) de chaque ressource entre le début et la fin
        ''' d'export (base : tâches, année ou semaine en cours, décalées de n semaines) :
        ''' export_charge.csv par jour, export_charge_hebdo.csv par semaine (lundi).
        ''' </summary>
        Private Sub f_Exporter_Charge(ByVal p_strDossier As String)
            Dim l_colTaches As New List(Of dsTache.TACHERow)
            ' Only planned tasks with a resource and both dates count toward the load.
            For Each l_oTache As dsTache.TACHERow In _oPlanning.dsTache.TACHE.Select("FLAG_TACHE_A_PLANIFIER = False AND COD_RESSOURCE IS NOT NULL AND DATE_DEBUT_TACHE IS NOT NULL AND DATE_FIN_TACHE IS NOT NULL", "", DataViewRowState.CurrentRows)
                l_colTaches.Add(l_oTache)
            Next
            ' The period runs from l_dteDebut included to l_dteFin excluded, and each end is
            ' chosen on its own.
            Dim l_dteDebut As Date = f_Base_Charge(True, l_colTaches)
            Dim l_dteFin As Date = f_Base_Charge(False, l_colTaches)

            Dim l_oJours As New StringBuilder
            Dim l_oSemaines As New StringBuilder
            l_oJours.AppendLine("COD_RESSOURCE" & SEPARATEUR & "DATE" & SEPARATEUR & "CHARGE_MINUTES")
            l_oSemaines.AppendLine("COD_RESSOURCE" & SEPARATEUR & "SEMAINE" & SEPARATEUR & "CHARGE_MINUTES")
            ' Resources come in ORDRE then code order, and each one gets a line for every day of
            ' the period, even with zero load.
            For Each l_oRessource As dsRessource.RESSOURCERow In _oPlanning.dsRessource.RESSOURCE.Select("", "ORDRE, COD_RESSOURCE", DataViewRowState.CurrentRows)
                ' A resource with no calendar passes an empty calendar code to
                ' f_Minutes_Travaillees.
                Dim l_strCalendrier As String = If(l_oRessource.IsCOD_CALENDRIERNull, String.Empty, l_oRessource.COD_CALENDRIER)
                Dim l_dicSemaines As New SortedDictionary(Of Date, Integer)
                Dim l_dteJour As Date = l_dteDebut
                ' If the end does not fall after the start, no day line is written for any
                ' resource.
                While l_dteJour < l_dteFin
                    Dim l_intCharge As Integer = 0
                    For Each l_oTache As dsTache.TACHERow In l_colTaches
                        If l_oTache.COD_RESSOURCE <> l_oRessource.COD_RESSOURCE Then Continue For
                        ' The task is clipped to the day from midnight to the next midnight; a
                        ' task from 22:00 to 02:00 gives two hours to each of the two days it
                        ' spans.
                        Dim l_dteDebutPart As Date = If(l_oTache.DATE_DEBUT_TACHE > l_dteJour, l_oTache.DATE_DEBUT_TACHE, l_dteJour)
                        Dim l_dteFinPart As Date = If(l_oTache.DATE_FIN_TACHE < l_dteJour.AddDays(1), l_oTache.DATE_FIN_TACHE, l_dteJour.AddDays(1))
                        ' Tasks that do not overlap the day are passed as well, and their clipped
                        ' start is then at or after their clipped end.
                        l_intCharge += claAppGestionTache.f_Minutes_Travaillees(_oPlanning, l_strCalendrier, l_dteDebutPart, l_dteFinPart)
                    Next
                    l_oJours.AppendLine(l_oRessource.COD_RESSOURCE & SEPARATEUR & l_dteJour.ToString("yyyy-MM-dd") & SEPARATEUR & l_intCharge.ToString)
                    ' DayOfWeek runs from Sunday = 0, so (d + 6) Mod 7 counts the days since
                    ' Monday: Sunday goes back 6 days, Monday 0 and Wednesday 2.
                    Dim l_dteLundi As Date = l_dteJour.AddDays(-((CInt(l_dteJour.DayOfWeek) + 6) Mod 7))
                    ' Each day's load is added to its Monday; the first and last weeks count only
                    ' the days inside the period.
                    l_dicSemaines(l_dteLundi) = If(l_dicSemaines.ContainsKey(l_dteLundi), l_dicSemaines(l_dteLundi), 0) + l_intCharge
                    l_dteJour = l_dteJour.AddDays(1)
                End While
                ' The SortedDictionary writes the weeks in ascending date order.
                For Each l_oSemaine As KeyValuePair(Of Date, Integer) In l_dicSemaines
                    l_oSemaines.AppendLine(l_oRessource.COD_RESSOURCE & SEPARATEUR & l_oSemaine.Key.ToString("yyyy-MM-dd") & SEPARATEUR & l_oSemaine.Value.ToString)
                Next
            Next
            ' Both files are written only after every resource is done, replacing any earlier
            ' ones.
            File.WriteAllText(Path.Combine(p_strDossier, "export_charge.csv"), l_oJours.ToString, Encoding.UTF8)
            File.WriteAllText(Path.Combine(p_strDossier, "export_charge_hebdo.csv"), l_oSemaines.ToString, Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' Début (p_blnDebut) ou fin de la période de charge exportée.
        ''' </summary>
        Private Function f_Base_Charge(ByVal p_blnDebut As Boolean, ByVal p_colTaches As List(Of dsTache.TACHERow)) As Date
            ' The start and the end each have their own base and week offset in the registry.
            Dim l_eBase As eBaseCharge = CType(CInt(f_Registre_Export(If(p_blnDebut, SysRegistre.eCleSysRegistre_Export.Base_Debut_Charge, SysRegistre.eCleSysRegistre_Export.Base_Fin_Charge))), eBaseCharge)
            Dim l_intSemaines As Integer = CInt(f_Registre_Export(If(p_blnDebut, SysRegistre.eCleSysRegistre_Export.Decalage_Debut_Charge, SysRegistre.eCleSysRegistre_Export.Decalage_Fin_Charge)))
            Dim l_dteBase As Date
            Select Case l_eBase
                Case eBaseCharge.Base_Annee
                    ' With the year base, the period is the whole current year: the start is 1
                    ' January and the end, which is excluded, is 1 January of the next year.
                    l_dteBase = New Date(Today.Year + If(p_blnDebut, 0, 1), 1, 1)
                Case eBaseCharge.Base_Semaine
                    ' With the week base, the start is this week's Monday and the end the next
                    ' Monday.
                    l_dteBase = Today.AddDays(-((CInt(Today.DayOfWeek) + 6) Mod 7)).AddDays(If(p_blnDebut, 0, 7))
                Case Else
                    l_dteBase = Today
                    ' Otherwise the period runs from the midnight of the earliest task start to
                    ' the day after the latest task end. With no task, both ends are today, so the
                    ' period is empty unless the offsets widen it.
                    If p_colTaches.Count > 0 Then l_dteBase = If(p_blnDebut, p_colTaches.Min(Function(t) t.DATE_DEBUT_TACHE).Date, p_colTaches.Max(Function(t) t.DATE_FIN_TACHE).Date.AddDays(1))
            End Select
            ' The offset moves the start back and the end forward by whole weeks; for example, the
            ' week base with 2 weeks on each side covers 5 weeks.
            Return l_dteBase.AddDays(7 * If(p_blnDebut, -l_intSemaines, l_intSemaines))
        End Function

        Private Shared Function f_Texte_Export(ByVal p_oValeur As Object) As String
            ' A missing or null value becomes an empty field, which f_Nombre reads back as 0.
            If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return String.Empty
            ' Dates use the invariant yyyy-MM-dd HH:mm form, which is one of the formats the
            ' import accepts.
            If TypeOf p_oValeur Is Date Then Return CDate(p_oValeur).ToString("yyyy-MM-dd HH:mm", CultureInfo.InvariantCulture)
            ' Booleans become 1 or 0, both values f_Booleen accepts.
            If TypeOf p_oValeur Is Boolean Then Return If(CBool(p_oValeur), "1", "0")
            Dim l_strTexte As String = Convert.ToString(p_oValeur, CultureInfo.InvariantCulture)
            ' Text containing the separator or a quote is wrapped in quotes with inner quotes
            ' doubled, the form f_Decouper reads back.
            If l_strTexte.IndexOf(SEPARATEUR) >= 0 OrElse l_strTexte.IndexOf(""""c) >= 0 Then l_strTexte = """" & l_strTexte.Replace("""", """""") & """"
            Return l_strTexte
        End Function

#End Region

    End Class

End Namespace
