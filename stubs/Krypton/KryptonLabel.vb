' Stand-in for the ComponentFactory.Krypton.Toolkit library: the label and the check box.

''' <summary>
''' A label in the palette's text colour on its parent's background; it sizes to its text.
''' </summary>
Public Class KryptonLabel
    Inherits Label
    Implements IPaletteUser

    Private ReadOnly m_values As LabelValues

    Public Sub New()
        m_values = New LabelValues(Me)
        AddHandler m_values.Changed, AddressOf ValuesChanged
        AutoSize = True
        BackColor = Color.Transparent
        KryptonManager.Register(Me)
    End Sub

    Public ReadOnly Property Values As LabelValues
        Get
            Return m_values
        End Get
    End Property

    Private Sub ValuesChanged(ByVal sender As Object, ByVal e As EventArgs)
        Image = m_values.ShownImage(m_values.Image)
        ImageAlign = ContentAlignment.MiddleLeft
    End Sub

    Private Sub ApplyPalette() Implements IPaletteUser.ApplyPalette
        ForeColor = KryptonManager.CurrentGlobalPalette.TextColor
    End Sub
End Class

''' <summary>
''' A check box in the palette's text colour on its parent's background; it sizes to its text.
''' </summary>
Public Class KryptonCheckBox
    Inherits CheckBox
    Implements IPaletteUser

    Private ReadOnly m_values As LabelValues

    Public Sub New()
        m_values = New LabelValues(Me)
        AddHandler m_values.Changed, AddressOf ValuesChanged
        AutoSize = True
        BackColor = Color.Transparent
        KryptonManager.Register(Me)
    End Sub

    Public ReadOnly Property Values As LabelValues
        Get
            Return m_values
        End Get
    End Property

    Private Sub ValuesChanged(ByVal sender As Object, ByVal e As EventArgs)
        Image = m_values.ShownImage(m_values.Image)
        TextImageRelation = TextImageRelation.ImageBeforeText
    End Sub

    Private Sub ApplyPalette() Implements IPaletteUser.ApplyPalette
        ForeColor = KryptonManager.CurrentGlobalPalette.TextColor
    End Sub
End Class
