Namespace DirectPlanning.AppLayer

#Region "Arguments des évènements du planning"

    ''' <summary>
    ''' Message à afficher par l'interface ; eResult reçoit la réponse de l'utilisateur.
    ''' </summary>
    Public Class EventMessage
        Inherits System.EventArgs

        Public strMessage As String
        Public strTitre As String
        Public strDescription As String
        Public oException As Exception
        Public eIcon As MessageBoxIcon
        Public eBouton As MessageBoxButtons
        Public eResult As DialogResult

        Public Sub New(ByVal p_strMessage As String, ByVal p_strTitre As String, _
                       ByVal p_eIcon As MessageBoxIcon, ByVal p_eBouton As MessageBoxButtons, _
                       Optional ByVal p_oException As Exception = Nothing, _
                       Optional ByVal p_strDescription As String = "")
            strMessage = p_strMessage
            strTitre = p_strTitre
            eIcon = p_eIcon
            eBouton = p_eBouton
            oException = p_oException
            strDescription = If(p_strDescription, String.Empty)
            eResult = DialogResult.None
        End Sub
    End Class

    ''' <summary>
    ''' Demande du mode d'affichage par défaut ; l'interface écrit son choix dans intModeAffichage.
    ''' </summary>
    Public Class EventModeAffichage
        Inherits System.EventArgs

        Public intModeAffichage As Integer

        Public Sub New(ByVal p_intModeAffichage As Integer)
            intModeAffichage = p_intModeAffichage
        End Sub
    End Class

    ''' <summary>
    ''' Réponse de l'interface aux messages d'une classe de gestion.
    ''' </summary>
    Public Class AppGestionArg
        Inherits System.EventArgs

        Public Retour As DialogResult

        Public Sub New(ByVal p_eRetourDefaut As DialogResult)
            Retour = p_eRetourDefaut
        End Sub
    End Class

#End Region

End Namespace

Namespace DirectPlanning

#Region "Arguments des évènements des fichiers"

    ''' <summary>
    ''' Valeur transmise par les évènements de progression de claFichierDP (étape, maximum...).
    ''' </summary>
    Public Class FichierEventArg
        Inherits System.EventArgs

        Private _oValeur As Object

        Public Sub New(ByVal p_oValeur As Object)
            _oValeur = p_oValeur
        End Sub

        Public ReadOnly Property Valeur() As Object
            Get
                Return _oValeur
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Marque une propriété dataset du planning qui reste vide dans un fichier (tampons de copie) :
    ''' elle n'est ni écrite ni relue par claFichierDP.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False)> _
    Public Class DatasetVideAttibut
        Inherits Attribute
    End Class

#End Region

End Namespace
