Imports DirectPlanning.AppLayer

Partial Public Class frmDetailJourTypeV2

#Region "Constructeurs"

    ''' <summary>
    ''' Fiche d'un horaire type, comme sa version 1 (frmDetailJourType) : gestion par
    ''' claAppGestionJour, palette des couleurs préparée une fois ; catégorie standard tant que
    ''' l'appelant n'en donne pas une autre.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, _
                   ByRef p_oPlanning As ClaAppPlanning, _
                   Optional ByVal p_frmListeParent As frmAdvListeRoot = Nothing)
        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)
        InitializeComponent()

        _oPalette = New claPaletteDP()
        _oPalette.Transforme()
        _eCategorie = eJourType.Standard
        _strCodeSemaine = ""

        _strTitreFenetre = _oBag.Local.GetText(My.Resources.ID_RES, "_#1519", "Jour type")
        _strNomChampCode = _oPlanning.dsCalendrier.JOUR_TYPE.COD_JOUR_TYPEColumn.ColumnName
        _oClassGestion = New claAppGestionJour(_oBag, _oPlanning)
    End Sub

#End Region

End Class
