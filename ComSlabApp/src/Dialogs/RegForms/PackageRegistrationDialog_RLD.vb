' Runs the registration window, where the user either asks for an unlocking key by email or enters
' a key to unlock the software, both through ProjectManager._rpu. Both success paths raise IsValid
' and hide the form rather than closing it. The two action buttons work only while AgreeToTerms is
' checked, and a stored registration email fills in the field and ticks that box.
Imports ComSlabController
Imports ComSlabRes

Namespace Dialogs.RegForms
Public Class PackageRegistrationDialog_RLD
    Implements PackageRegistrationDialog


    Public Event IsValid() Implements PackageRegistrationDialog.IsValid
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        appVerLbl.Text = "Application Version: " & ComSlabRes.MelneNiaResourcesManager.Version

        ' These stay hidden until the window is shown, when the Shown handler below reveals them.
        mainGroup.Visible = False
        mainPnl.Visible = False
        statusBar.Text = My.Application.Info.Copyright
        If ProjectManager._rpu.GetRegistrationEmail().Trim() <> "" Then
            emailTxt.Text = ProjectManager._rpu.GetRegistrationEmail()
            ' Setting Checked here fires AgreeToTerms_CheckedChanged, which enables both buttons.
            AgreeToTerms.Checked = True
        End If
        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = MelneNiaResourcesManager.SoftwareIcon
    End Sub

    ''' <summary>
    ''' Despite its name, this runs on Shown, not Load.
    ''' </summary>
    Private Sub PackageRegistrationDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        mainGroup.Visible = True
        mainPnl.Visible = True
    End Sub

    Private Sub validateBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles validateBtn.Click
        ' A key that fails validation stops here with no message, and the unlock state is checked
        ' again after RegisterSoftware.
        If ProjectManager._rpu.ValidateUnlockingKey(keytext.Text.Trim()) = True Then
            ProjectManager._rpu.RegisterSoftware("", True)
            If ProjectManager._rpu.IsSoftwareUnlocked() = True Then
                RaiseEvent IsValid()
                Me.Hide()
            Else
                MessageBox.Show("Invalid Unlocking Key!")
            End If
        End If
    End Sub

    Private Sub regBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles regBtn.Click
        If emailTxt.Text.Trim() <> "" Then
            If ProjectManager._rpu.ValidateEmail(emailTxt.Text.Trim()) = True Then
                Dim audialogresults As New DialogResult
                Dim regresult As Integer

                ' Result codes: 1 leaves the dialog open after the email notice, 0 passes at once,
                ' 2 passes once the failure box returns OK, and any other value does nothing.
                regresult = ProjectManager._rpu.RegisterSoftware(emailTxt.Text.Trim(), False)
                If regresult = 1 Then
                    MessageBox.Show("You will shortly be sent a validation key by email. Please check your Inbox.")
                ElseIf regresult = 0 Then
                    PassRegDialog()
                ElseIf regresult = 2 Then
                    audialogresults = MessageBox.Show(MelneNiaResourcesManager.RegErrorMsg, "Registration Failure", MessageBoxButtons.OK, MessageBoxIcon.Information) 'result is that of the MessageBox variable recording 'OK'=1 & 'Cancel'=2
                    If audialogresults = DialogResult.OK Then

                        PassRegDialog()
                    End If
                End If
            Else
                MessageBox.Show(emailTxt.Text.Trim & " is invalid")
            End If
        End If

    End Sub
    ''' <summary>
    ''' The shared success path raises IsValid before the form is hidden.
    ''' </summary>
    Private Sub PassRegDialog()
        RaiseEvent IsValid()
        Me.Hide()
    End Sub
    Private Sub cancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBtn.Click
        Close()
    End Sub

    Private Sub AgreeToTerms_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgreeToTerms.CheckedChanged
        If AgreeToTerms.Checked Then
            regBtn.Enabled = True
            validateBtn.Enabled = True
        Else
            regBtn.Enabled = False
            validateBtn.Enabled = False
        End If
    End Sub

End Class
End Namespace
