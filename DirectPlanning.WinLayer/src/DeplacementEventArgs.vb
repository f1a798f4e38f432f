''' <summary>
''' Event data for a requested move to another task: the move kind, its direction, the target task
''' id, and a cancel flag that handlers set in _eCancel, which the raiser reads back afterwards.
''' </summary>
Public Class DeplacementEventArgs
    Inherits EventArgs
    Public _eType As eDeplacementType
    Public _eDestination As eDeplacementDestination
    Public _eCancel As Boolean
    Public _lngIdTache As Long

    Public Sub New(ByVal p_eType As eDeplacementType, ByVal p_eDestination As eDeplacementDestination, ByVal p_lngIdTache As Long, ByRef p_blnCancel As Boolean)
        _eType = p_eType
        _eDestination = p_eDestination
        _eCancel = p_blnCancel
        _lngIdTache = p_lngIdTache
    End Sub
End Class
