Imports System.Globalization
Imports Landador.Utils

Namespace AppHost

    ''' <summary>
    ''' Lingua dell'interfaccia dell'applicazione (servizio e finestre). La cultura passa a
    ''' CultureManager, che la imposta sul thread corrente e sui nuovi thread e ritraduce le
    ''' finestre aperte.
    ''' </summary>
    Public NotInheritable Class ApplicationLanguage

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Cambia la lingua dell'interfaccia. Un nome che non è una cultura lascia la cultura
        ''' corrente.
        ''' </summary>
        ''' <param name="codice">Nome della cultura, es. "it-IT"</param>
        Public Shared Sub ChangeUICulture(ByVal codice As String)
            Dim cultura As CultureInfo
            Try
                cultura = New CultureInfo(codice)
            Catch ex As CultureNotFoundException
                Return
            Catch ex As ArgumentNullException
                Return
            End Try
            CultureManager.ApplicationUICulture = cultura
        End Sub

        ''' <summary>
        ''' Cultura corrente dell'interfaccia
        ''' </summary>
        Public Shared ReadOnly Property UICulture() As CultureInfo
            Get
                Return CultureManager.ApplicationUICulture
            End Get
        End Property

    End Class

End Namespace
