' Holds the installation code, the registration code and the software-licence flag, persisted
' through UserSettingsBase. The Restore overloads delegate to the base class's generic restore for
' this type. RestoreOrEmpty still yields an instance when the file is missing or cannot be
' restored, falling back to defaults: empty codes and SoftwareLicence set to False.
Imports Landador.Configurazione
Imports Landador.Descrizioni

''' <exclude />
Public Class LicenceSettings
    Inherits UserSettingsBase

#Region "Costruttori"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal file As String)
        MyBase.New(file)
    End Sub
#End Region

#Region "Proprietà"
    Private mInstallationCode As String = String.Empty
    Public Property InstallationCode() As String
        Get
            Return mInstallationCode
        End Get
        Set(ByVal value As String)
            mInstallationCode = value
        End Set
    End Property

    Private mRegistrationCode As String = String.Empty
    Public Property RegistrationCode() As String
        Get
            Return mRegistrationCode
        End Get
        Set(ByVal value As String)
            mRegistrationCode = value
        End Set
    End Property

    Private mSoftwareLicence As Boolean = False
    Public Property SoftwareLicence() As Boolean
        Get
            Return mSoftwareLicence
        End Get
        Set(ByVal value As Boolean)
            mSoftwareLicence = value
        End Set
    End Property
#End Region

#Region "Gestione file"

    Public Overloads Shared Function Restore(ByVal file As String) As LicenceSettings
        Return CType(UserSettingsBase.Restore(Of LicenceSettings)(file), LicenceSettings)
    End Function

    Public Overloads Shared Function Restore() As LicenceSettings
        Return CType(UserSettingsBase.Restore(Of LicenceSettings)(), LicenceSettings)
    End Function

    Public Overloads Shared Function RestoreOrEmpty(ByVal file As String) As LicenceSettings
        Dim os As LicenceSettings

        ' A missing file is not an error: a new default instance is returned.
        If IO.File.Exists(file) Then
            Try
                os = UserSettingsBase.Restore(Of LicenceSettings)(file)
            Catch ex As Exception
                os = New LicenceSettings
            End Try
        Else
            os = New LicenceSettings
        End If

        Return os
    End Function

#End Region

End Class
