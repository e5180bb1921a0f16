' Stand-in for the ComponentFactory.Krypton.Toolkit library: the form and the panel.
Imports System.ComponentModel

''' <summary>
''' A form that loads once and stays hidden when hidden during Load, as on Windows.
''' </summary>
Public Class KryptonForm
    Inherits Form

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

    ''' <summary>
    ''' The window of a hidden form stays hidden when it is made anew (ShowInTaskbar changes), as on
    ''' Windows; Mono makes every re-created window visible.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            If Not Me.Visible Then cp.Style = cp.Style And Not &H10000000 ' WS_VISIBLE
            Return cp
        End Get
    End Property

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
''' A panel; its back style is kept.
''' </summary>
Public Class KryptonPanel
    Inherits Panel
    Implements ISupportInitialize

    Public Property PanelBackStyle As PaletteBackStyle

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
End Class
