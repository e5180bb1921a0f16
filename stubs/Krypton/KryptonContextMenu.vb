' Stand-in for the ComponentFactory.Krypton.Toolkit library: the context menu and its radio items.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

''' <summary>
''' A menu of Krypton items, shown as a ContextMenuStrip built from its items each time it opens.
''' </summary>
Public Class KryptonContextMenu
    Inherits Component

    Private ReadOnly m_items As New KryptonContextMenuCollection

    Public ReadOnly Property Items As KryptonContextMenuCollection
        Get
            Return m_items
        End Get
    End Property

    Public Property Tag As Object

    ''' <summary>
    ''' Opens the menu below the control, or above it for Top.
    ''' </summary>
    Friend Sub Show(ByVal caller As Control, ByVal orientation As VisualOrientation)
        Dim strip As New ContextMenuStrip
        Dim keepOpen As Boolean = False
        For Each item As KryptonContextMenuItemBase In m_items
            strip.Items.Add(item.CreateToolStripItem())
        Next
        AddHandler strip.ItemClicked, Sub(s, e)
                                          Dim item As KryptonContextMenuItemBase = TryCast(e.ClickedItem.Tag, KryptonContextMenuItemBase)
                                          keepOpen = item IsNot Nothing AndAlso Not item.AutoClose
                                      End Sub
        AddHandler strip.Closing, Sub(s, e)
                                      If e.CloseReason = ToolStripDropDownCloseReason.ItemClicked AndAlso keepOpen Then
                                          e.Cancel = True
                                          For Each tsi As ToolStripItem In strip.Items
                                              Dim item As KryptonContextMenuItemBase = TryCast(tsi.Tag, KryptonContextMenuItemBase)
                                              If item IsNot Nothing Then item.UpdateToolStripItem(tsi)
                                          Next
                                      End If
                                      keepOpen = False
                                  End Sub
        AddHandler strip.Closed, Sub(s, e) caller.BeginInvoke(New MethodInvoker(AddressOf strip.Dispose))
        If orientation = VisualOrientation.Top Then
            strip.Show(caller, New Point(0, 0), ToolStripDropDownDirection.AboveRight)
        Else
            strip.Show(caller, New Point(0, caller.Height), ToolStripDropDownDirection.BelowRight)
        End If
    End Sub
End Class

''' <summary>
''' The items of a KryptonContextMenu; an item knows the collection it is in.
''' </summary>
Public Class KryptonContextMenuCollection
    Inherits Collection(Of KryptonContextMenuItemBase)

    Public Sub AddRange(ByVal items As KryptonContextMenuItemBase())
        For Each item As KryptonContextMenuItemBase In items
            Add(item)
        Next
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As KryptonContextMenuItemBase)
        MyBase.InsertItem(index, item)
        item.Owner = Me
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As KryptonContextMenuItemBase)
        Me(index).Owner = Nothing
        MyBase.SetItem(index, item)
        item.Owner = Me
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Me(index).Owner = Nothing
        MyBase.RemoveItem(index)
    End Sub

    Protected Overrides Sub ClearItems()
        For Each item As KryptonContextMenuItemBase In Me
            item.Owner = Nothing
        Next
        MyBase.ClearItems()
    End Sub
End Class

''' <summary>
''' An item of a KryptonContextMenu.
''' </summary>
Public MustInherit Class KryptonContextMenuItemBase
    Inherits Component

    Friend Property Owner As KryptonContextMenuCollection

    ''' <summary>
    ''' Whether a click on the item closes the menu.
    ''' </summary>
    Public Property AutoClose As Boolean = True

    Friend MustOverride Function CreateToolStripItem() As ToolStripItem

    Friend MustOverride Sub UpdateToolStripItem(ByVal tsi As ToolStripItem)
End Class

''' <summary>
''' A menu item that is one of a group: a click checks it, and checking it unchecks the other
''' radio items of the same menu.
''' </summary>
Public Class KryptonContextMenuRadioButton
    Inherits KryptonContextMenuItemBase

    Private m_checked As Boolean

    Public Event CheckedChanged As EventHandler

    Public Property Text As String = ""
    Public Property Image As Image
    Public Property Tag As Object

    Public Property Checked As Boolean
        Get
            Return m_checked
        End Get
        Set(ByVal value As Boolean)
            If m_checked = value Then Return
            m_checked = value
            If value AndAlso Owner IsNot Nothing Then
                For Each other As KryptonContextMenuItemBase In Owner
                    Dim rb As KryptonContextMenuRadioButton = TryCast(other, KryptonContextMenuRadioButton)
                    If rb IsNot Nothing AndAlso rb IsNot Me Then rb.Checked = False
                Next
            End If
            RaiseEvent CheckedChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Friend Overrides Function CreateToolStripItem() As ToolStripItem
        Dim tsi As New ToolStripMenuItem(Text, Image)
        tsi.Tag = Me
        UpdateToolStripItem(tsi)
        AddHandler tsi.Click, Sub(s, e) Checked = True
        Return tsi
    End Function

    Friend Overrides Sub UpdateToolStripItem(ByVal tsi As ToolStripItem)
        CType(tsi, ToolStripMenuItem).Checked = m_checked
    End Sub
End Class
