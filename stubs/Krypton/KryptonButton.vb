' Stand-in for the ComponentFactory.Krypton.Toolkit library: the push, check and drop buttons.

''' <summary>
''' A button painted in a colour per state (normal, tracking, pressed, checked) with the image and
''' text of Values and the borders of StateNormal.
''' </summary>
Public Class KryptonButton
    Inherits Button

    Private ReadOnly m_values As ButtonValues
    Private m_tracking As Boolean
    Private m_pressed As Boolean
    Private m_fixed As Boolean
    Private m_fixedState As PaletteState

    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint, True)
        m_values = New ButtonValues(Me)
        AddHandler m_values.Changed, Sub(s, e) Invalidate()
    End Sub

    Public ReadOnly Property Values As ButtonValues
        Get
            Return m_values
        End Get
    End Property

    Public ReadOnly Property StateNormal As New PaletteTriple

    ''' <summary>
    ''' Fixes the look to one state; mouse moves no longer change it.
    ''' </summary>
    Public Sub SetFixedState(ByVal state As PaletteState)
        m_fixed = True
        m_fixedState = state
        Invalidate()
    End Sub

    ''' <summary>
    ''' True when the button shows as checked.
    ''' </summary>
    Protected Overridable ReadOnly Property ShowsChecked As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Width kept free on the right for a drop arrow.
    ''' </summary>
    Protected Overridable ReadOnly Property ArrowWidth As Integer
        Get
            Return 0
        End Get
    End Property

    Friend Function CurrentState() As PaletteState
        If Not Enabled Then Return PaletteState.Disabled
        If m_fixed Then Return m_fixedState
        If ShowsChecked Then
            If m_pressed Then Return PaletteState.CheckedPressed
            Return If(m_tracking, PaletteState.CheckedTracking, PaletteState.CheckedNormal)
        End If
        If m_pressed Then Return PaletteState.Pressed
        Return If(m_tracking, PaletteState.Tracking, PaletteState.Normal)
    End Function

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        m_tracking = True
        Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        m_tracking = False
        m_pressed = False
        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then m_pressed = True
        Invalidate()
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        m_pressed = False
        Invalidate()
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        Invalidate()
        MyBase.OnEnabledChanged(e)
    End Sub

    ''' <summary>
    ''' Paints with fixed system colours chosen by state, and draws only the StateNormal border
    ''' whatever the state. Krypton takes the colours and borders for the current state from its
    ''' palette.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim state As PaletteState = CurrentState()
        Dim r As Rectangle = ClientRectangle
        Select Case state
            Case PaletteState.Tracking, PaletteState.CheckedTracking : g.Clear(SystemColors.ControlLightLight)
            Case PaletteState.Pressed, PaletteState.CheckedPressed, PaletteState.CheckedNormal : g.Clear(SystemColors.ControlDark)
            Case Else : g.Clear(SystemColors.Control)
        End Select

        ' Image then text, centred together in the content area.
        Dim area As Rectangle = Rectangle.Inflate(r, -3, -3)
        area.Width -= ArrowWidth
        Dim fore As Color = If(Enabled, SystemColors.ControlText, SystemColors.GrayText)
        ' Values.ImageStates is never read here, so every state shows the same image. Krypton
        ' shows the image set for the current state when there is one.
        Dim img As Image = m_values.ShownImage(m_values.Image)
        Dim txt As String = Text
        Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis
        Dim imgSize As Size = Size.Empty
        If img IsNot Nothing Then
            imgSize = img.Size
            If imgSize.Height > area.Height AndAlso area.Height > 0 Then imgSize = New Size(imgSize.Width * area.Height \ imgSize.Height, area.Height)
        End If
        Dim textSize As Size = Size.Empty
        If Not String.IsNullOrEmpty(txt) Then textSize = TextRenderer.MeasureText(g, txt, Font, area.Size, flags)
        Dim gap As Integer = If(img IsNot Nothing AndAlso textSize.Width > 0, 4, 0)
        Dim x As Integer = area.X + Math.Max(0, (area.Width - imgSize.Width - gap - textSize.Width) \ 2)
        If img IsNot Nothing Then
            Dim y As Integer = area.Y + (area.Height - imgSize.Height) \ 2
            If Enabled Then
                g.DrawImage(img, New Rectangle(x, y, imgSize.Width, imgSize.Height))
            Else
                ControlPaint.DrawImageDisabled(g, img, x, y, Color.Transparent)
            End If
            x += imgSize.Width + gap
        End If
        If textSize.Width > 0 Then
            TextRenderer.DrawText(g, txt, Font, New Rectangle(x, area.Y, Math.Max(0, area.Right - x), area.Height), fore, flags)
        End If

        PaintArrow(g, r, fore)
        StateNormal.Border.Draw(g, r, SystemColors.ControlDark)
        If Focused AndAlso ShowFocusCues Then ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(r, -3, -3))
    End Sub

    ''' <summary>
    ''' Draws a drop arrow in the space kept by ArrowWidth; nothing here.
    ''' </summary>
    Protected Overridable Sub PaintArrow(ByVal g As Graphics, ByVal r As Rectangle, ByVal c As Color)
    End Sub
End Class

''' <summary>
''' A button that toggles Checked on each click and shows as pressed while checked.
''' </summary>
Public Class KryptonCheckButton
    Inherits KryptonButton

    Private m_checked As Boolean

    Public Event CheckedChanged As EventHandler

    Public Property Checked As Boolean
        Get
            Return m_checked
        End Get
        Set(ByVal value As Boolean)
            If m_checked = value Then Return
            m_checked = value
            Invalidate()
            RaiseEvent CheckedChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Protected Overrides ReadOnly Property ShowsChecked As Boolean
        Get
            Return m_checked
        End Get
    End Property

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        Checked = Not Checked
        MyBase.OnClick(e)
    End Sub
End Class

''' <summary>
''' A button with a drop arrow whose click opens its KryptonContextMenu below it (above for Top).
''' With Splitter set only a click on the arrow opens the menu.
''' </summary>
Public Class KryptonDropButton
    Inherits KryptonButton

    Public Property KryptonContextMenu As KryptonContextMenu
    Public Property Splitter As Boolean = True
    Public Property DropDownOrientation As VisualOrientation = VisualOrientation.Bottom

    Protected Overrides ReadOnly Property ArrowWidth As Integer
        Get
            Return 14
        End Get
    End Property

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
        Dim onArrow As Boolean = PointToClient(Control.MousePosition).X >= Width - ArrowWidth - 3
        If KryptonContextMenu IsNot Nothing AndAlso (Not Splitter OrElse onArrow) Then
            KryptonContextMenu.Show(Me, DropDownOrientation)
        End If
    End Sub

    Protected Overrides Sub PaintArrow(ByVal g As Graphics, ByVal r As Rectangle, ByVal c As Color)
        Dim cx As Integer = r.Right - 3 - ArrowWidth \ 2
        Dim cy As Integer = r.Top + r.Height \ 2
        Dim d As Integer = If(DropDownOrientation = VisualOrientation.Top, -2, 2)
        Using br As New SolidBrush(c)
            g.FillPolygon(br, {New Point(cx - 4, cy - d), New Point(cx + 4, cy - d), New Point(cx, cy + d)})
        End Using
    End Sub
End Class
