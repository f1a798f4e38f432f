' Holds the startup and crash-handling layer of the main window, the event-argument types it
' raises, and an XML model of a holiday calendar. claWinMain takes the shared bag at construction.
' Initialiser_Application reads the command line and pushes localized texts into shared control
' properties. Unhandled and UI-thread exceptions go to one handler that logs the error, offers a
' planning backup and ends the process. The calendar classes are shaped for XmlSerializer: a root
' with a header, a group list and a day list, each reached through lookup and add/update helpers
' keyed by integer ids.
Option Explicit On
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.IO
Imports CalreVo.Controls

#Region "Notifications de la Forme MAIN"

''' <summary>
''' Carries a timestamp and up to three texts for a notification; the two extra texts are optional,
''' so callers with a single message pass only the first.
''' </summary>
Public Class EventNotification
    Inherits EventArgs
    Public dteNotification As DateTime
    Public strNotification, strNotification1, strNotification2 As String
    Public Sub New(ByVal p_dteNotification As DateTime, ByVal p_strNotification As String, _
                   Optional ByVal p_strNotification1 As String = "", _
                   Optional ByVal p_strNotification2 As String = "")
        dteNotification = p_dteNotification
        strNotification = p_strNotification
        strNotification1 = p_strNotification1
        strNotification2 = p_strNotification2
    End Sub

End Class

''' <summary>
''' Wraps one eTabEtat value so a status change can travel as standard event arguments.
''' </summary>
Public Class EventStatut
    Inherits System.EventArgs    ' Signal statut changed
    Public eStatut As eTabEtat
    Public Sub New(ByVal p_eStatut As eTabEtat)
        eStatut = p_eStatut
    End Sub
End Class

Public Class EventBoolean
    Inherits System.EventArgs
    Public bBool As Boolean
    Public Sub New(ByVal p_Bool As Boolean)
        bBool = p_Bool
    End Sub
End Class

Public Class EventMiseEnEvidence
    Inherits System.EventArgs
    Public _intCodeControle As eMiseEnEvidence
    Public Sub New(ByVal p_intCodeControle As eMiseEnEvidence)
        Me._intCodeControle = p_intCodeControle
    End Sub
End Class

#End Region

''' <summary>
''' Application-level helper for the main window: it keeps the shared bag and its localization
''' object, and gathers startup and error handling above the business and GUI layers.
''' </summary>
Public Class claWinMain
    Private _oBag As claBag
    ''' <summary>
    ''' Cached from the bag at construction, so every GetText call below goes through the same
    ''' localization object.
    ''' </summary>
    Private _oLocal As CalreVo.Kernel.ClaLocalisation

#Region "Propriétés"
    ' Le chemin du fichier à passer en argument via la ligne de commande
    Private _Argument_Fichier As String = "" ' ex : /P:c:\toto.dpl2
#End Region

    ' // -------------------------------------------------------------------------------------
    ' // Constructeur
    ' // -------------------------------------------------------------------------------------
    Public Sub New(ByVal p_oBag As claBag)
        _oBag = p_oBag
        _oLocal = _oBag.Local
    End Sub

    ''' <summary>
    ''' Filled by f_Lire_ArgumentLigneCommande during Initialiser_Application, so it keeps its
    ''' initial value if read before that call; a /P: prefix is stored as typed.
    ''' </summary>
    Public Property Argument_Fichier() As String
        Get
            Return _Argument_Fichier
        End Get
        Set(ByVal value As String)
            _Argument_Fichier = value
        End Set
    End Property
    ' // -------------------------------------------------------------------------------------
    ' // Initialiser l'application
    ' // -------------------------------------------------------------------------------------
    Public Function Initialiser_Application() As Boolean

        ' Traiter les arguments passés en ligne de commandes
        f_Lire_ArgumentLigneCommande()


        ' Les textes de localisations de VSTextBox sont utilisés à tous les niveaux,
        ' y compris au bas niveau.
        ' On les "transfère" de la couche application (ici) vers les couches inférieures
        ' ainsi BLL et GUI n'ont pas à connaitre les ressources APP
        f_Init_Textes_recurents()

        ' Always reports success; neither step returns a status, so a failure can only surface as
        ' an exception.
        Return True
    End Function

    ' // -------------------------------------------------------------------------------------
    ' // Traitement global des erreurs non capturées
    ' // -------------------------------------------------------------------------------------
    Public Sub OnUnhandledException(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        ' DirectCast throws when ExceptionObject is not an Exception; that failure, and anything
        ' else escaping, lands in the Catch, which falls back to a raw message box.
        Try
            OnApplicationError(DirectCast(e.ExceptionObject, Exception))
        Catch exAll As Exception
            MessageBox.Show("Unhandled Exception Catch Failed : " & exAll.ToString, "Fatal error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Hooked to UI-thread exceptions and passed straight through, without the extra guard
    ''' OnUnhandledException adds.
    ''' </summary>
    Public Sub OnThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        OnApplicationError(e.Exception)
    End Sub
    ''' <summary>
    ''' Single crash path: it stops the licence session, builds the report form and writes the
    ''' exception to a timestamped log. If a planning is open, it ends the planning's session, saves
    ''' an error backup, closes the planning without saving and offers to attach the backup. It then
    ''' shows the report and closes the main form.
    ''' </summary>
    Public Sub OnApplicationError(ByVal ex As Exception)
        Dim bEnd As Boolean = False
        Dim FormErr As frmErreur = Nothing

        ' On cesse la temporisation du planning afin que le planning ne soit pas transmis
        ' en l'état, mais uniquement via le dialogue de signalement d'erreur.
        Try
            ' Wrapped in its own empty Catch, so a licence client failure never blocks the report
            ' below.
            If _oBag.Licence.ClientVLS IsNot Nothing Then _
                _oBag.Licence.ClientVLS.Arreter_Session()
        Catch
            ' On fait ce qu'on peut, c'est secondaire
        End Try

        Try
            ' Set before any other step, so the Finally ends the process on every path, whether
            ' the report succeeds or the inner Catch runs.
            bEnd = True
            FormErr = New frmErreur(frmMain.DefInstance.Bag)
            FormErr.AppName = "DirectPlanning 2"
            FormErr.SupportEmail = "support@vendor.example"
            FormErr.Formulaire_Configurer(ex)
            ' sauvegardes
            Dim strDPLBackup As String
            ' The log name carries the time to the second as year.month.day-hour.minute.second,
            ' under the roaming application data folder; File.CreateText overwrites, so two
            ' crashes in the same second share one file.
            strDPLBackup = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Example Vendor\DirectPlanning 2\Crash-log." & Now.ToString("yyyy.MM.dd-HH.mm.ss") & ".txt"
            ' Le dossier du journal manque sur un profil neuf
            Directory.CreateDirectory(Path.GetDirectoryName(strDPLBackup))
            ' Written and closed before the planning is touched, so the exception text is on disk
            ' even if the planning steps below throw.
            Dim w As StreamWriter = File.CreateText(strDPLBackup)
            w.Write(ex.ToString)
            w.Flush()
            w.Close()
            ' Without an open planning there is no backup to save or offer, and the report is
            ' shown with the exception alone.
            If frmMain.DefInstance IsNot Nothing AndAlso frmMain.DefInstance.Planning IsNot Nothing Then
                ' le planning n'est plus accessible (zombie), l'erreur ayant provoqué cassé la synchro
                frmMain.DefInstance.Planning.Lock.Termine_Session(True, ex.ToString)
                ' The log path variable is reused to hold the path returned by the backup save;
                ' that path is what gets attached if the user agrees.
                strDPLBackup = frmMain.DefInstance.Planning.Enregistrer_BackupErreur
                ' Fermeture du planning sans sauvegarde (cf: NE PAS écraser le fichier changé dans le repository
                ' avec une version partielle du planning et NE PAS le remettre en UnLock sans avoir vérifier)
                frmMain.DefInstance.Planning_Fermer(True, True)

                Dim msg As String = frmMain.DefInstance.Bag.Local.GetText( _
                    My.Resources.ID_RES, "_#3290", _
                    "Voulez-vous nous envoyer la sauvegarde de votre planning ?%/(Ceci va nous permettre de mieux comprendre l'origine de cette erreur.)", {})
                Dim msgTitle As String = frmMain.DefInstance.Bag.Local.GetText( _
                    My.Resources.ID_RES, "_#3291", _
                    "Envoi de votre planning", {})

                ' Only Yes adds the backup file to the report; No leaves the report without it.
                If MessageBox.Show(msg, msgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    FormErr.AddFile(strDPLBackup)
                End If
            End If

            ' Modal, so the main form is closed only after the user dismisses the report.
            FormErr.ShowDialog()
            If frmMain.DefInstance IsNot Nothing Then
                frmMain.DefInstance.Close()
                ' Close a déjà libéré la fenêtre principale : DefInstance vaut alors Nothing
                If frmMain.DefInstance IsNot Nothing Then frmMain.DefInstance.Dispose()
            End If
        Catch exInException As Exception
            Try
                ' Shows both the handler's own failure, marked (2), and the original exception,
                ' marked (1), because the report form may not exist at this point.
                MessageBox.Show("Application Fatal error : (2) " & exInException.ToString & Environment.NewLine & "(1) " & ex.ToString, "Fatal error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                bEnd = True
            End Try
        Finally
            ' Disposed on every path, including when the form was built but a later step threw.
            If FormErr IsNot Nothing Then FormErr.Dispose()
            ' End terminates the process immediately, skipping the normal shutdown events.
            If bEnd Then End
        End Try
    End Sub

#Region "Private Methods"

#Region "Gestion des arguments passés directement à DPL"
    ' // -------------------------------------------------------------------------------------
    ' // Lire les arguments passés en ligne de commandes
    ' // -------------------------------------------------------------------------------------
    Private Sub f_Lire_ArgumentLigneCommande()
        ' Every argument is checked and the last match wins: for "a.dpl2 /p:c:\x" the stored value
        ' is "/p:c:\x", prefix included. The extension test is case-sensitive, so "A.DPL2" is
        ' ignored; the /P: test is case-insensitive through ToUpper.
        For Each cmdArgument As String In My.Application.CommandLineArgs
            If cmdArgument.EndsWith(".dpl2") Or cmdArgument.EndsWith(".mdpl2") Then ' On a passé un nom de fichier
                _Argument_Fichier = cmdArgument
            ElseIf cmdArgument.ToUpper.StartsWith("/P:") Then ' On a passé un chemin
                _Argument_Fichier = cmdArgument
            End If
        Next
    End Sub

#End Region

    ' // -------------------------------------------------------------------------------------
    ' // Passer les textes récurents de l'application aux classes qui en ont besoin
    ' // -------------------------------------------------------------------------------------
    Private Sub f_Init_Textes_recurents()

        ' VSPlanning local

        ' Libellés Sxx

        _oBag.GlobalInfo.Text_ReadOnly = _oLocal.GetText(My.Resources.ID_RES, "_#1160", "Lecture seule", {})
        ' Key _#0622 is also the third letter label passed to SetFontText in Localiser_NotePad, so
        ' one translation change affects both.
        _oBag.GlobalInfo.Text_S_Semaine = _oLocal.GetText(My.Resources.ID_RES, "_#0622", "S", {})

        ' Textes requis par les contrôles VSTextBox
        VSTextBox.Msg_IncorrectValue = _oLocal.GetText(My.Resources.ID_RES, "_#2899", "Valeur incorrecte.", {})
        ' These are assigned on the class, not on an instance, so every control of that type
        ' shares them. The %1 and %2 placeholders stay in the text, since GetText receives no
        ' arguments here.
        VSTextBox.Msg_MinMax = _oLocal.GetText(My.Resources.ID_RES, "_#2900", "La valeur doit être comprise entre %1 et %2.", {})
        VSTextBox.Msg_Copy = _oLocal.GetText(My.Resources.ID_RES, "_#1048", "Copier", {})
        VSTextBox.Msg_Overflow = _oLocal.GetText(My.Resources.ID_RES, "_#2901", "Le texte est trop long pour être affiché", {})

        ' Textes requis par le contrôle VSUniteTextBox
        VSUniteTextBox.Msg_IncorrectValue = _oLocal.GetText(My.Resources.ID_RES, "_#2899", "Valeur incorrecte.", {})
        ' VSUniteTextBox has its own shared members, so it receives separate copies from the same
        ' keys as VSTextBox; a key change updates both.
        VSUniteTextBox.Msg_MinMax = _oLocal.GetText(My.Resources.ID_RES, "_#2900", "La valeur doit être comprise entre %1 et %2.", {})
        VSUniteTextBox.Msg_Copy = _oLocal.GetText(My.Resources.ID_RES, "_#1048", "Copier", {})
        VSUniteTextBox.Msg_IncorrectDuree = _oLocal.GetText(My.Resources.ID_RES, "_#2927", "Valeur incorrecte. Veuillez saisir au format Heures - Minutes.", {})

        VSEmailTextBox.Msg_IncorrectEmail = _oLocal.GetText(My.Resources.ID_RES, "_#2902", "Adresse email incorrecte.", {})

        ' Textes requis par les contrôles VSDateTimeBox
        VSDateTimeBox.Msg_IncorrectValue = _oLocal.GetText(My.Resources.ID_RES, "_#2903", "Date incorrecte.", {})
        VSDateTimeBox.Msg_MinMax = _oLocal.GetText(My.Resources.ID_RES, "_#2904", "La date doit être comprise entre le %1 et le %2.", {})

        ' Textes requis par les contrôles VSPhoneTextBox
        VSPhoneTextBox.Txt_Indicatifs = _oLocal.GetText(My.Resources.ID_RES, "_#2905", "Indicatifs", {})

    End Sub

    ''' <summary>
    ''' Localizes only the notepad passed in, unlike the shared texts above, so it has to be called
    ''' for each notepad instance.
    ''' </summary>
    Public Sub Localiser_NotePad(ByVal p_NotePad As CalreVo.Controls.VSNotePad)
        p_NotePad.SetToolTip(CalreVo.Controls.VSNotePad.eVSNotePadControl.ButtonStyle, _oLocal.GetText(My.Resources.ID_RES, "_#1161", "Modifier le style", {}))
        p_NotePad.SetToolTip(CalreVo.Controls.VSNotePad.eVSNotePadControl.ButtonBold, _oLocal.GetText(My.Resources.ID_RES, "_#1162", "Mettre le texte sélectionné en gras", {}))
        p_NotePad.SetToolTip(CalreVo.Controls.VSNotePad.eVSNotePadControl.ButtonItalic, _oLocal.GetText(My.Resources.ID_RES, "_#1163", "Mettre le texte sélectionné en italique", {}))
        p_NotePad.SetToolTip(CalreVo.Controls.VSNotePad.eVSNotePadControl.ButtonUnderline, _oLocal.GetText(My.Resources.ID_RES, "_#1164", "Souligner", {}))
        p_NotePad.SetToolTip(CalreVo.Controls.VSNotePad.eVSNotePadControl.ButtonHighlight, _oLocal.GetText(My.Resources.ID_RES, "_#1165", "Modifier la couleur de surbrillance", {}))
        p_NotePad.SetToolTip(CalreVo.Controls.VSNotePad.eVSNotePadControl.ButtonForeColor, _oLocal.GetText(My.Resources.ID_RES, "_#1166", "Modifier la couleur du texte", {}))
        p_NotePad.SetToolTip(CalreVo.Controls.VSNotePad.eVSNotePadControl.ButtonBullets, _oLocal.GetText(My.Resources.ID_RES, "_#1167", "Liste à puces", {}))
        p_NotePad.SetToolTip(CalreVo.Controls.VSNotePad.eVSNotePadControl.ButtonCopy, _oLocal.GetText(My.Resources.ID_RES, "_#1048", "Copier", {}))
        p_NotePad.SetToolTip(CalreVo.Controls.VSNotePad.eVSNotePadControl.ButtonCut, _oLocal.GetText(My.Resources.ID_RES, "_#0564", "Couper", {}))
        p_NotePad.SetToolTip(CalreVo.Controls.VSNotePad.eVSNotePadControl.ButtonPaste, _oLocal.GetText(My.Resources.ID_RES, "_#1168", "Coller", {}))
        p_NotePad.SetToolTip(CalreVo.Controls.VSNotePad.eVSNotePadControl.ButtonDelete, _oLocal.GetText(My.Resources.ID_RES, "_#1169", "Supprimer", {}))
        p_NotePad.SetToolTip(CalreVo.Controls.VSNotePad.eVSNotePadControl.ButtonHyperlink, _oLocal.GetText(My.Resources.ID_RES, "_#1170", "Insérer un lien vers un ou plusieurs fichiers", {}))
        ' The three letters from keys _#1171, _#1172 and _#0622 are passed to SetFontText in that
        ' order.
        p_NotePad.SetFontText(_oLocal.GetText(My.Resources.ID_RES, "_#1171", "G", {}), _oLocal.GetText(My.Resources.ID_RES, "_#1172", "I", {}), _oLocal.GetText(My.Resources.ID_RES, "_#0622", "S", {}))
        p_NotePad.SetStyleText(_oLocal.GetText(My.Resources.ID_RES, "_#1173", "Style", {}), _oLocal.GetText(My.Resources.ID_RES, "_#0919", "Normal", {}), _oLocal.GetText(My.Resources.ID_RES, "_#1174", "Titre", {}))
    End Sub

#End Region
End Class

#Region "Model XML Calendrier"
''' <summary>
''' Root of the holiday calendar XML: a Declaration element, then Groups of Group elements and Days
''' of Day elements. XmlSerializer uses the public parameterless constructor and public properties
''' and ignores ISerializable, so the serialization constructor and empty GetObjectData play no part
''' in XML reading or writing.
''' </summary>
<Serializable(),
 XmlRoot(ElementName:="Holidays", DataType:="", IsNullable:=False)> _
Public Class claXMLCalendrier
    Implements ISerializable

    <XmlElement("Declaration")> Public Property Entete() As claXmlCalendrierEntete
    <XmlArrayItem("Group"), XmlArray("Groups")> Public Property Liste_Groupes() As List(Of claXmlGroupe)
    <XmlArrayItem("Day"), XmlArray("Days")> Public Property Liste_Jours() As List(Of claXMLCalendrierJourFerie)

    ''' <summary>
    ''' Leaves all three properties Nothing, unlike the public constructor.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    End Sub
    ''' <summary>
    ''' Creates the header and both lists up front, so callers and the serializer can add items
    ''' without null checks.
    ''' </summary>
    Public Sub New()

        Liste_Groupes = New List(Of claXmlGroupe)
        Liste_Jours = New List(Of claXMLCalendrierJourFerie)
        Entete = New claXmlCalendrierEntete

    End Sub

#Region "Méthodes d'accés au projet"

    ' // -------------------------------------------------------------------------------------
    ' // Lire la liste des groupes 
    ' // -------------------------------------------------------------------------------------
    Public Function get_Groupes() As SortedList(Of Integer, String)
        Dim slMenus As New SortedList(Of Integer, String)

        ' SortedList.Add throws ArgumentException on a repeated key. A list loaded from XML
        ' bypasses Add_Groupe, so two groups with the same IntId make this throw. Otherwise the
        ' result is ordered by id.
        For Each item As claXmlGroupe In Liste_Groupes
            slMenus.Add(item.IntId, item.StrLibelle)
        Next

        Return slMenus
    End Function
    ' // -------------------------------------------------------------------------------------
    ' // Affecter un groupe 
    ' // -------------------------------------------------------------------------------------
    Public Sub Set_Groupes(ByVal p_id As Integer, ByVal p_Libelle As String)
        ' Updates every group carrying that id; an unknown id changes nothing and reports nothing.
        For Each item As claXmlGroupe In Liste_Groupes
            If item.IntId = p_id Then
                item.StrLibelle = p_Libelle
            End If
        Next
    End Sub
    ' // -------------------------------------------------------------------------------------
    ' // Ajouter un groupe
    ' // -------------------------------------------------------------------------------------
    Public Sub Add_Groupe(ByVal p_id As Integer, ByVal p_Libelle As String)


        Dim blnExiste As Boolean = False
        ' The scan continues after a match; an existing id turns the call into a silent no-op, and
        ' that group's label is not updated.
        For Each item As claXmlGroupe In Liste_Groupes
            If item.IntId = p_id Then
                blnExiste = True
            End If
        Next
        If Not blnExiste Then
            Liste_Groupes.Add(New claXmlGroupe(p_id, p_Libelle))
        End If

    End Sub
    ' // -------------------------------------------------------------------------------------
    ' // Lire la liste des GROUPE X JOURS FERIE
    ' // -------------------------------------------------------------------------------------
    Public Function get_Jours() As SortedList(Of Integer, claXMLCalendrierJourFerie)
        Dim slJours As New SortedList(Of Integer, claXMLCalendrierJourFerie)

        ' Id is a String, but the key is Integer, so each Id is converted and must hold a number;
        ' duplicate ids throw as in get_Groupes. The values are the list's own objects, so edits
        ' through them change the calendar.
        For Each item As claXMLCalendrierJourFerie In Liste_Jours
            slJours.Add(item.Id, item)
        Next

        Return slJours
    End Function
    ' // -------------------------------------------------------------------------------------
    ' // Affecter un JOUR FERIE
    ' // -------------------------------------------------------------------------------------
    Public Sub set_Jour(ByVal p_id As Integer, ByRef p_Jour As claXMLCalendrierJourFerie)
        For Each item As claXMLCalendrierJourFerie In Liste_Jours
            ' The match uses p_id, yet Id is then overwritten from p_Jour, so this can renumber a
            ' day. p_Jour is only read, despite being ByRef.
            If item.Id = p_id Then
                item.Id = p_Jour.Id
                item.Checked = p_Jour.Checked
                item.Date = p_Jour.Date
                item.Designation = p_Jour.Designation
                item.Id_Group = p_Jour.Id_Group
            End If
        Next
    End Sub
    ' // -------------------------------------------------------------------------------------
    ' // Ajouter un JOUR FERIE
    ' // -------------------------------------------------------------------------------------
    Public Sub Add_Jour(ByVal p_id As Integer, ByRef p_Jour As claXMLCalendrierJourFerie)

        Dim blnExiste As Boolean = False
        For Each item As claXMLCalendrierJourFerie In Liste_Jours
            ' The duplicate check uses p_id, not p_Jour.Id, so mismatched arguments can add a day
            ' whose Id already exists. The object itself is stored, so later changes to p_Jour
            ' show in the list.
            If item.Id = p_id Then
                blnExiste = True
            End If
        Next
        If Not blnExiste Then
            Liste_Jours.Add(p_Jour)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Declared only to satisfy ISerializable; it adds no data.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

    End Sub
End Class


''' <summary>
''' One Day element, with all five values as XML attributes. No constructor is declared, so the
''' implicit parameterless one serves XmlSerializer, and the text properties stay Nothing until set.
''' </summary>
Public Class claXMLCalendrierJourFerie
    Implements ISerializable

    <XmlAttribute("Id")> _
    Public Property Id() As String
    <XmlAttribute("Designation")> _
    Public Property Designation() As String
    ''' <summary>
    ''' Bracketed because Date is a Visual Basic keyword; the XML attribute name is still Date.
    ''' </summary>
    <XmlAttribute("Date")> _
    Public Property [Date]() As Date
    <XmlAttribute("Group")> _
    Public Property Id_Group() As Integer
    <XmlAttribute("Checked")> _
    Public Property Checked() As Boolean


    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

    End Sub

  
End Class

''' <summary>
''' The Declaration element; the constructor gives both texts a non-Nothing value and sets the year
''' to zero before anything is read or assigned.
''' </summary>
Public Class claXmlCalendrierEntete
    Implements ISerializable

    <XmlAttribute("Country")> _
    Public Property StrPays() As String
    <XmlAttribute("Designation")> _
    Public Property StrDesignation() As String
    <XmlAttribute("Year")> _
    Public Property IntAnnee() As Integer

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

    End Sub

    Public Sub New()
        StrPays = String.Empty
        StrDesignation = String.Empty
        IntAnnee = 0
    End Sub

End Class

''' <summary>
''' One Group element. The parameterless constructor exists for XmlSerializer, and the two-argument
''' one is used by Add_Groupe.
''' </summary>
Public Class claXmlGroupe
    Implements ISerializable

    <XmlAttribute("Id")> _
    Public Property IntId() As Integer
    <XmlAttribute("Designation")> _
    Public Property StrLibelle() As String


    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

    End Sub

    Public Sub New()

    End Sub
    Public Sub New(ByVal p_intId As Integer, ByVal p_strLibelle As String)
        Me.IntId = p_intId
        Me.StrLibelle = p_strLibelle
    End Sub
End Class

#End Region
