Imports Infragistics.Win
Imports Infragistics.Win.UltraWinStatusBar
Imports ComSlabRes

Namespace Dialogs.RegForms
Partial Public Class PackageRegistrationDialog_MelneNia
    Implements PackageRegistrationDialog

    Public Event IsValid() Implements PackageRegistrationDialog.IsValid

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        ' show application version number
        appVerLbl.Text = "Application Version: " + MelneNiaResourcesManager.Version

        ' don't display this form
        mainGroup.Visible = False
        ' Both panels stay hidden until the Shown handler below makes them visible, so the form's
        ' contents only appear once the window is actually shown.
        mainPnl.Visible = False

        ' assign package owner with company name
        statusBar.Text = My.Application.Info.Copyright
        ' A stored registration email that is not blank is copied into the email box, and the
        ' terms box is ticked; if that changes its value, AgreeToTerms_CheckedChanged runs and
        ' enables both buttons.
        If (Not ComSlabController.ProjectManager._rpu.GetRegistrationEmail().Trim() = "") Then
            emailTxt.Text = ComSlabController.ProjectManager._rpu.GetRegistrationEmail()
            AgreeToTerms.Checked = True
        End If
        Icon = MelneNiaResourcesManager.SoftwareIcon
    End Sub

    ''' <summary>
    ''' Despite its name, this handler runs on Shown, not Load.
    ''' </summary>
    Private Sub PackageRegistrationDialog_Load(sender As Object, e As EventArgs) Handles Me.Shown
        ' display window
        mainGroup.Visible = True
        mainPnl.Visible = True
    End Sub

    ''' <summary>
    ''' Check unlocking key
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub validateBtn_Click(sender As Object, e As EventArgs) Handles validateBtn.Click
        ' A key rejected by ValidateUnlockingKey returns silently with no message.
        If ComSlabController.ProjectManager._rpu.ValidateUnlockingKey(keytext.Text.Trim()) = False Then
            Return
        End If

        ' The key path registers with an empty email and a True flag. The returned code is
        ' ignored, and the outcome is read from IsSoftwareUnlocked instead.
        ComSlabController.ProjectManager._rpu.RegisterSoftware("", True)

        If Not ComSlabController.ProjectManager._rpu.IsSoftwareUnlocked() Then
            MessageBox.Show("Invalid Unlocking Key!")
        Else
            RaiseEvent IsValid()
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Register software
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub regBtn_Click(sender As Object, e As EventArgs) Handles regBtn.Click

        ' A blank or whitespace-only email does nothing and shows no message.
        If Not emailTxt.Text.Trim() = "" Then
            If ComSlabController.ProjectManager._rpu.ValidateEmail(emailTxt.Text.Trim()) Then

                ' First registration stage
                Dim retValue As Integer
                retValue = ComSlabController.ProjectManager._rpu.RegisterSoftware(emailTxt.Text.Trim(), False)


                ' Only codes 0, 1 and 2 are handled. Code 1 keeps the dialog open for the emailed
                ' key; any other code leaves the dialog as it is without feedback.
                If retValue = 1 Then
                    MessageBox.Show("You will shortly be sent a validation key by email. Please check your Inbox.")
                ElseIf retValue = 0 Then
                    PassRegDialog()

                ElseIf retValue = 2 Then
                    Dim dr As DialogResult
                    dr = MessageBox.Show(MelneNiaResourcesManager.RegErrorMsg, "Registration Failure", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The box has only an OK button, so code 2 normally ends by passing the dialog
                    ' as well.
                    If dr = Windows.Forms.DialogResult.OK Then PassRegDialog()
                End If
            Else
                MessageBox.Show(emailTxt.Text.Trim() + " is invalid")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Raises IsValid and then hides the form, unlike cancel, which closes it.
    ''' </summary>
    Private Sub PassRegDialog()
        RaiseEvent IsValid()
        Me.Hide()
    End Sub


    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click
        Close()
    End Sub

    ''' <summary>
    ''' Both the register and validate buttons are usable only while the terms box is ticked.
    ''' </summary>
    Private Sub AgreeToTerms_CheckedChanged(sender As Object, e As EventArgs) Handles AgreeToTerms.CheckedChanged
        If (AgreeToTerms.Checked) Then
            regBtn.Enabled = True
            validateBtn.Enabled = True

        Else
            regBtn.Enabled = False
            validateBtn.Enabled = False
        End If


    End Sub
End Class
End Namespace
