Namespace Controlli

    ''' <summary>
    ''' Lista di immagini 16x16 del gestore del servizio (parte 002): la stessa lista condivisa di
    ''' IconImageList, che i designer usano con SetImageList, SetImageKey, SetImageKeyTSI e
    ''' GetImageKeyTSI. Le immagini sono segnaposto vuoti.
    ''' </summary>
    Public Class VisionIlSmall
        Inherits IconImageList

    End Class

End Namespace
