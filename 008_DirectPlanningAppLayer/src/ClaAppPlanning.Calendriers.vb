Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Suite de ClaAppPlanning : jours et semaine types système des calendriers.
    ''' </summary>
    Partial Class ClaAppPlanning

#Region "Calendriers"

        ''' <summary>
        ''' Jours types système, que les écrans de calendrier nomment et qu'on ne peut pas
        ''' supprimer : non travaillé (JT_NT), férié (JT_FERIE), 24 h sur 24 (JT_24H), et la
        ''' semaine type 24 h sur 24 (ST_24H), semaine annuelle par défaut. Ce qui existe déjà est
        ''' gardé.
        ''' </summary>
        Private Sub f_Creer_Calendrier_Systeme()
            With _dsCalendrier
                If .JOUR_TYPE.FindByCOD_JOUR_TYPE(claAppGestionJour.JOUR_NON_TRAVAILLE) Is Nothing Then
                    .JOUR_TYPE.AddJOUR_TYPERow(claAppGestionJour.JOUR_NON_TRAVAILLE, "Non travaillé", Color.Gainsboro.ToArgb, eJourType.Standard, False, False, False, False, False, 0)
                End If
                If .JOUR_TYPE.FindByCOD_JOUR_TYPE(claAppGestionJour.JOUR_FERIE) Is Nothing Then
                    .JOUR_TYPE.AddJOUR_TYPERow(claAppGestionJour.JOUR_FERIE, "Férié", Color.LightCoral.ToArgb, eJourType.Standard, False, False, False, False, False, 0)
                End If
                If .JOUR_TYPE.FindByCOD_JOUR_TYPE("JT_24H") Is Nothing Then
                    .JOUR_TYPE.AddJOUR_TYPERow("JT_24H", "24 h sur 24", Color.PaleGreen.ToArgb, eJourType.Standard, False, True, False, False, False, 0)
                    .JOUR_TYPE_DETAIL.AddJOUR_TYPE_DETAILRow(.JOUR_TYPE.FindByCOD_JOUR_TYPE("JT_24H"), eFaction.Jour, 0, MINUTES_24H00, False, 0, 0, False, 0, 0, False, 0, 0, False, 0, 0)
                End If
                If .SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE("ST_24H") Is Nothing Then
                    Dim l_oSemaine As dsCalendrier.SEMAINE_TYPERow = .SEMAINE_TYPE.NewSEMAINE_TYPERow
                    l_oSemaine.COD_SEMAINE_TYPE = "ST_24H"
                    l_oSemaine.LIB_SEMAINE_TYPE = "Semaine 24 h sur 24"
                    l_oSemaine.COULEUR = Color.PaleGreen.ToArgb
                    l_oSemaine.CATEGORIE_SEMAINE_TYPE = eSemaineType.Hebdo
                    l_oSemaine.ORDRE = 0
                    For l_intJour As Integer = 1 To 7
                        claAppGestionSemaine.f_Definir(l_oSemaine, l_intJour, True, "JT_24H")
                    Next
                    .SEMAINE_TYPE.AddSEMAINE_TYPERow(l_oSemaine)
                End If
            End With
        End Sub

#End Region

    End Class

End Namespace
