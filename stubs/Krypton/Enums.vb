' Stand-in for the ComponentFactory.Krypton.Toolkit library: the enumerations the forms use.

''' <summary>
''' Which palette the KryptonManager applies; Custom uses its GlobalPalette.
''' </summary>
Public Enum PaletteModeManager
    Custom
End Enum

''' <summary>
''' The look of a button: the mouse state, and whether it shows as checked.
''' </summary>
Public Enum PaletteState
    Disabled
    Normal
    Tracking
    Pressed
    CheckedNormal
    CheckedTracking
    CheckedPressed
End Enum

''' <summary>
''' The background of a KryptonPanel.
''' </summary>
Public Enum PaletteBackStyle
    PanelClient
    PanelRibbonTab
    GridHeaderColumnList
End Enum

''' <summary>
''' The sides of a control that get a border line.
''' </summary>
<Flags()> _
Public Enum PaletteDrawBorders
    Top = 1
    Bottom = 2
    Left = 4
    Right = 8
    All = 15
End Enum

''' <summary>
''' Where a drop button's menu opens: below it, or above it for Top.
''' </summary>
Public Enum VisualOrientation
    Top
    Bottom
End Enum
