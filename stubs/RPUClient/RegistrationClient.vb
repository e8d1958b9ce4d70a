' Stand-in for the registration and update client (the LORVARA.RPU.Client / SCI.RPU.Client
' libraries) and the licence server behind it, which can't be had here. The server always
' refuses: the software is never unlocked, no unlocking key is valid, and a registration only
' answers that a key would be sent. Its update service never has a newer version.
Imports System.Text.RegularExpressions

Namespace LORVARA.RPU.Client
    Public Class RegistrationClient
        Private m_email As String = ""
        Private m_autoUpdate As Boolean = True

        Public Function IsSoftwareUnlocked() As Boolean
            Return False
        End Function

        Public Function GetRegistrationEmail() As String
            Return m_email
        End Function

        Public Function GetSoftwareName() As String
            Return My.Application.Info.ProductName
        End Function

        ''' <summary>
        ''' 0 registered, 1 a key will be sent by email, 2 registration failed but the software may
        ''' be used. The server here always answers 1. With withKey the key already given is used.
        ''' </summary>
        Public Function RegisterSoftware(ByVal email As String, ByVal withKey As Boolean) As Integer
            If Not withKey Then m_email = email
            Return 1
        End Function

        Public Function ValidateEmail(ByVal email As String) As Boolean
            Return Regex.IsMatch(email, "^[^@\s]+@[^@\s]+\.[^@\s.]+$")
        End Function

        Public Function ValidateUnlockingKey(ByVal key As String) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Fills the registration record: only the email and product are known here.
        ''' </summary>
        Public Sub GetRegistrationDetails(ByRef cf As String, ByRef customer As String, ByRef pcode As String, ByRef email As String,
                                          ByRef productName As String, ByRef l9 As String, ByRef l10 As String, ByRef licences As String,
                                          ByRef expDay As String, ByRef expMonth As String, ByRef expYear As String, ByRef emailIp As String,
                                          ByRef ip As String, ByRef country As String, ByRef pcodeVersion As String, ByRef version As String,
                                          ByRef isUpgradeCode As String, ByRef dongle As String, ByRef licenceCount As String)
            email = m_email
            productName = GetSoftwareName()
        End Sub

        Public Sub OpenNewSession()
        End Sub

        Public Function IsNewVersionAvailable(ByVal currentVersion As String) As Boolean
            Return False
        End Function

        Public ReadOnly Property GetUpdateMode As Boolean
            Get
                Return m_autoUpdate
            End Get
        End Property

        Public Sub SetUpdateMode(ByVal automatic As Boolean)
            m_autoUpdate = automatic
        End Sub
    End Class
End Namespace
