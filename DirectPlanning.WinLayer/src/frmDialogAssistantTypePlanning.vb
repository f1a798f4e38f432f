Imports DirectPlanning.AppLayer
Imports CalreVo.Kernel.Localisation

''' <summary>
''' Dialog that changes the current plan's type: Type_Planning is written only after
''' Controle_Changement_Type accepts the choice, and only then is the dialog closed with
''' DialogResult.OK.
''' </summary>
Public Class frmDialogAssistantTypePlanning

#Region "declarations"

    'Variable locale pour stocker la reference de l'objet DirectPlanning2
    Private _obag As claBag

    'Objet Planning
    Private _oPlanning As ClaAppPlanning

#End Region

#Region "Constructeur"

    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As ClaAppPlanning)

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().


        ' On mémorise la référence de l'objet DirectPlanning2
        _obag = p_oBag
        _oPlanning = p_oPlanning

        Formulaire_Initialiser()
        Formulaire_Localiser()
    End Sub

#End Region

#Region "Constructions du formulaire"

    Private Sub frmDialogAssistantTypePlanning_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.SuspendLayout()

        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath
        'Construction dynamique du chemin => ampute les coins
        myPath.AddLine(0, 0, Me.Width, 0)
        ' The 120-pixel square gives corner arcs of radius 60; on the 750-wide form the top-right
        ' arc spans x 630 to 750.
        myPath.AddArc(New Rectangle(Me.Width - 120, 0, 120, 120), -90, 90)
        myPath.AddLine(Me.Width, 0, Me.Width, Me.Height)
        myPath.AddLine(Me.Width - 120, Me.Height, 120, Me.Height)
        myPath.AddArc(New Rectangle(0, Me.Height - 120, 120, 120), 90, 90)
        myPath.AddLine(0, 0, Me.Height, 0)
        'modification de l'image de base du formulaire
        Dim gx As Graphics = Graphics.FromImage(Me.BackgroundImage)
        ' This draws onto the BackgroundImage object itself, so the image must be set;
        ' Graphics.FromImage throws on Nothing or on an indexed-pixel image.
        Using oPen As New Pen(Brushes.Black, 2)
            gx.DrawPath(oPen, myPath)
        End Using
        gx.DrawImage(Me.BackgroundImage, New Point(0, 0))
        gx.Dispose()
        'On assigne la nouvelle région à notre formulaire
        Me.Region = New Region(myPath)

        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)


        'Il ne reste pus qu'à libérer les ressources
        myPath.Dispose()

        ' Reactive la mise en page du formulaire
        Me.ResumeLayout(False)
    End Sub

    Private Sub Formulaire_Initialiser()

        '-- Activation de la fonctionnalité type planning en fonction du type de licence
        Me.f_ConfigureRadios()

    End Sub

    Private Sub Formulaire_Localiser()

        btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
        btnOuvrir.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1962", "Ouvrir ce planning")
        Me.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1994", "Choix du type de planning")
        Label4.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1994", "Choix du type de planning")
        lbl_Selection_Etape_1.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1856", "Quel type de planning désirez-vous créer ?")
        rdo_Option_Type_Industrie.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1857", "Un planning de type « Industrie ».")
        rdo_Option_Type_Projet.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1858", "Un planning de type « Projet ».")
        rdo_Option_Type_Service.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1859", "Un planning de type « Service ».")

    End Sub

#End Region

#Region "Activation des options de type de planning en fonction du type de licence"

    'Permet de sélectionner le bon radiobouton
    'selon que la licence existe, ainsi que le type de planning acquis
    Private Sub f_ConfigureRadios()
        Dim sReserve As String = ""
        Dim soffre As String = String.Empty

        ' Offers other than Projet and Service leave all three choices enabled and soffre empty,
        ' which hides lbl_Informations.
        Select Case _obag.Licence.Global.Type_Offre
            Case eTypeOffre.Projet
                '-- Le planning industriel est indisponible
                rdo_Option_Type_Industrie.Enabled = False

                soffre = _obag.Local.GetText(My.Resources.ID_RES, "_#1995", "Projet")

            Case eTypeOffre.Service
                '-- Les deux plannings industriel et projet sont indisponibles
                rdo_Option_Type_Industrie.Enabled = False
                rdo_Option_Type_Projet.Enabled = False

                soffre = _obag.Local.GetText(My.Resources.ID_RES, "_#1996", "Service")

        End Select

        '-- Récupération du type de planning du planning courant
        Dim eType As eTypePlanning = _oPlanning.Controle_Type_Courant(sReserve)
        '-- Affectation du libellé d'information
        If soffre.Trim.Length > 0 Then lbl_Informations.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1997", "Ayant acquis une licence de type '%1', la migration vers les types de planning supérieurs n'est pas disponible", soffre) Else lbl_Informations.Visible = False

        ' When the licence refuses the current type, every choice and btnOuvrir are disabled, so
        ' only Annuler or Escape can close the dialog.
        Dim bMode_Temps_Transition As Boolean = _oPlanning.SysRegistre.Mode_Temps_Transition
        If Not _obag.Licence.Autoriser_TypePlanning(eType, bMode_Temps_Transition) Then
            '-- Désactivation de l'ensemble des choix de planning (comportement lié à l'ancienne licence)
            rdo_Option_Type_Industrie.Enabled = False
            rdo_Option_Type_Projet.Enabled = False
            rdo_Option_Type_Service.Enabled = False
            btnOuvrir.Enabled = False
        End If

        '-- Sélection du radio bouton en fonction du type de planning dérivé de la licence
        If eType = eTypePlanning.Industrie Then
            ' These restrictions add to the licence ones above; a choice disabled there is never
            ' re-enabled here.
            rdo_Option_Type_Service.Enabled = False
            rdo_Option_Type_Projet.Enabled = False
            ' A choice is checked only when it is still enabled.
            If rdo_Option_Type_Industrie.Enabled Then rdo_Option_Type_Industrie.Checked = True
        ElseIf eType = eTypePlanning.Projet Then
            rdo_Option_Type_Service.Enabled = False
            If rdo_Option_Type_Projet.Enabled Then rdo_Option_Type_Projet.Checked = True
        Else
            ' For any other current type, the choices keep whatever the licence left enabled.
            If rdo_Option_Type_Service.Enabled Then rdo_Option_Type_Service.Checked = True
        End If
    End Sub

#End Region

#Region "Gestion des actions utilisateur"

    Private Sub btnOuvrir_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles btnOuvrir.Click
        ' When Controle_Changement_Type refuses, the dialog stays open and Type_Planning is left
        ' unchanged.
        If rdo_Option_Type_Industrie.Checked = True Then
            If _oPlanning.Controle_Changement_Type(eTypePlanning.Industrie) Then
                _oPlanning.Type_Planning = eTypePlanning.Industrie
            Else : Exit Sub
            End If
        ElseIf rdo_Option_Type_Projet.Checked = True Then
            If _oPlanning.Controle_Changement_Type(eTypePlanning.Projet) Then
                _oPlanning.Type_Planning = eTypePlanning.Projet
            Else : Exit Sub
            End If
        ElseIf rdo_Option_Type_Service.Checked = True Then
            If _oPlanning.Controle_Changement_Type(eTypePlanning.Service) Then
                _oPlanning.Type_Planning = eTypePlanning.Service
            Else : Exit Sub
            End If
        Else
            ' Reached only when no choice is checked.
            MessageBox.Show(_obag.Local.GetText(My.Resources.ID_RES, "_#1998", "Vous devez choisir un type de planning pour valider"), _
                                "DirectPlanning 2", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' The caller of ShowDialog reads this value: OK means Type_Planning has been changed.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnAnnuler_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles btnAnnuler.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmDialogAssistantTypePlanning_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is True in the designer, so Escape reaches the form even when a child control
        ' has focus.
        If e.KeyCode = Keys.Escape Then
            'toujours passer par ce type d'appel dans un evenement du formulaire pour
            'ne laisser aucun evenement se declencher. Si le declenchement est fait par un controle
            'de type btnannuler, c'est le DialogResult.cancel qui est est focee dans l'evenement click du btnannuler
            'tandis que le formulaire se charge de la fermeture
            btnAnnuler_Click(Me, EventArgs.Empty)
        End If
    End Sub

#End Region

End Class
