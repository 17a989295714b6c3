Public Class WindowTests

    Private Shared Sub ClearSettings()
        Dim xSettings As New AppSettingsCollection
        xSettings.SettingsScheduler.Clear()
        xSettings.SettingsMailbox.Clear()
        xSettings.Save()
    End Sub

    <Fact>
    Public Sub MailboxAddEditCancelDelete()
        ClearSettings()
        Dim xWindow As SchedHandler = StartForm(Function() New SchedHandler)
        Try
            ClickAndAnswer(Of SettingsMailbox)(xWindow, xWindow.miImapIdleMailboxNew,
                Sub(d)
                    d.tbBoxName.Text = "Home"
                    d.tbBoxFolder.Text = "INBOX;Work;"
                    d.chkBoxActiveIdle.Checked = False
                    d.tbServer.Text = "localhost"
                    d.nudPort.Text = "10143"
                    d.tbUserName.Text = "sched"
                    d.tbPassword.Text = "secret"
                    d.chkSaveSettings.Checked = False
                    d.miMailboxOK.PerformClick()
                End Sub)
            Assert.Equal({"Home(Idle-Dis)"}, Items(xWindow.lstMailboxes))
            Dim xStored As AppSettingsMailbox = New AppSettingsCollection().SettingsMailbox("Home")
            Assert.Equal(New Object() {"INBOX;Work;", False, "localhost", 10143, "sched", ""},
                         New Object() {xStored.MailboxFolder, xStored.MailboxActiveIdle, xStored.Server, xStored.Port, xStored.Username, xStored.Password})

            ' Edit shows what is stored, renames and stores the password.
            OnUI(xWindow, Sub() xWindow.lstMailboxes.SelectedIndex = 0)
            ClickAndAnswer(Of SettingsMailbox)(xWindow, xWindow.btnEdit,
                Sub(d)
                    Assert.Equal({"Home", "INBOX;Work;", "10143", "sched", ""},
                                 {d.tbBoxName.Text, d.tbBoxFolder.Text, d.nudPort.Text, d.tbUserName.Text, d.tbPassword.Text})
                    d.tbBoxName.Text = "Office"
                    d.chkBoxActiveIdle.Checked = True
                    d.tbPassword.Text = "secret"
                    d.chkSaveSettings.Checked = True
                    d.miMailboxOK.PerformClick()
                End Sub)
            Assert.Equal({"Office"}, Items(xWindow.lstMailboxes))
            Dim xSettings As New AppSettingsCollection
            Assert.False(xSettings.SettingsMailbox.ContainsKey("Home"))
            Assert.Equal("secret", xSettings.SettingsMailbox("Office").Password)

            ' Cancel stores nothing.
            ClickAndAnswer(Of SettingsMailbox)(xWindow, xWindow.miImapIdleMailboxNew,
                Sub(d)
                    d.tbBoxName.Text = "Other"
                    d.miMailboxCancel.PerformClick()
                End Sub)
            Assert.Equal({"Office"}, Items(xWindow.lstMailboxes))
            Assert.Equal({"Office"}, New AppSettingsCollection().SettingsMailbox.Keys.ToArray)

            OnUI(xWindow, Sub()
                              xWindow.lstMailboxes.SelectedIndex = 0
                              xWindow.btnDelete.PerformClick()
                          End Sub)
            Assert.Empty(Items(xWindow.lstMailboxes))
            Assert.Empty(New AppSettingsCollection().SettingsMailbox)
        Finally
            CloseForm(xWindow)
        End Try
    End Sub

End Class
