' Stand-in for the ComponentFactory.Krypton.Toolkit library: the palette. No form sets a colour of
' it, so it holds none; the stand-in controls paint in fixed colours of their own.
Imports System.ComponentModel

Public Class KryptonPalette
    Inherits Component
End Class
