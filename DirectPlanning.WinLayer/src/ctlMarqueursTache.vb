Imports System.ComponentModel
Public Class ctlMarqueursTache
    Private _blnGestionHorizontale As Boolean
    Private _intNbMarqueursActif As Integer
    ''' <summary>
    ''' Marker arrays are indexed 1 to 5. Slot 0 is never read by the properties, and NbMarqueurs
    ''' skips it.
    ''' </summary>
    Private _MarqueurActif() As Boolean
    '****************************************************************************
    'Activer 5 marqueurs boules
    '****************************************************************************
    Private _MarqueurInactifVisible() As Boolean
    '****************************************************************************
    'Activer 5 marqueurs boules
    '****************************************************************************
    Private _MarqueurBrush() As Brush
    Private _tabEtat() As Short
    Private _InactiveBrush As Brush
    Private _InvisiblePen As Pen
    Private _VisiblePen As Pen
    Private _ToolTip As ToolTip
    Private _blnReadOnly As Boolean
    Private _padMarges As Padding
    Private _sizMarqueur As Size
    Private _blnAfficheLabel As Boolean
    Private _shtLargeurLabel As Short
    '****************************************************************************
    'Evènements Click sur marqueur boule
    '**************************************************************************** 
    Public Event ClickMarqueur(ByVal sender As Object, ByVal e As EventClickMarqueurTache)
    Public Property Label_Texte() As Object
        Get
            Label_Texte = lbl_Marqueur.Text
        End Get
        Set(ByVal Value As Object)
            lbl_Marqueur.Text = CType(Value, String)
        End Set
    End Property
    Public Property Marqueur_Horizontaux() As Boolean
        Get
            Marqueur_Horizontaux = _blnGestionHorizontale
        End Get
        Set(ByVal Value As Boolean)
            _blnGestionHorizontale = Value
            ' Changing layout properties repositions all markers at once.
            f_PositionneControle()
        End Set
    End Property
    ''' <summary>
    ''' This is hidden from the designer so the indexed value is not serialized into form code.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Default Public Property MarqueurActif(ByVal p_Idx_Marqueur As Integer) As Boolean
        Get
            ' Outside 1 to 5, reads return False and writes are ignored.
            If p_Idx_Marqueur > 0 AndAlso p_Idx_Marqueur < 6 Then
                MarqueurActif = _MarqueurActif(p_Idx_Marqueur)
            Else
                MarqueurActif = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If p_Idx_Marqueur > 0 AndAlso p_Idx_Marqueur < 6 Then
                _MarqueurActif(p_Idx_Marqueur) = Value
            End If
        End Set
    End Property
    Public Property MarqueurInactifVisible(ByVal p_Idx_Marqueur As Integer) As Boolean
        Get
            If p_Idx_Marqueur > 0 AndAlso p_Idx_Marqueur < 6 Then
                MarqueurInactifVisible = _MarqueurInactifVisible(p_Idx_Marqueur)
            Else
                MarqueurInactifVisible = False
            End If

        End Get
        Set(ByVal Value As Boolean)
            If p_Idx_Marqueur > 0 AndAlso p_Idx_Marqueur < 6 Then
                _MarqueurInactifVisible(p_Idx_Marqueur) = Value
            End If
        End Set
    End Property
    Public Property MarqueurBrush(ByVal p_Idx_Marqueur As Integer) As Brush
        Get
            If p_Idx_Marqueur > 0 AndAlso p_Idx_Marqueur < 6 Then
                MarqueurBrush = _MarqueurBrush(p_Idx_Marqueur)
            Else
                ' An out-of-range index yields a white brush instead of throwing.
                MarqueurBrush = Brushes.White
            End If

        End Get
        Set(ByVal Value As Brush)
            If p_Idx_Marqueur > 0 AndAlso p_Idx_Marqueur < 6 Then
                _MarqueurBrush(p_Idx_Marqueur) = Value
            End If
        End Set
    End Property
    Public Property [ReadOnly]() As Boolean
        Get
            [ReadOnly] = _blnReadOnly
        End Get
        Set(ByVal Value As Boolean)
            _blnReadOnly = Value
        End Set
    End Property
    Public Property Marges() As Padding
        Get
            Marges = _padMarges
        End Get
        Set(ByVal Value As Padding)
            _padMarges = Value
            f_PositionneControle()
        End Set
    End Property
    Public Property TailleMarqueur() As Size
        Get
            TailleMarqueur = _sizMarqueur
        End Get
        Set(ByVal Value As Size)
            _sizMarqueur = Value
            f_PositionneControle()
        End Set
    End Property
    Public Property Affiche_Label() As Boolean
        Get
            Affiche_Label = _blnAfficheLabel
        End Get
        Set(ByVal Value As Boolean)
            _blnAfficheLabel = Value
            f_PositionneControle()
        End Set
    End Property
    Public Property Largeur_Label() As Short
        Get
            Largeur_Label = _shtLargeurLabel
        End Get
        Set(ByVal Value As Short)
            _shtLargeurLabel = Value
            ' -1 leaves the label auto-sized. Any other value fixes its width. Setting -1
            ' afterwards does not turn AutoSize back on.
            If _shtLargeurLabel <> -1 Then
                lbl_Marqueur.AutoSize = False
                lbl_Marqueur.Width = Value
            End If
            f_PositionneControle()
        End Set
    End Property
    '************************************************************************
    'Charger
    'Retour: bool
    'True si tout c'est bien passé
    'False si pb. 
    'But: Charge initialement le contrôle 
    'Prérequis: Toutes les propriétés initialisées si C/S 
    'en C/C, toutes ces propriétés sont initialisées par défaut 
    'dans la methode sous_class_process_wm_create
    'Date de dernière modif      Nature de la modification
    'de la fonction              (créa, pb résolu, ...)
    'le 05/03/2001               créa
    '**************************************************************************
    Function Charger() As Boolean
        ' This always reports success.
        Return True
    End Function
    '************************************************************************
    'SetToolTipMarqueur
    'Retour: néant
    'Paramètres entrée / sortie :
    'p_idx_marqueur : marqueur sur lequel mettre un tooltip
    'p_tooltiptext : texte du tooltip
    'But: Permet de créer un tooltip sur un marqueur
    'Prérequis: Le marqueur doit être créé avant 
    '*************************************************************************
    Public Sub SetToolTipMarqueur(ByVal p_idx_marqueur As Integer, _
                                  ByVal p_tooltiptext As String)

        Dim pic_marqueur As PictureBox
        pic_marqueur = get_Marqueur(p_idx_marqueur)
        If Not pic_marqueur Is Nothing Then
            _ToolTip.SetToolTip(pic_marqueur, p_tooltiptext)
        End If
    End Sub
    Function NbMarqueurs() As Integer
        Dim nbMarq, i As Integer
        nbMarq = 0
        ' Counts active markers among indices 1 and up.
        For i = 1 To _MarqueurActif.Length - 1
            If _MarqueurActif(i) Then nbMarq += 1
        Next
        NbMarqueurs = nbMarq
    End Function
    '************************************************************************
    'f_Action_Click_Marqueur
    'Retour: néant
    'Paramètres entrée / sortie :
    'p_Idx_Marqueur: Indice du marqueur cliqué 
    'But: Lance la sub event qui traîte l'action à faire lorsque 
    'l'on click alors qu'un marqueur 
    'Prérequis: Le marqueur doit être cliqué 
    'methode sous_class_process_wm_create
    'Date de dernière modif      Nature de la modification
    'de la fonction              (créa, pb résolu, ...)
    'le 06/03/2001                créa
    '*************************************************************************
    Private Sub f_Action_Click_Marqueur(ByVal p_Idx_Marqueur As Integer)
        ' Only active markers raise ClickMarqueur. Clicks on inactive ones are ignored.
        If _MarqueurActif(p_Idx_Marqueur) Then
            RaiseEvent ClickMarqueur(Me, New EventClickMarqueurTache(CShort(p_Idx_Marqueur)))
        End If
    End Sub
    Private Function get_Marqueur(ByVal p_Indice As Integer) As PictureBox
        Dim pic_cour As PictureBox
        'Cast de la sortie ctl --> Pic
        pic_cour = CType(Me.Controls("pic_Marqueur_" & p_Indice), PictureBox)
        ' Markers are found by name, so an index outside 1 to 5 returns Nothing rather than
        ' throwing. Callers such as SetToolTipMarqueur must check for it.
        Return pic_cour
    End Function
    Private Sub pic_Marqueur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            pic_Marqueur_1.Click, pic_Marqueur_2.Click, pic_Marqueur_3.Click, _
            pic_Marqueur_4.Click, pic_Marqueur_5.Click        ' traitement du click sur la Cellule d un marqueur
        'On valide pour ne pas perdre une modif
        If Not Me.ParentForm.ActiveControl Is Nothing Then
            CType(Me.ParentForm, frmDetailTache).ValidateChildren()
        End If
        ' The designer sets each marker's Tag to "1" to "5", so the Tag is the marker index.
        ' Renaming or retagging a marker breaks both click and paint.
        Me.f_Action_Click_Marqueur(CType(CType(sender, PictureBox).Tag, Integer))
    End Sub
    '************************************************************************
    'f_Paint_Marqueur
    'Retour: néant
    'Paramètres entrée / sortie :
    'p_Idx_Marqueur: Indice du marqueur a repeindre 
    'g : élément graphique utilisé pour redessiner
    'But: Repeint les marqueurs dans les différents cas d'utilisation 
    'Prérequis: Le marqueur doit être créé avant, ainsi que toutes 
    'les variables globales nécessaires 
    'methode sous_class_process_wm_create
    'Date de dernière modif          Nature de la modification
    'de la fonction              (créa, pb résolu, ...)
    'le 06/03/2001               créa
    '**************************************************************************
    Private Sub f_Paint_Marqueur(ByVal g As Graphics, _
            ByVal p_Idx_Marqueur As Integer)
        ' An inactive marker, or one with no brush, is painted with the inactive brush; its own
        ' brush is kept for when it is active again. Its BackColor is also cleared so the
        ' designer's red does not show through.
        If Not _MarqueurActif(p_Idx_Marqueur) OrElse _MarqueurBrush(p_Idx_Marqueur) Is Nothing Then
            get_Marqueur(p_Idx_Marqueur).BackColor = Color.Transparent
            g.FillRectangle(_InactiveBrush, _
            get_Marqueur(p_Idx_Marqueur).ClientRectangle)
        ElseIf Not _MarqueurInactifVisible(p_Idx_Marqueur) Then
            Dim rc As Rectangle = get_Marqueur(p_Idx_Marqueur).ClientRectangle
            ' DrawRectangle covers Width + 1 pixels. Shrinking by one keeps the right and bottom
            ' edges inside the box, so a 20x20 marker is outlined from 0 to 19.
            rc.Width -= 1
            rc.Height -= 1
            ' A transparent control paints the box with its parent's colour. This branch therefore
            ' needs Parent to be set.
            If Me.BackColor = Color.Transparent Then
                Using brFond As New SolidBrush(Me.Parent.BackColor)
                    g.FillRectangle(brFond, get_Marqueur(p_Idx_Marqueur).ClientRectangle)
                End Using
            Else
                Using brFond As New SolidBrush(Me.BackColor)
                    g.FillRectangle(brFond, get_Marqueur(p_Idx_Marqueur).ClientRectangle)
                End Using
            End If
            g.DrawRectangle(_InvisiblePen, rc)
        Else
            g.FillRectangle(_MarqueurBrush(p_Idx_Marqueur), _
            get_Marqueur(p_Idx_Marqueur).ClientRectangle)
            Dim rc As Rectangle = get_Marqueur(p_Idx_Marqueur).ClientRectangle
            rc.Width -= 1
            rc.Height -= 1
            g.DrawRectangle(_VisiblePen, rc)
        End If
    End Sub
    Private Sub f_PositionneControle()
        Dim intPosition As Integer = 0
        ' Horizontal layout places the label first, then the markers, and each step adds a right
        ' margin. For example, with Left 4, Right 2, a 40-wide label and 20-wide markers, the
        ' markers sit at 46, 68, 90, 112 and 134, and the width becomes 156.
        If _blnGestionHorizontale Then
            intPosition = _padMarges.Left
            If Not _blnAfficheLabel Then
                lbl_Marqueur.Visible = False
            Else
                lbl_Marqueur.Visible = True
                lbl_Marqueur.Left = _padMarges.Left
                intPosition += lbl_Marqueur.Width + _padMarges.Right
            End If
            For i As Integer = 1 To 5
                Me.Controls("pic_Marqueur_" & i).Left = intPosition
                Me.Controls("pic_Marqueur_" & i).Size = _sizMarqueur
                intPosition += _sizMarqueur.Width + _padMarges.Right

            Next
            ' The control is resized to fit, including one trailing margin.
            Me.Width = intPosition
        Else
            intPosition = _padMarges.Top
            ' Vertical layout never shows the label.
            lbl_Marqueur.Visible = False
            For i As Integer = 1 To 5
                Me.Controls("pic_Marqueur_" & i).Left = _padMarges.Left
                Me.Controls("pic_Marqueur_" & i).Top = intPosition
                Me.Controls("pic_Marqueur_" & i).Size = _sizMarqueur
                intPosition += _sizMarqueur.Height + _padMarges.Bottom
            Next
            Me.Height = intPosition
        End If
    End Sub
    Private Sub pic_Marqueur_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
            Handles pic_Marqueur_1.Paint, pic_Marqueur_2.Paint, pic_Marqueur_3.Paint, pic_Marqueur_4.Paint, pic_Marqueur_5.Paint
        f_Paint_Marqueur(e.Graphics, CType(CType(sender, PictureBox).Tag, Integer))
    End Sub
End Class
''' <summary>
''' Carries the 1-based index of the clicked marker.
''' </summary>
Public Class EventClickMarqueurTache
    Inherits EventArgs
    Public Num_Marqueur As Integer
    Sub New(ByVal p_Num_Marqueur As Short)
        Num_Marqueur = p_Num_Marqueur
    End Sub
End Class
