''' <summary>
''' Chooses what happens to a created message: always a draft, always sent, or sent only when the
''' ticked criteria hold. The criteria boxes are enabled only in that last mode.
''' </summary>
Public Class SendProcessingModeCtrl

    ''' <summary>
    ''' The resource captions are applied after InitializeComponent so they replace the designer's
    ''' text.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        rdoDraftAll.Text = My.Resources.SendModeDraftAll
        rdoAllSendToMulti.Text = My.Resources.SendModeAllSendToMulti
        rdoCriteria.Text = My.Resources.SendModeCriteria
        chkRecipients.Text = My.Resources.CriteriaRecipients
        chkSubject.Text = My.Resources.CriteriaSubject
        chkAttachments.Text = My.Resources.CriteriaAttachments
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Any state other than the two named buttons, including none checked, reads back as DraftAll.
    ''' </summary>
    Public Property ProcessingMode As RunSettings.SendProcessingMode
        Get
            If rdoAllSendToMulti.Checked Then
                Return RunSettings.SendProcessingMode.AllSendToMulti
            ElseIf rdoCriteria.Checked Then
                Return RunSettings.SendProcessingMode.SendWhenCriteriaMet
            Else
                Return RunSettings.SendProcessingMode.DraftAll
            End If
        End Get
        Set(ByVal value As RunSettings.SendProcessingMode)
            ' Unknown values fall back to DraftAll. The explicit update is needed because checking
            ' another button does not raise rdoCriteria's CheckedChanged if it was already
            ' unchecked, so the enabled state would otherwise stay stale.
            Select Case value
                Case RunSettings.SendProcessingMode.AllSendToMulti
                    rdoAllSendToMulti.Checked = True
                Case RunSettings.SendProcessingMode.SendWhenCriteriaMet
                    rdoCriteria.Checked = True
                Case Else
                    rdoDraftAll.Checked = True
            End Select
            updateCriteriaEnabled()
        End Set
    End Property

    ''' <summary>
    ''' Setting Nothing leaves the boxes as they are.
    ''' </summary>
    Public Property SendCriteria As SendCriteria
        Get
            ' A new object is built from the boxes on each read. Ticks are read even while the
            ' boxes are disabled, so they are kept in modes other than criteria.
            Dim ret As New SendCriteria
            ret.Recipients = chkRecipients.Checked
            ret.Subject = chkSubject.Checked
            ret.Attachments = chkAttachments.Checked
            Return ret
        End Get
        Set(ByVal value As SendCriteria)
            If value Is Nothing Then Exit Property
            chkRecipients.Checked = value.Recipients
            chkSubject.Checked = value.Subject
            chkAttachments.Checked = value.Attachments
        End Set
    End Property
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' CheckedChanged fires both when rdoCriteria becomes checked and when it becomes unchecked, so
    ''' this single handler also covers leaving that mode.
    ''' </summary>
    Private Sub rdoCriteria_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoCriteria.CheckedChanged
        updateCriteriaEnabled()
    End Sub

    Private Sub updateCriteriaEnabled()
        chkRecipients.Enabled = rdoCriteria.Checked
        chkSubject.Enabled = rdoCriteria.Checked
        chkAttachments.Enabled = rdoCriteria.Checked
    End Sub
#End Region

End Class
