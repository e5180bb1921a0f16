' Stand-in for the ComponentFactory.Krypton.Toolkit library: the palette (the colours of the Krypton controls).
Imports System.ComponentModel

''' <summary>
''' The colours the Krypton controls paint with. A new palette holds a light blue look;
''' set its colours and hand it to KryptonManager.GlobalPalette to change every Krypton control.
''' </summary>
Public Class KryptonPalette
    Inherits Component

    ''' <summary>Forms and panels with PanelClient.</summary>
    Public ReadOnly Property PanelClient As New PaletteBack(Color.FromArgb(&HBF, &HDB, &HFF), Color.FromArgb(&HBF, &HDB, &HFF))
    ''' <summary>Panels with any other back style.</summary>
    Public ReadOnly Property PanelAlternate As New PaletteBack(Color.FromArgb(&HE3, &HEF, &HFF), Color.FromArgb(&HC4, &HDD, &HFF))
    Public ReadOnly Property ButtonNormal As New PaletteBack(Color.FromArgb(&HF2, &HF7, &HFF), Color.FromArgb(&HC9, &HDD, &HF7))
    Public ReadOnly Property ButtonTracking As New PaletteBack(Color.FromArgb(&HFF, &HF5, &HCC), Color.FromArgb(&HFF, &HD7, &H5E))
    Public ReadOnly Property ButtonPressed As New PaletteBack(Color.FromArgb(&HFC, &HC1, &H8A), Color.FromArgb(&HF9, &H8E, &H3D))
    Public ReadOnly Property ButtonChecked As New PaletteBack(Color.FromArgb(&HFF, &HD9, &HAA), Color.FromArgb(&HFF, &HB4, &H5E))
    Public ReadOnly Property ButtonCheckedTracking As New PaletteBack(Color.FromArgb(&HFF, &HC8, &H8A), Color.FromArgb(&HF9, &HA0, &H4A))
    Public Property BorderColor As Color = Color.FromArgb(&H6F, &H9D, &HD9)
    Public Property TextColor As Color = Color.FromArgb(&H15, &H42, &H8B)

    ''' <summary>
    ''' The background of a panel or form.
    ''' </summary>
    Friend Function PanelBack(ByVal style As PaletteBackStyle) As PaletteBack
        If style = PaletteBackStyle.PanelClient Then Return PanelClient
        Return PanelAlternate
    End Function

    ''' <summary>
    ''' The background of a button in a state; checked pressed shows as pressed, disabled as normal.
    ''' </summary>
    Friend Function ButtonBack(ByVal state As PaletteState) As PaletteBack
        Select Case state
            Case PaletteState.Tracking : Return ButtonTracking
            Case PaletteState.Pressed, PaletteState.CheckedPressed : Return ButtonPressed
            Case PaletteState.CheckedNormal : Return ButtonChecked
            Case PaletteState.CheckedTracking : Return ButtonCheckedTracking
            Case Else : Return ButtonNormal
        End Select
    End Function
End Class
