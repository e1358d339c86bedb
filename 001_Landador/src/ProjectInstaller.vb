Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.ServiceProcess
Imports Landador.Configurazione

''' <summary>
''' Installatore del servizio DlmsService, cercato da ManagedInstallerClass.InstallHelper (pulsanti
''' Installa e Disinstalla del gestore del servizio). Il servizio gira con l'account di sistema e
''' parte manualmente.
''' </summary>
<RunInstaller(True)> _
Public Class ProjectInstaller
    Inherits Installer

    Private ReadOnly mProcessInstaller As New ServiceProcessInstaller
    Private ReadOnly mServiceInstaller As New ServiceInstaller

    Public Sub New()
        mProcessInstaller.Account = ServiceAccount.LocalSystem
        With mServiceInstaller
            .ServiceName = OpcService.NomeServizio
            .DisplayName = App.Nome
            .Description = App.Descrizione
            .StartType = ServiceStartMode.Manual
        End With
        Installers.AddRange(New Installer() {mProcessInstaller, mServiceInstaller})
    End Sub

End Class
