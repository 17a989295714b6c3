' Holds the mailbox settings dialog and records in a public flag whether the user closed it by
' cancelling or confirming. Load clears the flag, so callers should read it only after the form
' closes. The port and SSL handlers pass each control value through a new AppSettingsMailbox and
' show back whatever it returns.
Imports SchedLib
Public Class SettingsMailbox
    ''' <summary>
    ''' Set True only by the cancel handlers; Load and the OK handlers set it False.
    ''' </summary>
    Public Pressed_Cancel_Mailbox As Boolean
    Public m_TraceFileLoc As String = "MailHandler-Trace.txt"
      Public Property TraceFileLoc() As String
        Get
            Return m_TraceFileLoc
        End Get
        Set(ByVal Value As String)
            m_TraceFileLoc = Value
        End Set
    End Property

    Private Sub chkSaveSettings_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSaveSettings.CheckStateChanged
        ' Skips the warning while the form is hidden, for example when the box is set in code
        ' before showing.
        If Me.Visible = False Then Exit Sub

        If chkSaveSettings.Checked = True Then
            MsgBox("!Warning! Your password will be saved (encrypted) on your device.", MsgBoxStyle.OkOnly, "Warning")
        End If
    End Sub

    Private Sub btnSettings_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Pressed_Cancel_Mailbox = True
        Me.Close()
    End Sub

    Private Sub Settings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Pressed_Cancel_Mailbox = False
        tbBoxName.Focus()
    End Sub

    Private Sub nudPort_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim AppSettings As New AppSettingsMailbox
        ' CInt throws if the text is not numeric; the control then shows the value read back from
        ' Port.
        AppSettings.Port = CInt(nudPort.Text)
        nudPort.Text = AppSettings.Port
    End Sub

    Private Sub chkSSL_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSSL.CheckStateChanged
        Dim AppSettings As New AppSettingsMailbox
        ' Checkbox state is written to PortSSL and then set from what PortSSL returns.
        AppSettings.PortSSL = chkSSL.Checked
        chkSSL.Checked = AppSettings.PortSSL
    End Sub

    Private Sub btnSettings_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Pressed_Cancel_Mailbox = False
        Me.Close()
    End Sub

    Private Sub miMailboxOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miMailboxOK.Click
        Pressed_Cancel_Mailbox = False
        Me.Close()
    End Sub

    Private Sub miMailboxCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miMailboxCancel.Click
        Pressed_Cancel_Mailbox = True
        Me.Close()
    End Sub

    Private Sub nudRefreshSocketRead_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudRefreshSocketRead.TextChanged
    End Sub
End Class
