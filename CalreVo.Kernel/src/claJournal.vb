Imports System.IO

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Journal de trace : chaque ligne est datée et ajoutée au fichier du journal ; le chrono
    ''' mesure le temps écoulé depuis son départ et depuis la mesure précédente.
    ''' </summary>
    Public Class claJournal

#Region " Déclarations "

        Private _strFichier As String
        Private _oChrono As New Stopwatch
        Private _lngDerniereMesure As Long

        ' Plusieurs fenêtres peuvent écrire en même temps
        Private ReadOnly _oVerrou As New Object

#End Region

#Region " Constructeur "

        ''' <summary>
        ''' p_strFichier : fichier du journal (un nom sans dossier va dans le dossier temporaire) ;
        ''' p_blnAjouter à False repart d'un journal vide.
        ''' </summary>
        Public Sub New(ByVal p_strFichier As String, ByVal p_blnAjouter As Boolean)
            If Path.IsPathRooted(p_strFichier) Then
                _strFichier = p_strFichier
            Else
                _strFichier = Path.Combine(Path.GetTempPath(), p_strFichier)
            End If
            If Not p_blnAjouter AndAlso File.Exists(_strFichier) Then File.Delete(_strFichier)
        End Sub

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Ajoute une ligne datée.
        ''' </summary>
        Public Sub AjouterInfo(ByVal p_strTexte As String)
            SyncLock _oVerrou
                File.AppendAllText(_strFichier, String.Concat(Now.ToString("yyyy-MM-dd HH:mm:ss.fff"), " ", p_strTexte, ControlChars.CrLf))
            End SyncLock
        End Sub

        ''' <summary>
        ''' (Re)démarre le chrono à zéro et trace p_strTexte.
        ''' </summary>
        Public Sub StartChrono(ByVal p_strTexte As String)
            _oChrono.Restart()
            _lngDerniereMesure = 0
            AjouterInfo(p_strTexte & " [chrono 0 ms]")
        End Sub

        ''' <summary>
        ''' Trace p_strTexte avec le temps total du chrono et celui depuis la mesure précédente.
        ''' Un chrono arrêté repart.
        ''' </summary>
        Public Sub AjouterChrono(ByVal p_strTexte As String)
            If Not _oChrono.IsRunning Then _oChrono.Start()
            f_Mesurer(p_strTexte)
        End Sub

        ''' <summary>
        ''' Trace la dernière mesure et arrête le chrono.
        ''' </summary>
        Public Sub StopChrono(ByVal p_strTexte As String)
            f_Mesurer(p_strTexte)
            _oChrono.Stop()
        End Sub

        ''' <summary>
        ''' Arrête le chrono et le remet à zéro.
        ''' </summary>
        Public Sub ResetChrono()
            _oChrono.Reset()
            _lngDerniereMesure = 0
        End Sub

        ''' <summary>
        ''' Affiche le contenu du journal dans une fenêtre.
        ''' </summary>
        Public Sub AfficherJournal()
            Dim l_frmJournal As New Form
            Dim l_txtJournal As New TextBox

            l_txtJournal.Multiline = True
            l_txtJournal.ReadOnly = True
            l_txtJournal.ScrollBars = ScrollBars.Both
            l_txtJournal.WordWrap = False
            l_txtJournal.Dock = DockStyle.Fill
            SyncLock _oVerrou
                If File.Exists(_strFichier) Then l_txtJournal.Text = File.ReadAllText(_strFichier)
            End SyncLock

            l_frmJournal.Text = Path.GetFileName(_strFichier)
            l_frmJournal.Size = New Size(700, 500)
            l_frmJournal.StartPosition = FormStartPosition.CenterScreen
            l_frmJournal.Controls.Add(l_txtJournal)
            l_frmJournal.Show()
        End Sub

        ' Trace le temps total et le temps depuis la mesure précédente
        Private Sub f_Mesurer(ByVal p_strTexte As String)
            Dim l_lngTotal As Long = _oChrono.ElapsedMilliseconds

            AjouterInfo(String.Format("{0} [chrono {1} ms, +{2} ms]", p_strTexte, l_lngTotal, l_lngTotal - _lngDerniereMesure))
            _lngDerniereMesure = l_lngTotal
        End Sub

#End Region

    End Class

End Namespace
