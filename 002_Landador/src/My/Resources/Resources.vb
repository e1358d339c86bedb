Namespace My.Resources

    ''' <summary>
    ''' Immagini del gestore del servizio. L'icona Landador è un segnaposto vuoto (l'arte originale
    ''' non è disponibile).
    ''' </summary>
    Friend Module Resources

        Private mLandador As Global.System.Drawing.Icon

        ''' <summary>
        ''' Icona del programma: un'icona vuota 32x32, creata una volta.
        ''' </summary>
        Friend ReadOnly Property Landador() As Global.System.Drawing.Icon
            Get
                If mLandador Is Nothing Then
                    Using bmp As New Global.System.Drawing.Bitmap(32, 32)
                        mLandador = Global.System.Drawing.Icon.FromHandle(bmp.GetHicon())
                    End Using
                End If
                Return mLandador
            End Get
        End Property

    End Module

End Namespace
