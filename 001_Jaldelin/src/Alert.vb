''' <summary>
''' Alert form based on ComponentFactory.Krypton.Toolkit.KryptonForm
''' </summary>
''' <remarks></remarks>
Public Class Alert
#Region " Properties "
    ''' <summary>
    ''' Gets a value indicating if we should star with Windows.
    ''' </summary>
    ''' <value><c>true</c> if [start with windows]; otherwise, <c>false</c>.</value>
    ''' <remarks></remarks>
    Friend ReadOnly Property StartWithWindows() As Boolean
        Get
            Return chkStart.Checked
        End Get
    End Property
    ''' <summary>
    ''' Gets a value indicating whether [alert in tray].
    ''' </summary>
    ''' <value><c>true</c> if [alert in tray]; otherwise, <c>false</c>.</value>
    ''' <remarks></remarks>
    Friend ReadOnly Property AlertTray() As Boolean
        Get
            Return chkAlert.Checked
        End Get
    End Property
#End Region
#Region " Events "
    ''' <summary>
    ''' Handles the Load event of the Alert control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"></see> instance containing the event data.</param>
    ''' <remarks></remarks>
    Private Sub Alert_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The alert box starts from the saved RunSettings value.
        chkAlert.Checked = RunSettings.AlertTray
        ' Custom mode is set first, then the app theme from RunSettings. The manager's settings
        ' are global, so they reach every Krypton control in the app, not only this dialog.
        KryptonManager.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Custom
        KryptonManager.GlobalPalette = RunSettings.GetTheme
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnOK control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"></see> instance containing the event data.</param>
    ''' <remarks></remarks>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' A ShowDialog caller checks this result. Closing a modal form hides it without disposing
        ' it, so StartWithWindows and AlertTray stay readable afterwards.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnCancel control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"></see> instance containing the event data.</param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' This matches the designer's button result and CancelButton, so Esc and this button both
        ' end with Cancel.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
#End Region
End Class
