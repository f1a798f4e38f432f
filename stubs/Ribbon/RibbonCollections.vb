' Part of the stand-in for the third-party Ribbon control: the collections of tabs, panels and
' items. Each one tells its elements who holds them, and asks the ribbon to lay out again when
' it changes.
Imports System.Collections.ObjectModel

Namespace System.Windows.Forms

    Public Class RibbonItemCollection
        Inherits Collection(Of RibbonItem)

        Private _oProprietaire As IRibbonParent

        Friend Sub New(ByVal p_oProprietaire As IRibbonParent)
            _oProprietaire = p_oProprietaire
        End Sub

        Protected Overrides Sub InsertItem(ByVal p_intIndex As Integer, ByVal p_oItem As RibbonItem)
            MyBase.InsertItem(p_intIndex, p_oItem)
            p_oItem.Proprietaire = _oProprietaire
            f_Actualiser()
        End Sub

        Protected Overrides Sub SetItem(ByVal p_intIndex As Integer, ByVal p_oItem As RibbonItem)
            Me(p_intIndex).Proprietaire = Nothing
            MyBase.SetItem(p_intIndex, p_oItem)
            p_oItem.Proprietaire = _oProprietaire
            f_Actualiser()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal p_intIndex As Integer)
            If Me(p_intIndex).Proprietaire Is _oProprietaire Then Me(p_intIndex).Proprietaire = Nothing
            MyBase.RemoveItem(p_intIndex)
            f_Actualiser()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each l_oItem As RibbonItem In Me
                If l_oItem.Proprietaire Is _oProprietaire Then l_oItem.Proprietaire = Nothing
            Next
            MyBase.ClearItems()
            f_Actualiser()
        End Sub

        Private Sub f_Actualiser()
            Dim l_oRibbon As Ribbon = _oProprietaire.f_Ribbon()
            If l_oRibbon IsNot Nothing Then l_oRibbon.f_Actualiser(True)
        End Sub

    End Class

    Public Class RibbonPanelCollection
        Inherits Collection(Of RibbonPanel)

        Private _oTab As RibbonTab

        Friend Sub New(ByVal p_oTab As RibbonTab)
            _oTab = p_oTab
        End Sub

        Protected Overrides Sub InsertItem(ByVal p_intIndex As Integer, ByVal p_oPanel As RibbonPanel)
            MyBase.InsertItem(p_intIndex, p_oPanel)
            p_oPanel.Tab = _oTab
            f_Actualiser()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal p_intIndex As Integer)
            Me(p_intIndex).Tab = Nothing
            MyBase.RemoveItem(p_intIndex)
            f_Actualiser()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each l_oPanel As RibbonPanel In Me
                l_oPanel.Tab = Nothing
            Next
            MyBase.ClearItems()
            f_Actualiser()
        End Sub

        Private Sub f_Actualiser()
            Dim l_oRibbon As Ribbon = _oTab.f_Ribbon()
            If l_oRibbon IsNot Nothing Then l_oRibbon.f_Actualiser(True)
        End Sub

    End Class

    Public Class RibbonTabCollection
        Inherits Collection(Of RibbonTab)

        Private _oRibbon As Ribbon

        Friend Sub New(ByVal p_oRibbon As Ribbon)
            _oRibbon = p_oRibbon
        End Sub

        Protected Overrides Sub InsertItem(ByVal p_intIndex As Integer, ByVal p_oTab As RibbonTab)
            MyBase.InsertItem(p_intIndex, p_oTab)
            p_oTab.Ribbon = _oRibbon
            If _oRibbon.ActiveTab Is Nothing Then _oRibbon.ActiveTab = p_oTab
            _oRibbon.f_Actualiser(True)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal p_intIndex As Integer)
            Dim l_oTab As RibbonTab = Me(p_intIndex)
            l_oTab.Ribbon = Nothing
            MyBase.RemoveItem(p_intIndex)
            If _oRibbon.ActiveTab Is l_oTab Then _oRibbon.ActiveTab = If(Count > 0, Me(0), Nothing)
            _oRibbon.f_Actualiser(True)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each l_oTab As RibbonTab In Me
                l_oTab.Ribbon = Nothing
            Next
            MyBase.ClearItems()
            _oRibbon.ActiveTab = Nothing
            _oRibbon.f_Actualiser(True)
        End Sub

    End Class

End Namespace
