' Part of the stand-in for the third-party Ribbon control: the collections of tabs, panels and
' items. Each one tells its elements who holds them, and asks the ribbon to lay out again when
' it changes.
Imports System.Collections.ObjectModel

Namespace System.Windows.Forms

    Public MustInherit Class RibbonCollectionBase(Of T As Class)
        Inherits Collection(Of T)

        ''' <summary>p_oElement joins (True) or leaves (False) the collection.</summary>
        Friend MustOverride Sub f_Attacher(ByVal p_oElement As T, ByVal p_blnAttacher As Boolean)

        ''' <summary>Called after each change.</summary>
        Friend MustOverride Sub f_Actualiser()

        Protected Overrides Sub InsertItem(ByVal p_intIndex As Integer, ByVal p_oElement As T)
            MyBase.InsertItem(p_intIndex, p_oElement)
            f_Attacher(p_oElement, True)
            f_Actualiser()
        End Sub

        Protected Overrides Sub SetItem(ByVal p_intIndex As Integer, ByVal p_oElement As T)
            f_Attacher(Me(p_intIndex), False)
            MyBase.SetItem(p_intIndex, p_oElement)
            f_Attacher(p_oElement, True)
            f_Actualiser()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal p_intIndex As Integer)
            f_Attacher(Me(p_intIndex), False)
            MyBase.RemoveItem(p_intIndex)
            f_Actualiser()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each l_oElement As T In Me
                f_Attacher(l_oElement, False)
            Next
            MyBase.ClearItems()
            f_Actualiser()
        End Sub

    End Class

    Public Class RibbonItemCollection
        Inherits RibbonCollectionBase(Of RibbonItem)

        Private _oProprietaire As IRibbonParent

        Friend Sub New(ByVal p_oProprietaire As IRibbonParent)
            _oProprietaire = p_oProprietaire
        End Sub

        ''' <summary>An item leaving keeps another holder it was given since.</summary>
        Friend Overrides Sub f_Attacher(ByVal p_oItem As RibbonItem, ByVal p_blnAttacher As Boolean)
            If p_blnAttacher Then
                p_oItem.Proprietaire = _oProprietaire
            ElseIf p_oItem.Proprietaire Is _oProprietaire Then
                p_oItem.Proprietaire = Nothing
            End If
        End Sub

        Friend Overrides Sub f_Actualiser()
            Dim l_oRibbon As Ribbon = _oProprietaire.f_Ribbon()
            If l_oRibbon IsNot Nothing Then l_oRibbon.f_Actualiser(True)
        End Sub

    End Class

    Public Class RibbonPanelCollection
        Inherits RibbonCollectionBase(Of RibbonPanel)

        Private _oTab As RibbonTab

        Friend Sub New(ByVal p_oTab As RibbonTab)
            _oTab = p_oTab
        End Sub

        Friend Overrides Sub f_Attacher(ByVal p_oPanel As RibbonPanel, ByVal p_blnAttacher As Boolean)
            p_oPanel.Tab = If(p_blnAttacher, _oTab, Nothing)
        End Sub

        Friend Overrides Sub f_Actualiser()
            _oTab.f_Redessiner(True)
        End Sub

    End Class

    Public Class RibbonTabCollection
        Inherits RibbonCollectionBase(Of RibbonTab)

        Private _oRibbon As Ribbon

        Friend Sub New(ByVal p_oRibbon As Ribbon)
            _oRibbon = p_oRibbon
        End Sub

        Friend Overrides Sub f_Attacher(ByVal p_oTab As RibbonTab, ByVal p_blnAttacher As Boolean)
            p_oTab.Ribbon = If(p_blnAttacher, _oRibbon, Nothing)
        End Sub

        ''' <summary>The active tab stays one of the collection: the first one otherwise.</summary>
        Friend Overrides Sub f_Actualiser()
            If _oRibbon.ActiveTab Is Nothing OrElse Not Contains(_oRibbon.ActiveTab) Then _oRibbon.ActiveTab = If(Count > 0, Me(0), Nothing)
            _oRibbon.f_Actualiser(True)
        End Sub

    End Class

End Namespace
