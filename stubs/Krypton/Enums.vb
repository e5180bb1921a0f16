' Stand-in for the ComponentFactory.Krypton.Toolkit library: the enumerations the forms use.

''' <summary>
''' Which palette the KryptonManager applies; Custom uses its GlobalPalette.
''' </summary>
Public Enum PaletteModeManager
    ProfessionalSystem
    Office2007Blue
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
''' The background of a KryptonPanel; PanelClient takes the palette's client colours, the others its alternate colours.
''' </summary>
Public Enum PaletteBackStyle
    PanelClient
    PanelAlternate
    PanelRibbonTab
    GridHeaderColumnList
End Enum

''' <summary>
''' The sides of a control that get a border line.
''' </summary>
<Flags()> _
Public Enum PaletteDrawBorders
    None = 0
    Top = 1
    Bottom = 2
    Left = 4
    Right = 8
    All = 15
End Enum

''' <summary>
''' Where a drop button's arrow points and its menu opens.
''' </summary>
Public Enum VisualOrientation
    Top
    Bottom
    Left
    Right
End Enum
