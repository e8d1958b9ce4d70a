' Lets the user choose between default settings and a saved .pmd template, and between automatic
' and manual updates. On load the radio buttons are set from My.MySettings and _rpu.GetUpdateMode.
' The accept handler writes the choices back, while cancel closes without writing anything. The
' update-now button is enabled only while manual updating is selected.
Imports ComSlabController.ProjectManager
Public Class PreferencesForm

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "Event handlers"
    Private Sub PreferencesForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.fromTemplateRd.Checked = My.MySettings.Default.UseTemplate
        If My.MySettings.Default.UseTemplate Then
            Me.templateNameTxt.Text = My.MySettings.Default.TemplatePath
        Else
            ' Checking defaultRd raises its CheckedChanged handler, which disables the browse
            ' button and the path box.
            Me.defaultRd.Checked = Not My.MySettings.Default.UseTemplate
        End If
        If _rpu.GetUpdateMode Then
            Me.autoUpdateRd.Checked = True
            Me.updateBtn.Enabled = False
        Else
            Me.manualUpdateRd.Checked = True
            Me.updateBtn.Enabled = True
        End If
    End Sub
    Private Sub m_rdDefault_CheckedChanged(sender As Object, e As EventArgs) Handles defaultRd.CheckedChanged
        If Me.defaultRd.Checked Then
            m_btnBrowse.Enabled = False
            templateNameTxt.Enabled = False
        Else
            m_btnBrowse.Enabled = True
            templateNameTxt.Enabled = True
        End If
    End Sub
    Private Sub m_btnBrowse_Click(sender As Object, e As EventArgs) Handles m_btnBrowse.Click
        ' The current directory is saved here and restored after the dialog, because browsing can
        ' change it.
        Dim strPath = System.IO.Directory.GetCurrentDirectory
        Dim templateFileDlg As OpenFileDialog = New OpenFileDialog
        templateFileDlg.Filter = "pmd files (*.pmd)|*.pmd"
        If (templateFileDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            Me.templateNameTxt.Text = templateFileDlg.FileName
        End If
        System.IO.Directory.SetCurrentDirectory(strPath)
    End Sub
    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click
        Me.Close()
    End Sub
    Private Sub acceptBtn_Click(sender As Object, e As EventArgs) Handles acceptBtn.Click
        If Me.fromTemplateRd.Checked Then
            ' A blank or whitespace-only path aborts the whole accept: nothing is written, not
            ' even the update mode, and the form stays open.
            If Not Me.templateNameTxt.Text.Trim = "" Then
                My.MySettings.Default.UseTemplate = Me.fromTemplateRd.Checked
                My.MySettings.Default.TemplatePath = Me.templateNameTxt.Text
            Else
                MsgBox("Please provide a valid path to the saved defaults file")
                Exit Sub
            End If
        Else
            ' Choosing defaults clears the stored path so an earlier template is not kept.
            My.MySettings.Default.TemplatePath = ""
            My.MySettings.Default.UseTemplate = Me.fromTemplateRd.Checked
        End If
        _rpu.SetUpdateMode(Me.autoUpdateRd.Checked)
        Me.Close()
    End Sub
    Private Sub updateBtn_Click(sender As Object, e As EventArgs) Handles updateBtn.Click
        updateNow(True)
    End Sub
    Private Sub manualUpdateRd_CheckedChanged(sender As Object, e As EventArgs) Handles manualUpdateRd.CheckedChanged
        ' Selecting automatic unchecks this button, which disables update-now.
        Me.updateBtn.Enabled = Me.manualUpdateRd.Checked
    End Sub
#End Region

End Class
