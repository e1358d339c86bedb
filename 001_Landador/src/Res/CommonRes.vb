Namespace Res

    ''' <summary>
    ''' Risorse comuni alle due parti: dati dell'azienda, il logo della finestra Informazioni e
    ''' l'XML Info letto in InfoDS da AppSettingsModule (riga Application 19 e le sue opzioni di
    ''' licenza, nell'ordine in cui le mostra LicenseInfoDialog).
    ''' </summary>
    Public NotInheritable Class CommonRes

        Private Const mInfo As String =
"<?xml version=""1.0"" standalone=""yes""?>
<InfoDS>
  <Application>
    <AppID>19</AppID>
  </Application>
  <Options>
    <AppID>19</AppID>
    <Name>Importazione ed esportazione della configurazione</Name>
  </Options>
  <Options>
    <AppID>19</AppID>
    <Name>Lettura dei profili generici</Name>
  </Options>
</InfoDS>"

        Private Sub New()
        End Sub

        ''' <summary>
        ''' XML di InfoDS.
        ''' </summary>
        Public Shared ReadOnly Property Info() As String
            Get
                Return mInfo
            End Get
        End Property

        ''' <summary>
        ''' Nome dell'azienda; entra nei percorsi delle cartelle dati.
        ''' </summary>
        Public Shared ReadOnly Property CompanyName() As String
            Get
                Return "Landador"
            End Get
        End Property

        Public Shared ReadOnly Property CompanyWEB() As String
            Get
                Return "https://www.landador.example.com"
            End Get
        End Property

        Public Shared ReadOnly Property CompanyEmail() As String
            Get
                Return "info@landador.example.com"
            End Get
        End Property

        ''' <summary>
        ''' Logo della finestra Informazioni: segnaposto vuoto, una bitmap nuova a ogni lettura.
        ''' </summary>
        Public Shared ReadOnly Property LogoAboutLandador() As Image
            Get
                Return New Bitmap(160, 60)
            End Get
        End Property

    End Class

End Namespace
