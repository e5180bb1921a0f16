''' <summary>
''' The About dialog shown from the tray menu: hosts the About control, which centres itself in
''' its parent panel.
''' </summary>
Public Class AboutForm

    Private Sub AboutForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WriteLog("Entering AboutForm_Load..")
        ' The panel must be at least as large as the control, which centres itself when it loads.
        Dim w As Integer = Math.Max(Me.ctrlAbout.Width + 24, 300)
        Dim h As Integer = Math.Max(Me.ctrlAbout.Height + 24, 150)
        Me.ClientSize = New Size(w, h + Me.pnlButtons.Height)
        ' Enter closes the dialog rather than following the site link.
        Me.ActiveControl = Me.btnClose
    End Sub

    Private Sub pnlAbout_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlAbout.Resize
        ' Keeps the control centred when the panel changes size after it has loaded.
        Me.ctrlAbout.Left = Math.Max(0, (Me.pnlAbout.Width - Me.ctrlAbout.Width) \ 2)
        Me.ctrlAbout.Top = Math.Max(0, (Me.pnlAbout.Height - Me.ctrlAbout.Height) \ 2)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
