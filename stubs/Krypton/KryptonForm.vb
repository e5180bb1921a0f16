' Stand-in for the ComponentFactory.Krypton.Toolkit library: the form and the panel.
Imports System.ComponentModel

''' <summary>
''' A form whose background comes from the global palette.
''' </summary>
Public Class KryptonForm
    Inherits Form
    Implements IPaletteUser

    Public Sub New()
        KryptonManager.Register(Me)
    End Sub

    Private Sub ApplyPalette() Implements IPaletteUser.ApplyPalette
        BackColor = KryptonManager.CurrentGlobalPalette.PanelClient.Color1
        Invalidate(True)
    End Sub

    Private m_loaded As Boolean = False

    ''' <summary>
    ''' Load comes once, as on Windows; Mono raises it again when the window is made anew (for
    ''' example after ShowInTaskbar changes).
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If m_loaded Then Return
        m_loaded = True
        MyBase.OnLoad(e)
    End Sub

    Private m_showing As Boolean = False
    Private m_hiddenWhileShowing As Boolean = False

    ''' <summary>
    ''' A form hidden while it is being shown (from Load) stays hidden, as on Windows, where the
    ''' handle that ShowInTaskbar re-creates there comes up hidden; Mono shows it all the same.
    ''' </summary>
    Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
        If m_showing Then
            If Not value Then m_hiddenWhileShowing = True
            MyBase.SetVisibleCore(value)
            Return
        End If
        m_showing = value
        MyBase.SetVisibleCore(value)
        m_showing = False
        If m_hiddenWhileShowing Then
            m_hiddenWhileShowing = False
            MyBase.SetVisibleCore(False)
        End If
    End Sub
End Class

''' <summary>
''' A panel that paints the palette's background for its PanelBackStyle.
''' </summary>
Public Class KryptonPanel
    Inherits Panel
    Implements IPaletteUser, ISupportInitialize

    Private m_style As PaletteBackStyle = PaletteBackStyle.PanelClient

    Public Sub New()
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
        KryptonManager.Register(Me)
    End Sub

    Public Property PanelBackStyle As PaletteBackStyle
        Get
            Return m_style
        End Get
        Set(ByVal value As PaletteBackStyle)
            m_style = value
            ApplyPalette()
        End Set
    End Property

    Private Sub ApplyPalette() Implements IPaletteUser.ApplyPalette
        ' The plain colour is what children with an ambient back colour take.
        BackColor = KryptonManager.CurrentGlobalPalette.PanelBack(m_style).Color1
        Invalidate(True)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        KryptonManager.CurrentGlobalPalette.PanelBack(m_style).Fill(e.Graphics, ClientRectangle)
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
End Class
