Imports Landador.Finestre

''' <summary>
''' Avvio da desktop: i punti di Application2 che DesktopLauncher usa per preparare lo stato del modulo
''' prima che frmMain venga creata e caricata.
''' </summary>
Partial Friend Module Application2

    ''' <summary>
    ''' Registra la finestra principale. Va chiamata prima che la finestra venga caricata: il suo
    ''' Load passa da SetRunning, che scrive il titolo su questa finestra.
    ''' </summary>
    Friend Sub SetMainForm(ByVal f As frmMain)
        mFrmMain = f
    End Sub

    ''' <summary>
    ''' Applica la lingua delle impostazioni (culture del thread, guida e testi). Richiede che le
    ''' impostazioni siano già state assegnate con SetSettings.
    ''' </summary>
    Friend Sub ApplyLanguage()
        SetLanguage()
    End Sub

End Module
