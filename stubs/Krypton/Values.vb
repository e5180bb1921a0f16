' Stand-in for the ComponentFactory.Krypton.Toolkit library: the value objects behind the Values and State properties.

''' <summary>
''' A border: which sides are drawn.
''' </summary>
Public Class PaletteBorder
    Public Property DrawBorders As PaletteDrawBorders = PaletteDrawBorders.All

    ''' <summary>
    ''' Draws a one pixel line on each chosen side of the rectangle.
    ''' </summary>
    Friend Sub Draw(ByVal g As Graphics, ByVal r As Rectangle, ByVal c As Color)
        Using p As New Pen(c)
            Dim x2 As Integer = r.Right - 1
            Dim y2 As Integer = r.Bottom - 1
            If (DrawBorders And PaletteDrawBorders.Top) <> 0 Then g.DrawLine(p, r.Left, r.Top, x2, r.Top)
            If (DrawBorders And PaletteDrawBorders.Bottom) <> 0 Then g.DrawLine(p, r.Left, y2, x2, y2)
            If (DrawBorders And PaletteDrawBorders.Left) <> 0 Then g.DrawLine(p, r.Left, r.Top, r.Left, y2)
            If (DrawBorders And PaletteDrawBorders.Right) <> 0 Then g.DrawLine(p, x2, r.Top, x2, y2)
        End Using
    End Sub
End Class

''' <summary>
''' The look of one state of a control: its border.
''' </summary>
Public Class PaletteTriple
    Public ReadOnly Property Border As New PaletteBorder
End Class

''' <summary>
''' The content of a label or check box: Text is the owner's Text; a changed image is handed to the owner.
''' </summary>
Public Class LabelValues
    Private ReadOnly m_owner As Control
    Private m_image As Image
    Private m_transparent As Color = Color.Empty
    Private m_shownFrom As Image
    Private m_shown As Image

    Friend Event Changed As EventHandler

    Friend Sub New(ByVal owner As Control)
        m_owner = owner
    End Sub

    Public Property Text As String
        Get
            Return m_owner.Text
        End Get
        Set(ByVal value As String)
            m_owner.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Kept, not shown.
    ''' </summary>
    Public Property ExtraText As String

    Public Property Image As Image
        Get
            Return m_image
        End Get
        Set(ByVal value As Image)
            m_image = value
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Set
    End Property

    ''' <summary>
    ''' A colour drawn as transparent in the image.
    ''' </summary>
    Public Property ImageTransparentColor As Color
        Get
            Return m_transparent
        End Get
        Set(ByVal value As Color)
            m_transparent = value
            m_shownFrom = Nothing
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Set
    End Property

    ''' <summary>
    ''' The image as shown: a copy with ImageTransparentColor made transparent, when one is set.
    ''' </summary>
    Friend Function ShownImage(ByVal img As Image) As Image
        If img Is Nothing OrElse m_transparent.IsEmpty OrElse m_transparent.A = 0 OrElse Not TypeOf img Is Bitmap Then Return img
        If img IsNot m_shownFrom Then
            Dim copy As New Bitmap(img)
            copy.MakeTransparent(m_transparent)
            m_shownFrom = img
            m_shown = copy
        End If
        Return m_shown
    End Function
End Class

''' <summary>
''' The content of a button: as a label's, plus an image per state.
''' </summary>
Public Class ButtonValues
    Inherits LabelValues

    Public ReadOnly Property ImageStates As New ButtonImageStates

    Friend Sub New(ByVal owner As Control)
        MyBase.New(owner)
    End Sub
End Class

''' <summary>
''' Images that replace a button's image in one state; the forms set none.
''' </summary>
Public Class ButtonImageStates
    Public Property ImageDisabled As Image
    Public Property ImageNormal As Image
    Public Property ImageTracking As Image
    Public Property ImagePressed As Image
    Public Property ImageCheckedNormal As Image
    Public Property ImageCheckedTracking As Image
    Public Property ImageCheckedPressed As Image
End Class
