' Stand-in for the ComponentFactory.Krypton.Toolkit library: the manager that holds the global palette.
Imports System.ComponentModel

''' <summary>
''' Implemented by the Krypton controls: take the colours of the current global palette.
''' </summary>
Friend Interface IPaletteUser
    Sub ApplyPalette()
End Interface

''' <summary>
''' Holds the palette for the whole application. The settings are global: setting them on any
''' manager repaints every Krypton control that exists.
''' </summary>
Public Class KryptonManager
    Inherits Component

    Private Shared s_mode As PaletteModeManager = PaletteModeManager.Office2007Blue
    Private Shared s_palette As KryptonPalette
    Private Shared ReadOnly s_default As New KryptonPalette
    Private Shared ReadOnly s_users As New List(Of WeakReference)

    Public Sub New()
    End Sub

    Public Sub New(ByVal container As IContainer)
        Me.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

    Public Property GlobalPaletteMode As PaletteModeManager
        Get
            Return s_mode
        End Get
        Set(ByVal value As PaletteModeManager)
            s_mode = value
            ApplyToAll()
        End Set
    End Property

    Public Property GlobalPalette As KryptonPalette
        Get
            Return s_palette
        End Get
        Set(ByVal value As KryptonPalette)
            s_palette = value
            ApplyToAll()
        End Set
    End Property

    ''' <summary>
    ''' The palette in use: the global palette in Custom mode, else the built-in one.
    ''' </summary>
    Public Shared ReadOnly Property CurrentGlobalPalette As KryptonPalette
        Get
            If s_mode = PaletteModeManager.Custom AndAlso s_palette IsNot Nothing Then Return s_palette
            Return s_default
        End Get
    End Property

    ''' <summary>
    ''' Records a Krypton control so later palette changes reach it.
    ''' </summary>
    Friend Shared Sub Register(ByVal user As IPaletteUser)
        SyncLock s_users
            s_users.RemoveAll(Function(w) Not w.IsAlive)
            s_users.Add(New WeakReference(user))
        End SyncLock
        user.ApplyPalette()
    End Sub

    Private Shared Sub ApplyToAll()
        Dim users As New List(Of IPaletteUser)
        SyncLock s_users
            For Each w As WeakReference In s_users
                Dim u As IPaletteUser = TryCast(w.Target, IPaletteUser)
                If u IsNot Nothing Then users.Add(u)
            Next
        End SyncLock
        For Each u As IPaletteUser In users
            Dim c As Control = TryCast(u, Control)
            If c Is Nothing OrElse c.IsDisposed Then Continue For
            If c.IsHandleCreated AndAlso c.InvokeRequired Then
                c.BeginInvoke(New MethodInvoker(AddressOf u.ApplyPalette))
            Else
                u.ApplyPalette()
            End If
        Next
    End Sub
End Class
