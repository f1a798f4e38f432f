Imports CalreVo.Common.ToolsVB.mdlTools

Imports System.Data.SqlClient
Imports DirectPlanning.DPAppData
Imports DirectPlanning.WinLayer.Tools.CouleurDP
Imports DirectPlanning.WinLayer.Mere_Laquelle.utlInstancie

Partial Public Class frmDetailModeAffichage
    Inherits frmDetailRoot

#Region " Windows Form Designer generated code "

#End Region


End Class
