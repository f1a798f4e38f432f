Imports CalreVo.Kernel.SystemTools
#Region "Enumérations"
''' <summary>
''' Sens du déplacement
''' </summary>
Public Enum eDeplacementDestination
  ''' <summary>Premier</summary>
  Premier
  ''' <summary>Précedent</summary>
  Precedent
  ''' <summary>Suivant</summary>
  Suivant
  ''' <summary>Dernier</summary>
  Dernier
End Enum

''' <summary>
''' Type de déplacement
''' </summary>
Public Enum eDeplacementType
  ''' <summary>Gamme</summary>
  Gamme
  ''' <summary>Ressource</summary>
  Ressource
End Enum

''' <summary>
''' Message is 0 and Popup 1, so an unset value means Message.
''' </summary>
Public Enum eTypePopUpMessage
  ''' <summary>Message</summary>
  Message
  ''' <summary>Popup</summary>
  Popup
End Enum


''' <summary>
''' Type de table pour définir la zone propriétaire
''' </summary>
Public Enum eSchemaTableZone
  ''' <summary>Zone tache</summary>
  Tache
  ''' <summary>Zone marqueur</summary>
  Marqueur
End Enum


''' <summary>
''' Pays associés au jours fériés
''' </summary>
Friend Enum Pays_Jours_Feries
  ''' <summary>
  ''' Each member carries the country's own name as Description and its two-letter ISO 3166-1 code
  ''' as DefaultValue. For example, Angleterre uses "GB", not "UK". Numbering starts at France = 0
  ''' and follows declaration order, so inserting or reordering members changes the numeric value
  ''' of every member after that point.
  ''' </summary>
  <System.ComponentModel.Description("France"), _
   System.ComponentModel.DefaultValue("FR")> _
  France = 0
  <System.ComponentModel.Description("United Kingdom"), _
   System.ComponentModel.DefaultValue("GB")> _
  Angleterre
  <System.ComponentModel.Description("Deutschland"), _
   System.ComponentModel.DefaultValue("DE")> _
  Allemagne
  <System.ComponentModel.Description("Italia"), _
   System.ComponentModel.DefaultValue("IT")> _
  Italie
  <System.ComponentModel.Description("Suisse"), _
   System.ComponentModel.DefaultValue("CH")> _
  Suisse
  <System.ComponentModel.Description("Polska"), _
   System.ComponentModel.DefaultValue("PL")> _
  Pologne
  <System.ComponentModel.Description("España"), _
   System.ComponentModel.DefaultValue("ES")> _
  Espagne
  <System.ComponentModel.Description("United States of America (USA)"), _
   System.ComponentModel.DefaultValue("US")> _
  EtatsUnis
  <System.ComponentModel.Description("Belgique"), _
   System.ComponentModel.DefaultValue("BE")> _
  Belgique
  <System.ComponentModel.Description("Luxembourg"), _
   System.ComponentModel.DefaultValue("LU")> _
  Luxembourg
  <System.ComponentModel.Description("Nederland"), _
   System.ComponentModel.DefaultValue("NL")> _
  Pays_bas
  <System.ComponentModel.Description("Portugal"), _
   System.ComponentModel.DefaultValue("PT")> _
  Portugal
End Enum

#End Region

#Region "Structures"
''' <summary>
''' Structure utilisée avec le Picker Affichant les Calendriers
''' </summary>
Public Structure Type_calendrier
  ''' <summary>
  ''' Code du calendrier
  ''' </summary>
  Dim calendrier As String

  ''' <summary>
  ''' Libellé de la Ressource
  ''' </summary>
  Dim libelleRessource As String

  ''' <summary>
  ''' Code de la ressoirce
  ''' </summary>
  Dim keyRessource As String

  ''' <summary>
  ''' Ordre d'affichage
  ''' </summary>
  Dim ordre As Integer
End Structure

#End Region
