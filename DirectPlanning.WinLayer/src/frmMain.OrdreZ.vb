' Places one form directly behind another in the window stacking order through the Win32
' SetWindowPos call, without moving, resizing or activating it.
Imports DirectPlanning.AppLayer
Imports Outils
Imports Outils.Collections
Imports DirectPlanning
Imports System.Runtime.InteropServices
Imports Outils.Supervision
Imports <xmlns:NS="http://www.figtree.com/XGantt/1.0">
Imports <xmlns:ns2="http://www.xceed.com/xe/1.0/Grid">

Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm

#Region "SetWindowPos"
    Private Shared Sub ZOrder(ByVal form As Form, ByVal insertAfter As Form)
        ' The zero coordinates and sizes are ignored because the no-size and no-move flags keep
        ' the current bounds.
        SetWindowPos(form.Handle.ToInt32, insertAfter.Handle.ToInt32, _
            0, 0, 0, 0, SWP_NOSIZE Or SWP_NOMOVE Or SWP_NOACTIVATE Or SWP_SHOWWINDOW)
    End Sub

#End Region

End Class
