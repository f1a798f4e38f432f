Imports System.Globalization
Imports System.Threading
Imports CalreVo.Kernel
Imports CalreVo.Kernel.SystemTools
Imports DirectPlanning.AppLayer

''' <summary>
''' Point d'entrée principal de DirectPlanning
''' </summary>
Module Main

  ''' <summary>
  ''' Méthode principale définie comme le point d'entrée de DirectPlanning
  ''' </summary>
  <STAThread()> _
  Public Sub Main()

    Dim f As New frmDemarrage
    Dim oBag As claBag = Nothing
    Dim Win As claWinMain = Nothing
    Dim objfrmMain As frmMain = Nothing
    Dim Dte_Dem As Date = Now
    Dim u As TimeSpan = New TimeSpan

    Dim StrArgument_Fichier As String
    Dim StrArgument_Const() As String
    Dim nWidth As Single = 1
    Dim nHeight As Single = 1

    Try

      ' Both factors start at 1, so if they are left unchanged the zoom check further down lets
      ' start-up continue.
      SetScaleFactor(nWidth, nHeight)

      ' Instanciation du "sac"
      oBag = New claBag

      ' Surcharge pour la justification du changement de langue sur certains composants standards .NET
      My.Application.ChangeUICulture(oBag.Local.Language)
      ' The UI culture is set on this thread too, so the splash and main forms created on this
      ' thread use the chosen language.
      Thread.CurrentThread.CurrentUICulture = New CultureInfo(oBag.Local.Language)

      ' This must come before the first window handle is created, so it has to run before
      ' f.Show().
      Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)

      ' Chargement et traçage des librairies dll	
      Dim oAssemblies() = AppDomain.CurrentDomain.GetAssemblies()

      oBag.Local.AddRessource(0, _
                       "DirectPlanning.WinLayer.DirectPlanning 2", "DirectPlanning 2", oAssemblies)
      oBag.Local.AddRessource(1, _
                                     "DirectPlanning.DPAppData", "DPAppData", oAssemblies)

      Application.EnableVisualStyles()
      ' Visual styles only apply to controls whose handles are created after this call, so it
      ' also has to run before the splash is shown.
      Application.DoEvents()

      ' Affiche un splash le temps de l'initialisation
      f.Show()
      ' Lets the splash paint before the slow initialisation steps block the thread.
      Application.DoEvents()

      If claGlobalInfo.ModeTrace Then
        oBag.Journal.AjouterInfo("Démarrage de Directplanning")
      End If

      claGlobalInfo.Version_Produit = _
        String.Format("{0}.{1}.{2}.{3}", _
                      My.Application.Info.Version.Major, _
                      My.Application.Info.Version.Minor, _
                      My.Resources.Revision, _
                      My.Application.Info.Version.Build)

      If claGlobalInfo.ModeTrace Then
        oBag.Journal.AjouterInfo("Localisation initialisée")
      End If

      Win = New claWinMain(oBag)

      If claGlobalInfo.ModeTrace Then
        oBag.Journal.AjouterInfo("Objet WinMain créé")
      End If

      ' Redirection des erreurs
      AddHandler AppDomain.CurrentDomain.UnhandledException, _
                 AddressOf Win.OnUnhandledException
      ' With CatchException set, exceptions raised in the Windows Forms message loop go to this
      ' handler instead of the default error dialog.
      AddHandler Application.ThreadException, _
                AddressOf Win.OnThreadException

      oBag.Licence.Initialiser()

      If claGlobalInfo.ModeTrace Then
        oBag.Journal.AjouterInfo("Licence initialisée")
      End If

      ' Stop si pas de licence ! Pas de passage par OnThreadException
      If Not oBag.Licence.Valide Then End

      ' End stops the process at once, so nothing below runs, including oBag.Dispose.
      If Not Win.Initialiser_Application Then End

      If claGlobalInfo.ModeTrace Then
        oBag.Journal.AjouterInfo("Application initialisée")
      End If

      objfrmMain = New frmMain(oBag)
      objfrmMain.WinMain = Win

      ' Toujours caché tant l'initialisation n'est pas complète
      objfrmMain.Hide()

      ' A factor above 1.34 refuses start-up. At 1.25 (125% zoom) start-up continues, while 1.5
      ' (150%) is refused.
      If nWidth > 1.34 OrElse nHeight > 1.34 Then
        Dim MessageErreur As String
        MessageErreur = oBag.Local.GetText(My.Resources.ID_RES, "_#2496", "Vous utilisez actuellement un environnement Windows avec un zoom d'affichage de 150%.%/") & _
                        oBag.Local.GetText(My.Resources.ID_RES, "_#2497", "DirectPlanning n'est pas conçu pour fonctionner dans ce mode.%/") & _
                        oBag.Local.GetText(My.Resources.ID_RES, "_#2498", "Nous vous conseillons le mode 100% ou éventuellement 125%.%/") & _
                        oBag.Local.GetText(My.Resources.ID_RES, "_#2499", "L'application va maintenant se terminer.")

        windows.Forms.MessageBox.Show(MessageErreur, "DirectPlanning 2", windows.Forms.MessageBoxButtons.OK, windows.Forms.MessageBoxIcon.Error)
      Else

        If claGlobalInfo.ModeTrace Then
          oBag.Journal.AjouterInfo("frmMain créé")
        End If

        ' Initialise seulement le formulaire principal
        objfrmMain.Formulaire_Initialiser()

        If claGlobalInfo.ModeTrace Then
          oBag.Journal.AjouterInfo("frmMain initialisé")
        End If

        ' The splash stays up while Load_UserControl is true and for at least 3 seconds after
        ' Dte_Dem. DoEvents keeps both forms responsive meanwhile.
        Do While objfrmMain.Load_UserControl Or u.TotalSeconds < 3
          u = Now.Subtract(Dte_Dem)
          Application.DoEvents()
        Loop
        f.Close()
        f.Dispose()
        f = Nothing
        ' Affichage normal de la fiche
        objfrmMain.WindowState = FormWindowState.Maximized

        If claGlobalInfo.ModeTrace Then
          oBag.Journal.AjouterInfo("Affichage de frmMain…")
        End If
        objfrmMain.Show()

        If claGlobalInfo.ModeTrace Then
          oBag.Journal.AjouterInfo("frmMain affiché")
        End If

        ' en premier le mode ligne de commande
        ' ne pas tenir compte de la ligne de commande si la touche ctrl est enfoncée
        If Win.Argument_Fichier.Length > 0 AndAlso _
           Not My.Computer.Keyboard.CtrlKeyDown Then
          ' ligne de commande !
          ' le premier argument est le nom du fichier
          If Win.Argument_Fichier.ToUpper.StartsWith("/P:") Then
            ' le fichier existe-t-il ?
            If System.IO.File.Exists(Win.Argument_Fichier.Substring(3)) Then
              ' Only the "/P:" prefix is dropped; the path keeps its case, as file systems
              ' outside Windows tell capitals apart.
              Win.Argument_Fichier = Win.Argument_Fichier.Substring(3)
              Win.Argument_Fichier = Win.Argument_Fichier.Replace("""", "")
              objfrmMain.Fichier_Ouvrir_Par_ArgumentLigneCommande()
            Else
              Win.Argument_Fichier = Win.Argument_Fichier.Substring(3)
              StrArgument_Fichier = Win.Argument_Fichier
              ' An argument such as "/P:SITE\PLAN1" splits into "SITE" and "PLAN1", which are
              ' looked up among recent documents. Any other number of parts falls back to the
              ' last opened plan.
              StrArgument_Const = StrArgument_Fichier.Split("\"c)
              If StrArgument_Const.Length = 2 Then
                objfrmMain.Fichier_Ouvrir_DocumentRecent(objfrmMain.Recherche_DocumentRecent(StrArgument_Const(0), StrArgument_Const(1)))
              Else
                objfrmMain.Fichier_Ouvrir_DocumentRecent(Nothing)
              End If

            End If
          Else
            ' An argument without the "/P:" prefix is left as it stands for the form to open.
            objfrmMain.Fichier_Ouvrir_Par_ArgumentLigneCommande()
          End If
        Else
          ' on lance le dernier ouvert par défaut
          objfrmMain.Fichier_Ouvrir_DocumentRecent(Nothing)
        End If

        If claGlobalInfo.ModeTrace Then
          oBag.Journal.AjouterInfo("RUN…")
        End If
        ' Application.Run blocks until the main form closes, and everything after it is
        ' shutdown.
        Application.Run(objfrmMain)

        ' Décharge des évènements
        RemoveHandler AppDomain.CurrentDomain.UnhandledException, _
                      AddressOf Win.OnUnhandledException
        RemoveHandler Application.ThreadException, _
                       AddressOf Win.OnThreadException

        If Not objfrmMain Is Nothing Then
          objfrmMain.Dispose()
          objfrmMain.Close()
        End If
      End If

      ' This is reached both after a normal run and after the zoom refusal.
      If Not oBag Is Nothing Then
        oBag.Dispose()
        oBag = Nothing
      End If

      If Not Win Is Nothing Then
        Win = Nothing
      End If
    Catch ex As Exception
      windows.Forms.MessageBox.Show(ex.ToString, "DirectPlanning 2", windows.Forms.MessageBoxButtons.OK, windows.Forms.MessageBoxIcon.Error)
      If Not oBag Is Nothing Then
        oBag.Dispose()
        oBag = Nothing
      End If

    End Try

  End Sub

End Module
