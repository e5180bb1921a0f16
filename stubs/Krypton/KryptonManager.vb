' Stand-in for the ComponentFactory.Krypton.Toolkit library: the manager that holds the palette.
Imports System.ComponentModel

''' <summary>
''' Holds the palette and its mode, as the forms set them.
''' </summary>
Public Class KryptonManager
    Inherits Component

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub

    Public Property GlobalPaletteMode As PaletteModeManager
    Public Property GlobalPalette As KryptonPalette
End Class
