Namespace My.Resources

    ''' <summary>
    ''' Testi che il codice legge e che il designer (dlms.designer.vb) non dichiara. Le chiavi
    ''' sono i nomi delle proprietà; i testi stanno in TestiDlms.resx.
    ''' </summary>
    Partial Friend Class TestiDlms

        ''' <summary>
        ''' Inizio del messaggio di profilo generico non trovato (segue il nome).
        ''' </summary>
        Friend Shared ReadOnly Property ProfilesGenericNotAvailable() As String
            Get
                Return ResourceManager.GetString("ProfilesGenericNotAvailable", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Inizio della riga di log del profilo esportato (segue il file).
        ''' </summary>
        Friend Shared ReadOnly Property GenericProfileCreated() As String
            Get
                Return ResourceManager.GetString("GenericProfileCreated", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Inizio della riga di log dell'esportazione non riuscita (segue l'errore).
        ''' </summary>
        Friend Shared ReadOnly Property GenericProfileNotCreated() As String
            Get
                Return ResourceManager.GetString("GenericProfileNotCreated", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Testo dell'utente della licenza quando non c'è una licenza valida.
        ''' </summary>
        Friend Shared ReadOnly Property LicenzaNonDisponibile() As String
            Get
                Return ResourceManager.GetString("LicenzaNonDisponibile", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
