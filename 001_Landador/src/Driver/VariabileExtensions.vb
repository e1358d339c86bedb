Imports System.Runtime.CompilerServices

Namespace Driver
    Friend Module VariabileExtensions

        ''' <summary>
        ''' True se il qualificatore di una riga di readout (la seconda parentesi, es. l'ora di un
        ''' massimo di potenza) è una data/ora nei formati del dispositivo della variabile; la data
        ''' trovata torna in found. Senza dispositivo o con un qualificatore vuoto restituisce False.
        ''' </summary>
        <Extension()>
        Public Function IsQualifierTimestamp(ByVal v As Variabile, ByVal qualifier As String, ByRef found As Date) As Boolean
            found = Nothing
            If v Is Nothing OrElse v.Dispositivo Is Nothing OrElse String.IsNullOrEmpty(qualifier) Then Return False
            Dim d As Dispositivo = v.Dispositivo
            Dim formati As New List(Of String)
            If Not String.IsNullOrEmpty(d.DateTimeFormat) Then formati.Add(d.DateTimeFormat)
            If d.DateTimeFormat IsNot Nothing AndAlso d.DateTimeFormat.Length > 3 Then formati.Add(d.DateTimeFormatShort)
            If Not String.IsNullOrEmpty(d.DateFormat) Then formati.Add(d.DateFormat)
            If formati.Count = 0 Then Return False
            Return DateTime.TryParseExact(qualifier.Trim(), formati.ToArray(), Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, found)
        End Function

    End Module
End Namespace
