Imports System.Runtime.InteropServices
Imports System.Security.Principal

Namespace Utils
    ''' <summary>
    ''' Informazioni sull'utente che esegue il programma.
    ''' </summary>
    Public NotInheritable Class UserUtils

        <DllImport("libc")>
        Private Shared Function geteuid() As UInteger
        End Function

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True se l'utente ha diritti di amministratore: ruolo Administrators su Windows, root
        ''' (uid effettivo 0) su Unix sotto Mono.
        ''' </summary>
        Public Shared ReadOnly Property IsAdministrator() As Boolean
            Get
                Select Case Environment.OSVersion.Platform
                    Case PlatformID.Unix, PlatformID.MacOSX
                        Try
                            Return geteuid() = 0UI
                        Catch ex As Exception
                            Return Environment.UserName = "root"
                        End Try
                    Case Else
                        Using id As WindowsIdentity = WindowsIdentity.GetCurrent()
                            Return New WindowsPrincipal(id).IsInRole(WindowsBuiltInRole.Administrator)
                        End Using
                End Select
            End Get
        End Property

    End Class
End Namespace
