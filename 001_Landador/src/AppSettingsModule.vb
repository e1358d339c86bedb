''' <summary>
''' Icone, logo e opzioni dell'applicazione (il costruttore, che legge le opzioni da InfoDS, sta in
''' Dlms.vb). L'arte originale non è disponibile: icone e logo sono segnaposto vuoti, creati una
''' volta sola.
''' </summary>
Partial Friend Module AppSettingsModule

    Private mIconaGrande As Icon
    Private mIconaPiccola As Icon
    Private mLogo As Image

#Region "Icone"
    ''' <summary>
    ''' Icona della finestra principale (32x32)
    ''' </summary>
    Public ReadOnly Property AppIcon() As Icon
        Get
            Return IconaGrande()
        End Get
    End Property

    ''' <summary>
    ''' Icona della finestra della licenza (32x32)
    ''' </summary>
    Public ReadOnly Property frmIcon() As Icon
        Get
            Return IconaGrande()
        End Get
    End Property

    ''' <summary>
    ''' Icona della finestra delle opzioni IEC (16x16)
    ''' </summary>
    Public ReadOnly Property OptionsIcon() As Icon
        Get
            Return IconaPiccola()
        End Get
    End Property

    ''' <summary>
    ''' Icona della finestra della lista degli oggetti (16x16)
    ''' </summary>
    Public Function FormIcon() As Icon
        Return IconaPiccola()
    End Function

    ''' <summary>
    ''' Icona della finestra del profilo generico (16x16)
    ''' </summary>
    Public Function ProfileGeneric16() As Icon
        Return IconaPiccola()
    End Function

    ''' <summary>
    ''' Icona della finestra della conformance DLMS (16x16)
    ''' </summary>
    Public Function GetLogo_Ico() As Icon
        Return IconaPiccola()
    End Function

    ''' <summary>
    ''' Logo dell'azienda per la finestra Informazioni (160x60)
    ''' </summary>
    Public Function LogoAzienda() As Image
        If mLogo Is Nothing Then mLogo = New Bitmap(160, 60)
        Return mLogo
    End Function
#End Region

#Region "Opzioni"
    ''' <summary>
    ''' I nomi delle opzioni dell'applicazione, nell'ordine di InfoDS (un nome nullo è una stringa
    ''' vuota). Restituisce una copia.
    ''' </summary>
    Public Function AppDataTestoList() As List(Of String)
        Return New List(Of String)(mOptions)
    End Function

    ''' <summary>
    ''' Le voci Importa/Esporta del menu File si vedono quando l'applicazione ha l'opzione 0
    ''' (importazione ed esportazione) con un nome.
    ''' </summary>
    Public Function IsImportExportVisible() As Boolean
        Return mOptions.Count > 0 AndAlso Not String.IsNullOrEmpty(mOptions(0))
    End Function
#End Region

#Region "Metodi Privati"
    Private Function IconaGrande() As Icon
        If mIconaGrande Is Nothing Then mIconaGrande = IconaVuota(32)
        Return mIconaGrande
    End Function

    Private Function IconaPiccola() As Icon
        If mIconaPiccola Is Nothing Then mIconaPiccola = IconaVuota(16)
        Return mIconaPiccola
    End Function

    ''' <summary>
    ''' Un'icona vuota (trasparente) di lato indicato.
    ''' </summary>
    Private Function IconaVuota(ByVal lato As Integer) As Icon
        Using bmp As New Bitmap(lato, lato)
            Return Icon.FromHandle(bmp.GetHicon())
        End Using
    End Function
#End Region

End Module
