Option Strict On
Imports DirectPlanning.Domain.Servers
Imports CalreVo.DotNet.BaseApplication
Imports DirectPlanning.Domain
Imports DirectPlanning.Domain.Classes
Imports CalreVo.DotNet.Domain.Ressource
Imports System.Windows.Forms
Imports System
Imports CalreVo.Forms.Helper
Imports DirectPlanning.WinLayer.WF_dlg_Message
Imports CalreVo.Tools.Reflection
Imports DirectPlanning.WinLayer.WF_Fil_GestionFiltre
Imports DirectPlanning.Domain.Fabriques
Imports DirectPlanning.WinLayer.WF_dg_Marqueur
Imports DirectPlanning.Domain.Common
Imports CalreVo.Logging
Imports DirectPlanning.WinLayer.WF_dlg_DateEtHeure
Partial Public Class frmDetailListeParametrable
    Inherits DirectPlanning.WinLayer.frmDetailRoot

End Class
