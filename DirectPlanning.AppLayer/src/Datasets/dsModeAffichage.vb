' Membres écrits à la main de dsModeAffichage et dsConfigMarqueur : zones des lignes d'une tâche
' dans le Gantt, couleurs imposées de ces lignes, marqueurs affichés, et les cinq états d'un
' marqueur, accessibles par numéro.

Namespace DirectPlanning

    Partial Public Class dsModeAffichage
        Partial Public Class MODE_AFFICHAGERow
            ''' <summary>
            ''' Clé de la donnée affichée dans la zone p_intZone (1 à 3) de la ligne p_intLigne (1 à
            ''' 5) d'une tâche : colonne ZONE_LAYER_&lt;zone&gt;_&lt;A pour la ligne 1 ... E pour la
            ''' ligne 5&gt;.
            ''' </summary>
            Public Property ZONE_LAYER(ByVal p_intLigne As Integer, ByVal p_intZone As Integer) As String
                Get
                    Dim l_oValeur As Object = Me("ZONE_LAYER_" & p_intZone.ToString & "_" & ChrW(AscW("A"c) + p_intLigne - 1))
                    If l_oValeur Is DBNull.Value Then Return String.Empty
                    Return CStr(l_oValeur)
                End Get
                Set(ByVal value As String)
                    Me("ZONE_LAYER_" & p_intZone.ToString & "_" & ChrW(AscW("A"c) + p_intLigne - 1)) = If(value, String.Empty)
                End Set
            End Property

            ''' <summary>La ligne p_intLigne (1 à 5) impose sa couleur.</summary>
            Public Property IMPOSE_COULEUR_LAYER(ByVal p_intLigne As Integer) As Boolean
                Get
                    Dim l_oValeur As Object = f_Lire(Me, "FLAG_IMPOSE_COULEUR_LAYER_", p_intLigne)
                    Return TypeOf l_oValeur Is Boolean AndAlso CBool(l_oValeur)
                End Get
                Set(ByVal value As Boolean)
                    f_Ecrire(Me, "FLAG_IMPOSE_COULEUR_LAYER_", p_intLigne, value)
                End Set
            End Property

            ''' <summary>Clé de la donnée qui colore la ligne p_intLigne (1 à 5).</summary>
            Public Property ZONE_COULEUR_LAYER(ByVal p_intLigne As Integer) As String
                Get
                    Return CStr(f_Lire(Me, "ZONE_COULEUR_LAYER_", p_intLigne))
                End Get
                Set(ByVal value As String)
                    f_Ecrire(Me, "ZONE_COULEUR_LAYER_", p_intLigne, value)
                End Set
            End Property

            ''' <summary>Le marqueur n° p_intNumMarqueur (1 à 10) est affiché.</summary>
            Public Property AFFICHE_MARQUEUR(ByVal p_intNumMarqueur As Integer) As Boolean
                Get
                    Dim l_oValeur As Object = f_Lire(Me, "FLAG_AFFICHE_MARQUEUR_", p_intNumMarqueur)
                    Return TypeOf l_oValeur Is Boolean AndAlso CBool(l_oValeur)
                End Get
                Set(ByVal value As Boolean)
                    f_Ecrire(Me, "FLAG_AFFICHE_MARQUEUR_", p_intNumMarqueur, value)
                End Set
            End Property
        End Class
    End Class

    Partial Public Class dsConfigMarqueur
        Partial Public Class CONFIG_MARQUEURRow
            ''' <summary>Libellé de l'état n° p_intEtat (1 à 5) du marqueur.</summary>
            Public Property LABEL_ETAT(ByVal p_intEtat As Integer) As String
                Get
                    Return CStr(f_Lire(Me, "LABEL_ETAT_", p_intEtat))
                End Get
                Set(ByVal value As String)
                    f_Ecrire(Me, "LABEL_ETAT_", p_intEtat, value)
                End Set
            End Property

            ''' <summary>Couleur (ARGB) de l'état n° p_intEtat (1 à 5).</summary>
            Public Property COULEUR_ETAT(ByVal p_intEtat As Integer) As Integer
                Get
                    Return f_Entier_Etat(Me, "COULEUR_ETAT_", p_intEtat)
                End Get
                Set(ByVal value As Integer)
                    f_Ecrire(Me, "COULEUR_ETAT_", p_intEtat, value)
                End Set
            End Property

            ''' <summary>Motif de l'état n° p_intEtat (1 à 5).</summary>
            Public Property MOTIF_ETAT(ByVal p_intEtat As Integer) As Integer
                Get
                    Return f_Entier_Etat(Me, "MOTIF_ETAT_", p_intEtat)
                End Get
                Set(ByVal value As Integer)
                    f_Ecrire(Me, "MOTIF_ETAT_", p_intEtat, value)
                End Set
            End Property

            ''' <summary>
            ''' Etat n° p_intEtat (1 à 5) d'un marqueur à réception : 0 en attente de l'élément,
            ''' 1 élément reçu.
            ''' </summary>
            Public Property RECEPTION_ELEMENT_ETAT(ByVal p_intEtat As Integer) As Integer
                Get
                    Return f_Entier_Etat(Me, "RECEPTION_ELEMENT_ETAT_", p_intEtat)
                End Get
                Set(ByVal value As Integer)
                    f_Ecrire(Me, "RECEPTION_ELEMENT_ETAT_", p_intEtat, value)
                End Set
            End Property

            Private Shared Function f_Entier_Etat(ByVal p_oLigne As DataRow, ByVal p_strPrefixe As String, ByVal p_intEtat As Integer) As Integer
                Dim l_oValeur As Object = f_Lire(p_oLigne, p_strPrefixe, p_intEtat)
                If TypeOf l_oValeur Is String Then Return 0
                Return CInt(l_oValeur)
            End Function
        End Class
    End Class

End Namespace
