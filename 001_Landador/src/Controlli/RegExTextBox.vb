Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports Landador.RegularExpressions

Namespace Controlli

    ''' <summary>
    ''' TextBox il cui testo, tutto intero, deve corrispondere a Pattern. RegExType imposta Pattern
    ''' con un'espressione predefinita; RegExMsgType sceglie il messaggio di GetErrorMessage.
    ''' </summary>
    Public Class RegExTextBox
        Inherits TextBox

#Region " Campi "
        Private mPattern As String = String.Empty
        Private mRegExType As RegExp.Patterns = RegExp.Patterns.Personalizzato
        Private mRegExMsgType As RegExp.Patterns = RegExp.Patterns.Personalizzato
#End Region

#Region " Proprietà "
        ''' <summary>
        ''' L'espressione regolare; vuota = ogni testo è valido.
        ''' </summary>
        <DefaultValue("")>
        Public Property Pattern() As String
            Get
                Return mPattern
            End Get
            Set(ByVal value As String)
                mPattern = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Un tipo diverso da Personalizzato sostituisce Pattern con l'espressione del tipo.
        ''' </summary>
        <DefaultValue(GetType(RegExp.Patterns), "Personalizzato")>
        Public Property RegExType() As RegExp.Patterns
            Get
                Return mRegExType
            End Get
            Set(ByVal value As RegExp.Patterns)
                mRegExType = value
                If value <> RegExp.Patterns.Personalizzato Then mPattern = RegExp.GetPattern(value)
            End Set
        End Property

        ''' <summary>
        ''' Il tipo di dato descritto dal messaggio d'errore.
        ''' </summary>
        <DefaultValue(GetType(RegExp.Patterns), "Personalizzato")>
        Public Property RegExMsgType() As RegExp.Patterns
            Get
                Return mRegExMsgType
            End Get
            Set(ByVal value As RegExp.Patterns)
                mRegExMsgType = value
            End Set
        End Property

        ''' <summary>
        ''' True se tutto il testo corrisponde a Pattern (o se Pattern è vuoto).
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property IsValid() As Boolean
            Get
                If mPattern = String.Empty Then Return True
                Return Regex.IsMatch(Text, "^(?:" & mPattern & ")$")
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Messaggio breve che dice che cosa ci si aspetta nel campo.
        ''' </summary>
        Public Function GetErrorMessage() As String
            Select Case mRegExMsgType
                Case RegExp.Patterns.UrlRegExp
                    Return "Indirizzo non valido: inserire un indirizzo IP o un nome host, con porta facoltativa (es. localhost:8000)."
                Case Else
                    Return "Valore non valido: il testo deve corrispondere al formato " & mPattern
            End Select
        End Function

    End Class

End Namespace
