''' <summary>
''' Contient les précisions de l'avertissement
''' </summary>
Public Structure sOptionsAvert
  ''' <summary>
  ''' Message du choix de la réplication
  ''' </summary>
  Public strMessage As String

  ''' <summary>
  ''' Choix de la décion de l'utilisateur
  ''' </summary>
  Public dlgRetour As System.Windows.Forms.DialogResult

  ''' <summary>
  ''' Numéro du message ou l'avertissement à modifier pour 
  ''' cette avertissement uniquement sans changer les propositions par ex.
  ''' </summary>
  Public intNumMessage As Integer

End Structure
