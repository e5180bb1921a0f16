' Stand-in for the ComponentFactory.Krypton.Toolkit library: the label and the check box.

''' <summary>
''' A label on its parent's background that sizes to its text.
''' </summary>
Public Class KryptonLabel
    Inherits Label

    Public ReadOnly Property Values As LabelValues

    Public Sub New()
        Values = New LabelValues(Me)
        AddHandler Values.Changed, Sub() Image = Values.ShownImage(Values.Image)
        AutoSize = True
        BackColor = Color.Transparent
    End Sub
End Class

''' <summary>
''' A check box on its parent's background that sizes to its text.
''' </summary>
Public Class KryptonCheckBox
    Inherits CheckBox

    Public ReadOnly Property Values As LabelValues

    Public Sub New()
        Values = New LabelValues(Me)
        AddHandler Values.Changed, Sub() Image = Values.ShownImage(Values.Image)
        AutoSize = True
        BackColor = Color.Transparent
        TextImageRelation = TextImageRelation.ImageBeforeText
    End Sub
End Class
