' Shows a read-only summary of one planning: version, creation and change dates with the users
' involved, planning type, entity and task counts, size and source location. The constructor only
' stores the shared bag and the planning, so every control stays empty until Formulaire_Configurer
' is called. That method sets the localized labels and then reads the values from the planning's
' system registry, its datasets and its file or database connection. Escape or the close button
' closes the form, and the source field's side button opens Explorer on the source file's folder.
Imports CalreVo.Data
Imports System.io
Partial Public Class frmInformationsPlanning
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Supplies the localized texts through Local.GetText, which every label and fallback value on
    ''' this form goes through.
    ''' </summary>
    Private _oBag As claBag
    Private _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning

    ''' <summary>
    ''' The form keeps the objects it is given and reads them only when Formulaire_Configurer runs.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning)

        _oBag = p_oBag
        _oPlanning = p_oPlanning

        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Always returns True, and has no error handling, so any exception from loading reaches the
    ''' caller.
    ''' </summary>
    Public Function Formulaire_Configurer()
        ' Localiser must run before Initialiser, because Initialiser overwrites lib_BaseDonnees.Text
        ' depending on the planning mode.
        Formulaire_Localiser()
        Formulaire_Initialiser()
        Return True

    End Function

    Private Sub Formulaire_Localiser()
        ' Each call passes the resource ID, a text key and a French default string.
        lib_Version.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2082", "Version")
        lib_DateCreer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2083", "Créé")
        lib_DateModif.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2084", "Dernière modification")
        lib_DateUpdate.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2085", "Changement de version")
        lib_NBEntites.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2086", "Nbre d'entités")
        lib_NbTaches.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2087", "Nbre de tâches")
        lib_Taille.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2088", "Taille")
        lib_TypePlanning.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2089", "Type de planning")
        ' Both "par" captions share one key, so one translation changes both.
        txt_Util_Modif.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2090", "par")
        txt_Util_Update.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2090", "par")
        lib_version_software.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2940", "En version logicielle")
        lib_BaseDonnees.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2091", "Base de données")
        btn_Fermer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
        ln_Dates.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2092", "Dates")
        ln_Generale.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2093", "Propriétés générales")
        ln_Volumetrie.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2094", "Volumétrie")

    End Sub

    Private Sub Formulaire_Initialiser()
        Dim dsDetail As New DataSet("Infos")
        Dim oUtilisateur As claUser
        ' Fills the size first; for a database it may briefly open the connection.
        Serveur_Charger_Infos_base()

        ' The three dates are shown as the registry stores them, with no formatting.
        txt_Date_Creer.BoxText = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.VSP_INFORMATION, eSousChapitreSysRegistre_Information.VSP_BASE, eCleSysRegistre_Information_Base.VSP_CREE)
        txt_Date_Modif.BoxText = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.VSP_INFORMATION, eSousChapitreSysRegistre_Information.VSP_BASE, eCleSysRegistre_Information_Base.VSP_MODIFIE)
        txt_Date_Update.BoxText = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.VSP_INFORMATION, eSousChapitreSysRegistre_Information.VSP_BASE, eCleSysRegistre_Information_Base.VSP_CHANGEMENT_VERSION)

        ' The registry stores the user in its own key; when Find returns Nothing, "Non défini" is
        ' shown instead of a name.
        oUtilisateur = _oPlanning.Collection_Utilisateur.Find(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.VSP_INFORMATION, eSousChapitreSysRegistre_Information.VSP_BASE, eCleSysRegistre_Information_Base.VSP_MODIFIE_UTILISATEUR))
        If oUtilisateur IsNot Nothing Then
            txt_Util_Modif.BoxText = oUtilisateur.Nom & " " & oUtilisateur.Prenom
        Else
            txt_Util_Modif.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2095", "Non défini")
        End If
        oUtilisateur = _oPlanning.Collection_Utilisateur.Find(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.VSP_INFORMATION, eSousChapitreSysRegistre_Information.VSP_BASE, eCleSysRegistre_Information_Base.VSP_UPDATE_UTILISATEUR))
        If oUtilisateur IsNot Nothing Then
            txt_Util_Update.BoxText = oUtilisateur.Nom & " " & oUtilisateur.Prenom
        Else
            txt_Util_Update.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2095", "Non défini")
        End If
        ' There is no Case Else, so any other type leaves the field as designed.
        Select Case _oPlanning.Type_Planning
            Case eTypePlanning.VSP_TP_INDUSTRIE
                txt_TypePlanning.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2096", "Industrie")
            Case eTypePlanning.VSP_TP_PROJET
                txt_TypePlanning.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1995", "Projet")
            Case eTypePlanning.VSP_TP_SERVICE
                txt_TypePlanning.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1996", "Service")
        End Select
        txt_version_software.BoxText = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.VSP_INFORMATION, eSousChapitreSysRegistre_Information.VSP_BASE, eCleSysRegistre_Information_Base.VSP_VERSION_SOFTWARE)
        txt_Version.BoxText = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.VSP_INFORMATION, eSousChapitreSysRegistre_Information.VSP_BASE, eCleSysRegistre_Information_Base.VSP_VERSION)
        ' Builds a title such as "Propriétés du planning 'Atelier'" from the localized prefix and
        ' the name stored in the registry.
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2097", "Propriétés du planning") & " '" & _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.VSP_INFORMATION, eSousChapitreSysRegistre_Information.VSP_BASE, eCleSysRegistre_Information_Base.VSP_NOM) & "'"
        ' These are the row counts of the loaded tables, assigned to the text boxes through
        ' implicit conversion.
        txt_NBEntites.BoxText = _oPlanning.dsEntite.ENTITE.Rows.Count
        txt_NbTaches.BoxText = _oPlanning.dsTache.TACHE.Rows.Count

        ' In these two modes the side button is hidden, and the box shrinks to its text part with
        ' its right edge kept: Left 100, Width 300 and BoxWidth 250 give Left 150 and Width 250,
        ' so it still ends at 400.
        If _oPlanning.ModeSaisie = eModeSaisie.VSP_MODE_SANS_PROJET Or _oPlanning.ModeSaisie = eModeSaisie.VSP_MODE_BASE_DEMO Then
            txt_BaseDonnees.LbtnVisible = False
            txt_BaseDonnees.Left += txt_BaseDonnees.Width - txt_BaseDonnees.BoxWidth
            txt_BaseDonnees.Width = txt_BaseDonnees.BoxWidth
            ' Shown as host name, a colon, then the path.
            txt_BaseDonnees.BoxText = _oPlanning.FileInfo.HostName & ":" & _oPlanning.FileInfo.FilePath
            lib_BaseDonnees.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2091", "Base de données")
        Else
            txt_BaseDonnees.LbtnVisible = True
            ' A blank or whitespace-only path shows "Nouveau Planning" and gets the same
            ' hide-and-shrink as above, so the Explorer button is never offered without a path.
            If _oPlanning.FileInfo.FilePath.Trim.Length = 0 Then
                txt_BaseDonnees.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1864", "Nouveau Planning")
                txt_BaseDonnees.LbtnVisible = False
                txt_BaseDonnees.Left += txt_BaseDonnees.Width - txt_BaseDonnees.BoxWidth
                txt_BaseDonnees.Width = txt_BaseDonnees.BoxWidth
            Else
                txt_BaseDonnees.BoxText = _oPlanning.FileInfo.FilePath
            End If
            ' Outside the two modes above the caption changes to "Fichier source", which is why
            ' Localiser's text must be set first.
            lib_BaseDonnees.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2098", "Fichier source")
        End If
    End Sub

    ''' <summary>
    ''' Without a connection the size comes from the file length in Ko; with one it comes from the
    ''' server's size_base value, shown with the unit Mo.
    ''' </summary>
    Private Sub Serveur_Charger_Infos_base()
        Dim boFermer As Boolean = False
        Dim Infos As New dsDataInfo0
        Dim dt As DataTable
        Dim dr As DataRow

        If _oPlanning.DataConnection Is Nothing Then
            If _oPlanning.FileInfo.Est_Fichier Then
                Dim infoFichier As New FileInfo(_oPlanning.FileInfo.FilePath)

                ' Divides by 1024 and truncates: 5000 bytes gives 4.88, shown as 4.
                txt_Taille.BoxText = Int(infoFichier.Length / 1024).ToString
                txt_Taille.LabelUnite = "Ko"
            Else
                ' When the source is not a file, the size is 0 and the unit label keeps its
                ' designed text.
                txt_Taille.BoxText = "0"
            End If
        Else
            txt_Taille.LabelUnite = "Mo"
            ' Opens the connection only if it is not ready, and records that, so an existing
            ' connection stays open afterwards.
            If _oPlanning.DataConnection.IsReady = False Then
                _oPlanning.DataConnection.Open()
                boFermer = True
            End If

            ' A failed fill, an empty dataset and an empty first table each show 0.
            If _oPlanning.DataConnection.FillInfosBase(Infos) = False Then
                txt_Taille.BoxText = "0"
            Else
                If Infos.Tables.Count = 0 Then
                    txt_Taille.BoxText = "0"
                Else
                    dt = Infos.Tables(0)
                    If dt.Rows.Count = 0 Then
                        txt_Taille.BoxText = "0"
                    Else
                        dr = dt.Rows(0)
                        ' Reads only the first row; size_base is divided by 1000 and truncated, so
                        ' 2500 shows 2.
                        txt_Taille.BoxText = Int(dr("size_base") / 1000)
                    End If
                End If
            End If

            ' Closes only what this method opened.
            If boFermer Then _oPlanning.DataConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Routes Escape through the close button's handler, so both close the form the same way.
    ''' </summary>
    Private Sub frmInformationsPlanning_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            btn_Fermer_Click(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub btn_Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Uses the displayed text as the path, which in this state is the source file path.
    ''' </summary>
    Private Sub txt_BaseDonnees_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_BaseDonnees.LeftButtonClick
        Dim infoReader As New FileInfo(txt_BaseDonnees.BoxText)
        Dim strDir As String
        strDir = infoReader.DirectoryName
        ' Wraps the folder in double quotes so that a path with spaces reaches Explorer as one
        ' argument.
        Process.Start("explorer", """" & strDir & """")
    End Sub
End Class
