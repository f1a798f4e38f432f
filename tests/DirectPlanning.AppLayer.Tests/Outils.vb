Imports System.IO
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer

''' <summary>
''' Le dossier temporaire d'un test et le sac de l'application (les réglages de l'utilisateur
''' dedans), comme les classes de gestion les reçoivent ; un planning vierge créé comme le fait
''' l'assistant de création.
''' </summary>
Public MustInherit Class SacTests
    Implements IDisposable

    Protected _strDossier As String = Path.Combine(Path.GetTempPath(), "applayer-" & Guid.NewGuid.ToString("N"))
    Protected _oBag As claBag

    Protected Sub New()
        Directory.CreateDirectory(_strDossier)
        _oBag = New claBag(Path.Combine(_strDossier, "reglages.xml"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_strDossier, True)
    End Sub

#Region "Outils"

    ''' <summary>Planning vierge du type p_eType (Nouveau, puis Creation_Enregistrements_Base).</summary>
    Protected Function f_Nouveau_Planning(Optional ByVal p_eType As eTypePlanning = eTypePlanning.Industrie) As ClaAppPlanning
        Dim l_oPlanning As New ClaAppPlanning(_oBag)
        l_oPlanning.Nouveau(p_eType)
        Assert.True(l_oPlanning.Creation_Enregistrements_Base())
        Return l_oPlanning
    End Function

    ''' <summary>Lundi d'une semaine de mars de l'année courante (le calendrier STANDARD couvre l'année courante).</summary>
    Protected Shared Function f_Lundi() As Date
        Dim l_dte As New Date(Today.Year, 3, 10)
        Return l_dte.AddDays(-((CInt(l_dte.DayOfWeek) + 6) Mod 7))
    End Function

#End Region

End Class
