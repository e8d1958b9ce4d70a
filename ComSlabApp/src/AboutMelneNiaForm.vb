' Fills in an About dialog when it loads, taking the version, name, banner and contact details
' from the resource manager. It reads the GLIB and PRISAVIA versions from the assembly's reference
' list and shows the owner from the registration lookup.
Imports System.Reflection

Imports ComSlabController

Public NotInheritable Class AboutMelneNiaForm

    Private Sub AboutMelneNiaForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim applicationTitle As String
        If My.Application.Info.Title <> "" Then
            applicationTitle = My.Application.Info.Title
        Else
            applicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        appVer.Text = ComSlabRes.MelneNiaResourcesManager.Version

        ' Versions come from this assembly's compile-time references, so they show the GLIB and
        ' PRISAVIA versions it was built against.
        Dim asses() As AssemblyName = Assembly.GetExecutingAssembly.GetReferencedAssemblies
        Dim asse As AssemblyName

        Dim assI As Integer = 0
        Dim glibDone As Boolean = False
        Dim prisaviaDone As Boolean = False
        ' Names are compared in upper case, so any casing matches. The loop stops once both are
        ' found, and a label whose assembly is not referenced keeps its designer text.
        While assI < asses.Length
            asse = asses(assI)
            If asse.Name.ToUpper = "GLIB" Then
                GraphVer.Text = asse.Version.ToString
                glibDone = True
            ElseIf asse.Name.ToUpper = "PRISAVIA" Then
                engVer.Text = asse.Version.ToString
                prisaviaDone = True
            End If
            If (prisaviaDone And glibDone) Then Exit While
            assI += 1
        End While

        ' Any exception from the registration lookup leaves the owner label blank, so the dialog
        ' still opens.
        Try
            OwnerLbl.Text = ProjectManager._rpu.GetRegistrationEmail
        Catch ex As Exception
            OwnerLbl.Text = ""
        End Try


        ' For example, a title "X" gives the caption "About X".
        Me.Text = String.Format("About {0}", ComSlabRes.MelneNiaResourcesManager.MainInterfaceTitle)
        lblSoftwareName.Text = ComSlabRes.MelneNiaResourcesManager.SoftwareName
        LogoPictureBox.Image = ComSlabRes.MelneNiaResourcesManager.AboutTopBanner

        lblContactEmail.Text = ComSlabRes.MelneNiaResourcesManager.ContactEmail
        lblContactPhone.Text = ComSlabRes.MelneNiaResourcesManager.ContactPhone
    End Sub

    Private Sub OKButton_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

End Class
