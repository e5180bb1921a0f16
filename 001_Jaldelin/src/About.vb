Public Class About

    Dim m_version As String = "2.0.0.0"

    Private Sub lblLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLink.LinkClicked
        LaunchProcess("http://www.tray-tool.example/")
    End Sub

    Private Sub btnUpdates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdates.Click
        UpdateCheck(True, False)
    End Sub

    Private Sub About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not Me.DesignMode Then
            ' Outside the designer, the hard-coded version is replaced by the version of
            ' Jaldelin.dll in the application folder.
            m_version = System.Reflection.Assembly.LoadFile(My.Application.Info.DirectoryPath & "\Jaldelin.dll").GetName.Version.ToString()
        End If

        ' Centres the dialog inside its parent, so the form needs a parent when it loads.
        Me.Left = (Me.Parent.Width - Me.Width) / 2
        Me.Top = (Me.Parent.Height - Me.Height) / 2

        lblVersion.Text = String.Format(lblVersion.Text, m_version)
        lblCopyright.Text = lblCopyright.Text.Replace("yyyy", Now.Year)
        CheckUIVisibility(btnUpdates, "UI.About.btnUpdates")

        If Not Me.DesignMode Then
            If Client.dl > 0 And Client.iph Then
                'if trial, show expiration date
                lblExpiresDate.Text = CDate(Now.ToShortDateString).AddDays(Client.dl).ToLongDateString
                lblExpires.Visible = True
                lblExpiresDate.Visible = True
            Else
                'if not a trial, hide all trial upgrade info
                lblExpires.Visible = False
                lblExpiresDate.Visible = False

            End If
        End If
    End Sub

End Class
