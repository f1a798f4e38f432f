' The class is compiled only when the DATA10 symbol is defined.
#If DATA10 Then

Public Class claInstanceSQLSERVER
    Implements System.IComparable

    Private m_NomServeur As String = String.Empty
    Private m_InfoEnvironnement As New claDataScript.InfoEnvironnement()
    Private m_IdInstance As Integer = 0

    Public Sub New()
        ' The instance name starts as String.Empty rather than Nothing, so Serveur_Instance
        ' returns the bare server name until an instance name is assigned.
        m_InfoEnvironnement.NomEnvironnement = String.Empty
        m_InfoEnvironnement.EstModeClusterise = False
        m_InfoEnvironnement.Version = String.Empty
    End Sub

#Region "Properites"

    Public Property NomServeur() As String
        Get
            Return m_NomServeur
        End Get
        Set(ByVal value As String)
            m_NomServeur = value
        End Set
    End Property

    ''' <summary>
    ''' Instance name, version and cluster flag live in m_InfoEnvironnement, not in fields of this class.
    ''' </summary>
    Public Property NomInstance() As String
        Get
            Return m_InfoEnvironnement.NomEnvironnement
        End Get
        Set(ByVal value As String)
            m_InfoEnvironnement.NomEnvironnement = value
        End Set
    End Property

    Public Property NumeroVersion() As String
        Get

            Return m_InfoEnvironnement.Version

        End Get
        Set(ByVal value As String)
            m_InfoEnvironnement.Version = value

        End Set
    End Property

    Public Property EstCluster() As Boolean

        Get

            Return m_InfoEnvironnement.EstModeClusterise

        End Get
        Set(ByVal value As Boolean)
            m_InfoEnvironnement.EstModeClusterise = value
        End Set
    End Property

    Public ReadOnly Property Serveur_Instance() As String
        Get
            ' An empty instance name means no instance suffix. With server "PROD" and no instance
            ' name the result is "PROD", and with instance "SQL1" it is "PROD\SQL1". VB string
            ' equality also treats Nothing as equal to String.Empty here.
            If m_InfoEnvironnement.NomEnvironnement = String.Empty Then

                Return m_NomServeur
            End If

            Return String.Concat(m_NomServeur, "\", m_InfoEnvironnement.NomEnvironnement)

        End Get
    End Property

    Public Property Id() As Integer
        Get
            Return m_IdInstance
        End Get
        Set(ByVal value As Integer)
            m_IdInstance = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Sorting compares the combined Serveur_Instance text with String.CompareTo, so Id and version
    ''' play no part in the order. "PROD" sorts before "PROD\SQL1" because a string that is a prefix
    ''' of another sorts first.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        If TypeOf obj Is claInstanceSQLSERVER Then

            Return Serveur_Instance.CompareTo(CType(obj, claInstanceSQLSERVER).Serveur_Instance)

        End If
    End Function
End Class

#End If
