Imports System.Globalization

''' <summary>
''' Lingua dei testi delle parti comuni del driver: le risorse lette senza una cultura propria
''' (i dati di lingua di Res e i testi DLMS) seguono la cultura indicata.
''' </summary>
Friend NotInheritable Class Language

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Imposta la cultura dei testi e dei dati di lingua comuni; Nothing torna alla cultura
    ''' dell'interfaccia del thread.
    ''' </summary>
    Public Shared Sub SetUtilityLanguage(ByVal cultura As CultureInfo)
        My.Resources.Res.Culture = cultura
        My.Resources.TestiDlms.Culture = cultura
    End Sub

End Class
