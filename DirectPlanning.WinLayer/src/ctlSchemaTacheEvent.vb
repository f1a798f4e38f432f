Imports System.Windows.Forms
Imports DirectPlanning.AppLayer

#Region "Structures"

''' <summary>
''' Structure utilisée pour remonter les informations des calendriers d'une tache 
''' </summary>
Public Structure sTagCalendrier
  ''' <summary>
  ''' Semaine type liée
  ''' </summary>
  Public strCodeSem As String
  ''' <summary>
  ''' Ressource  liée
  ''' </summary>
  Public strCodeRes As String
  ''' <summary>
  ''' Code du calendrier 
  ''' </summary>
  Public strCodeCal As String

End Structure

#End Region

#Region "Events"

''' <summary>
''' Handler signature for schema task click events, following the usual sender plus event-args
''' pattern.
''' </summary>
Public Delegate Sub ctlSchemaTacheClicEventHandler( _
   ByVal sender As Object, _
   ByVal e As ctlSchemaTacheClicEventArgs)

#End Region
