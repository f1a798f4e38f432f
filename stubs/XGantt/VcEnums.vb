' Stand-in for the enums of the outside Gantt component (NETRONIC.XGantt), written from the
' program's callers only. Where the callers spell one value several ways, the other spellings are
' aliases of the value they mean.

#Region "Jours, motifs, statuts"

''' <summary>
''' Jour de la semaine (AddWorkday d'une semaine type).
''' </summary>
Public Enum VcWeekday
    vcMonday = 1
    vcTuesday = 2
    vcWednesday = 3
    vcThursday = 4
    vcFriday = 5
    vcSaturday = 6
    vcSunday = 7
    Monday = vcMonday
    Tuesday = vcTuesday
    Wednesday = vcWednesday
    Thursday = vcThursday
    Friday = vcFriday
    Saturday = vcSaturday
    Sunday = vcSunday
End Enum

''' <summary>
''' Motif de remplissage d'une couche, d'une entrée de table ou d'une grille calendaire.
''' Les valeurs 5, 6, 7 (diagonale arrière, croisillons, croisillons diagonaux) et 62 (dégradé
''' horizontal) sont passées en nombres par les appelants.
''' </summary>
Public Enum VcFillPattern
    vcPatternSolid = 1
    fpSolid_18 = vcPatternSolid
    PatternFill_VerticalLine = 2
    PatternFill_HorizontalLine = 3
    PatternFill_ForwardDiagonalLine = 4
    vcPatternVerticalGradientUp = 61
    gosUserPattern000 = 1000
    gosUserPattern001 = 1001
    gosUserPattern002 = 1002
    gosUserPattern003 = 1003
    gosUserPattern004 = 1004
    gosUserPattern005 = 1005
    gosUserPattern012 = 1012
    gosUserPattern013 = 1013
    gosUserPattern016 = 1016
    gosUserPattern017 = 1017
    gosUserPattern018 = 1018
    gosUserPattern019 = 1019
    gosUserPattern022 = 1022
    gosUserPattern023 = 1023
    gosUserPattern024 = 1024
    gosUserPattern025 = 1025
    gosUserPattern026 = 1026
    gosUserPattern027 = 1027
    gosUserPattern028 = 1028
    gosUserPattern029 = 1029
    gosUserPattern030 = 1030
    gosUserPattern031 = 1031
    gosUserPattern032 = 1032
    gosUserPattern033 = 1033
    gosUserPattern034 = 1034
    gosUserPattern035 = 1035
    gosUserPattern036 = 1036
    gosUserPattern037 = 1037
    gosUserPattern038 = 1038
    gosUserPattern039 = 1039
    gosUserPattern041 = 1041
    gosUserPattern042 = 1042
    gosUserPattern043 = 1043
    gosUserPattern044 = 1044
    gosUserPattern045 = 1045
    gosUserPattern046 = 1046
End Enum

''' <summary>
''' Réponse d'un gestionnaire d'évènement : refus, acceptation ou traitement par défaut.
''' </summary>
Public Enum VcReturnStatus
    vcReturnStatusFailure = 0
    vcRetStatFalse = vcReturnStatusFailure
    stFalse = vcReturnStatusFailure
    vcReturnStatusSuccess = 1
    vcRetStatOK = vcReturnStatusSuccess
    vcReturnStatusDefault = 2
    stDefault = vcReturnStatusDefault
End Enum

#End Region

#Region "Sélection, interaction"

''' <summary>
''' Noeuds retenus par VcNodeCollection.SelectNodes.
''' </summary>
Public Enum VcSelectionType
    vcAll = 0
    All = vcAll
    vcMarked = 1
    Marked = vcMarked
    vcSelected = vcMarked
    Selected = vcMarked
    vcAllVisible = 2
    vcAllInFilter = 3
End Enum

''' <summary>
''' Autre écriture de la sélection (frmGantt.NavigationSelection) : la sélection complète est
''' celle des noeuds marqués.
''' </summary>
Public Enum VgSelectType
    ST_FULL_SELECT = VcSelectionType.vcMarked
End Enum

''' <summary>
''' Sélection des groupes (VcGroupCollection.SelectGroups).
''' </summary>
Public Enum VcGroupSelectionType
    vcGroupSelectionAll = 0
    vcGroupSelectionMarked = 1
End Enum

''' <summary>
''' Mode du pointeur. La création de tâches est le mode utilisateur 2 et celle des liens le mode
''' utilisateur 4 : frmGanttIndus n'accepte une tâche dessinée qu'en mode 2 et un lien qu'en mode 4.
''' </summary>
Public Enum VcInteractionMode
    vcInteractionModeSelection = 0
    Pointer = vcInteractionModeSelection
    VcInteractionModeDefault = vcInteractionModeSelection
    imEdit = vcInteractionModeSelection
    vcInteractionModeUser2 = 2
    vcInteractionModeNodeCreation = vcInteractionModeUser2
    CreateNodes = vcInteractionModeUser2
    VcInteractionModeCreateTask = vcInteractionModeUser2
    imLink = vcInteractionModeUser2
    vcInteractionModeUser4 = 4
    vcInteractionModeLinkCreation = vcInteractionModeUser4
    CreateLinks = vcInteractionModeUser4
    VcInteractionModeCreateLink = vcInteractionModeUser4
    imSetBaseline = vcInteractionModeUser4
End Enum

''' <summary>
''' Déplacement permis d'un noeud à la souris.
''' </summary>
Public Enum VcNodeMoveMode
    vcMoveModeFree = 0
    vcMoveModeNo = 1
    gnmmFixed = vcMoveModeNo
    vcMoveModeHorizontalMovement = 2
End Enum

''' <summary>
''' Nature d'une modification de noeud (drapeaux) : 2 début tiré, 4 fin tirée, 8 noeud glissé,
''' 16 posé dans la ligne d'un autre groupe (24 : glissé dans un autre groupe).
''' </summary>
<Flags()> _
Public Enum VcModificationTypes
    vcStartModified = 2
    vcEndModified = 4
    vcMoved = 8
    vcMovedToGroup = 16
End Enum

''' <summary>
''' Ce que Reset efface.
''' </summary>
Public Enum VcResetAction
    vcResetData = 1
    ReloadNodes = 2
    vcResetLinks = 3
    ReloadGroups = 4
    vcResetCalendarSelection = 5
    ReloadStructure = 6
End Enum

''' <summary>
''' Pas d'un défilement horizontal (barre de défilement).
''' </summary>
Public Enum VcScrollAction
    saSmallStep = 1
    saSmallStepBack = 2
    saLargeStep = 3
    saLargeStepBack = 4
    saPageStep = 5
    saPageStepBack = 6
End Enum

#End Region

#Region "Vue et mise en page"

Public Enum VcHorizontalAlignment
    vcLeftAligned = 0
    Left = vcLeftAligned
    hrLeft = vcLeftAligned
    hrRight = 1
    ''' <summary>Centré (clic dans la vue globale).</summary>
    vcCenterAligned = 2
    ''' <summary>À gauche : une vue remise à la date de son début y reprend.</summary>
    vcHorizontalAlignDefault = vcLeftAligned
    vcGANTTDefaultHorizontalAlign = vcHorizontalAlignDefault
End Enum

Public Enum VcVerticalAlignment
    vcTopAligned = 0
    Top = vcTopAligned
    ''' <summary>Centré.</summary>
    vcGANTTDefaultAlign = 2
End Enum

Public Enum VcViewReferencePoint
    BottomLeft = 0
End Enum

Public Enum VcNodeReferencePoint
    BottomLeft = 0
    TopRight = 1
End Enum

Public Enum VcComponentType
    vcTable = 0
    vcTimeScale = 1
    ctLogo = 2
End Enum

''' <summary>
''' Objet sous le pointeur (bulle d'aide).
''' </summary>
Public Enum VcObjectType
    otNone = 0
    otNode = 1
    otGroup = 2
    otTimeScaleUnit = 3
End Enum

Public Enum VcWorldViewScrollBarMode
    vcWVScrollBarsOff = 0
    vcWVScrollBarsOn = 1
End Enum

Public Enum VcOrientation
    vcOrientPortrait = 0
    vcOrientLandscape = 1
End Enum

Public Enum VcBorderBoxPosition
    vcCenter = 0
End Enum

Public Enum VcBorderBoxType
    vcOneRow = 1
    vcTwoRow = 2
End Enum

Public Enum VcPrintOutputFormat
    Bmp = 0
End Enum

#End Region

#Region "Couches, calendriers"

Public Enum VcLayerSizeability
    vcLayerSizeabilityNONE = 0
    vcLayerSizeabilityHorizontal = 1
End Enum

Public Enum VcLayerShape
    vcLayerShapeRectangle = 0
    vcLayerShapeArrowRight = 1
End Enum

Public Enum VcFormatFieldPosition
    vcFormatFieldPositionMiddleLeft = 0
End Enum

Public Enum VcCalendarType
    vcCalendarTypeStandard = 0
    ''' <summary>Hors de ses propres périodes, le calendrier suit BaseCalendar.</summary>
    vcCalendarTypeDerivedFrom = 1
End Enum

#End Region

#Region "Textes fournis par l'application"

''' <summary>
''' Textes que le composant demande par VcTextEntrySupplying.
''' </summary>
Public Enum VcTextEntryIndex
    VcTEdi_Month_January = 3000
    VcTEdi_Month_February
    VcTEdi_Month_March
    VcTEdi_Month_April
    VcTEdi_Month_May
    VcTEdi_Month_June
    VcTEdi_Month_July
    VcTEdi_Month_August
    VcTEdi_Month_September
    VcTEdi_Month_October
    VcTEdi_Month_November
    VcTEdi_Month_December
    VcTEdi_Day_Monday
    VcTEdi_Day_Tuesday
    VcTEdi_Day_Wednesday
    VcTEdi_Day_Thursday
    VcTEdi_Day_Friday
    VcTEdi_Day_Saturday
    VcTEdi_Day_Sunday
    VcTEdi_PopupTitle_MoveTask_Complete
    VcTEdi_PopupTitle_MoveTask_MoveOnly
    VcTEdi_PopupTitle_DefineTask
    VcTEdi_Popup_Begin
    VcTEdi_Popup_End
    VcTEdi_Popup_editEndDateToolTip
    VcTEdi_Popup_editBeginDateToolTip
    VcTEdi_Popup_Days
    VcTEdi_Popup_Day
    VcTEdi_Popup_Duration
    VcTEdi_PopupTitle_ScaleSize_Height
    VcTEdi_PopupTitle_ScaleSize_Width
    VcTEdi_Popup_Delete_Link
    VcTEdi_PopupTitle_DuplicateTask
    VcTEdi_PrintingPopup_Configuration
    VcTEdi_PrintingPopup_Scale
    VcTEdi_PrintingPopup_ReduceEnlargeTo
    VcTEdi_PrintingPopup_ZoomFactor
    VcTEdi_PrintingPopup_FitTo
    VcTEdi_PrintingPopup_FitToWidth
    VcTEdi_PrintingPopup_FitToHeight
    VcTEdi_PrintingPopup_Options
    VcTEdi_PrintingPopup_DrawExternalFrame
    VcTEdi_PrintingPopup_SplitTask
    VcTEdi_PrintingPopup_SuppressVoidPage
    VcTEdi_PrintingPopup_AddBreakMarks
    VcTEdi_PrintingPopup_NumberPage
    VcTEdi_PrintingPopup_Comment
    VcTEdi_PrintingPopup_PrintDate
    VcTEdi_PrintingPopup_FitScale
    VcTEdi_PrintingPopup_Margin
    VcTEdi_PrintingPopup_Top
    VcTEdi_PrintingPopup_Bottom
    VcTEdi_PrintingPopup_Left
    VcTEdi_PrintingPopup_Right
    VcTEdi_PrintingPopup_Print
    VcTEdi_PrintingPopup_Colored
    VcTEdi_PrintingPopup_Shades_of_gray
    VcTEdi_PrintingPopup_Black_white
    VcTEdi_PrintingPopup_Alignment
    VcTEdi_Button_Cancel
    VcTEdi_Button_Apply
    VcTEdi_PopupTitle_HorizontalFit
    VcTEdi_Popup_Standard
    VcTEdi_Popup_ReduceEnlarge
    VcTEdi_Popup_RepeatTitlePalette
    VcTEdi_Popup_ShowTable
    VcTEdi_Popup_SameAppear
    VcTEdi_Popup_colTable
    VcTEdi_Popup_ShowDiagram
    VcTEdi_Popup_FromDate
    VcTEdi_Popup_ToDate
    VcTEdi_Popup_FillSheetWithEmptyMap
    VcTEdi_Popup_PaperOrientationPosition
    VcTEdi_Popup_DrawSheetFoldmarks
    VcTEdi_Popup_NumberingDirectionAlternatives
    VcTEdi_msgBox_PageDialog
    VcTEdi_Msg_MarginOutOfPaperSize_Left
    VcTEdi_Msg_MarginOutOfPaperSize_Top
    VcTEdi_Msg_MarginOutOfPaperSize_Right
    VcTEdi_Msg_MarginOutOfPaperSize_Bottom
    VcTEdi_Msg_NumberPage_Error_Too_Much_Column_Total_Page
    VcTEdi_msgBox_PagePosition
    VcTEdi_msgBox_SelectedPage
    VcTEdi_msgBox_NoPrinterInstall
    VcTEdi_msgBox_PrintImpossible
    VcTEdi_MenuFilePageConfiguration
    VcTEdi_MenuFilePrintPreviouWindow
    VcTEdi_MenuPrevious
    VcTEdi_MenuNext
    VcTEdi_MenuView_OnePage
    VcTEdi_MenuView_TwoPage
    VcTEdi_MenuPageConfiguration
    VcTEdi_MenuPrinterConfiguration
    VcTEdi_MenuPrint
    VcTEdi_MenuFullScreen
    VcTEdi_MenuPrintArea
End Enum

#End Region
