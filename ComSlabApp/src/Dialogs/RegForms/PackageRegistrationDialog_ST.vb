' Drives software registration through the shared ProjectManager._rpu object: the user either
' requests an unlocking key by email or enters a key to unlock the product. The constructor
' prefills any email returned by GetRegistrationEmail and ticks the terms box. Both action buttons
' are enabled only while that box is checked. Either successful path raises IsValid and hides the
' form, while Cancel closes it.
Imports Infragistics.Win
Imports ComSlabController

Namespace Dialogs.RegForms
Public Class PackageRegistrationDialog_ST : Implements PackageRegistrationDialog


    Public Event IsValid As PackageRegistrationDialog.IsValidEventHandler Implements PackageRegistrationDialog.IsValid

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DoubleBuffered = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False

        Me.appVerLbl.Text = "Application Version: " & Application.ProductVersion
        ' The group and panel stay hidden until the Shown handler makes them visible.
        Me.mainGroup.Visible = False
        Me.mainPnl.Visible = False
        Me.statusBar.Text = My.Application.Info.Copyright

        If ProjectManager._rpu.GetRegistrationEmail().Trim() <> "" Then
            emailTxt.Text = ProjectManager._rpu.GetRegistrationEmail()
            AgreeToTerms.Checked = True
        End If

    End Sub

    Private Sub PackageRegistrationDialog_Load(sender As Object, e As EventArgs) Handles Me.Shown

        Me.mainGroup.Visible = True
        Me.mainPnl.Visible = True

    End Sub

    Private Sub validateBtn_Click(sender As Object, e As EventArgs) Handles validateBtn.Click

        ' A key that fails ValidateUnlockingKey produces no message. The error box appears only
        ' when the key passes but IsSoftwareUnlocked still reports locked after RegisterSoftware
        ' runs with an empty email.
        If ProjectManager._rpu.ValidateUnlockingKey(keytext.Text.Trim()) Then
            ProjectManager._rpu.RegisterSoftware("", True)

            If ProjectManager._rpu.IsSoftwareUnlocked() Then

                RaiseEvent IsValid()
                Me.Hide()
            Else
                MessageBox.Show("Invalid Unlocking Key!")
            End If

        End If

    End Sub

    Private Sub regBtn_Click(sender As Object, e As EventArgs) Handles regBtn.Click
        Dim registrationCode As Integer
        ' A blank or whitespace-only email does nothing and shows no message.
        If emailTxt.Text.Trim() <> "" Then

            If ProjectManager._rpu.ValidateEmail(emailTxt.Text.Trim()) Then

                registrationCode = ProjectManager._rpu.RegisterSoftware(emailTxt.Text.Trim(), False)

                ' Code 1 keeps the dialog open to wait for the key. Codes 0 and 2 both end in
                ' PassRegDialog, with 2 first showing the error text. Any other code does nothing.
                If registrationCode = 1 Then
                    MessageBox.Show("You will shortly be sent a validation key by email. Please check your Inbox.")
                ElseIf registrationCode = 0 Then
                    PassRegDialog()
                ElseIf registrationCode = 2 Then

                    Dim result As DialogResult = MessageBox.Show(ComSlabRes.MelneNiaResourcesManager.RegErrorMsg, "Registration Failure", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If result = DialogResult.OK Then
                        PassRegDialog()
                    End If
                End If

            Else
                MessageBox.Show(emailTxt.Text.Trim() & " is invalid")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hide leaves the form instance alive, unlike the Close used by cancel.
    ''' </summary>
    Private Sub PassRegDialog()
        RaiseEvent IsValid()
        Me.Hide()
    End Sub


    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click
        Me.Close()
    End Sub

    Private Sub AgreeToTerms_CheckedChanged(sender As Object, e As EventArgs) Handles AgreeToTerms.CheckedChanged

        If AgreeToTerms.Checked = True Then
            regBtn.Enabled = True
            validateBtn.Enabled = True
        Else
            regBtn.Enabled = False
            validateBtn.Enabled = False
        End If
    End Sub
End Class
End Namespace
