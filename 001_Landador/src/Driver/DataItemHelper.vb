Namespace Driver
    ''' <summary>
    ''' Aiuti per le voci lette con il readout IEC (DataItem).
    ''' </summary>
    Friend Module DataItemHelper

        ''' <summary>
        ''' Valore da passare a DataItem.FormatName: il numero di memorizzazione più alto (parte D
        ''' dopo '*' o '&amp;') fra le voci della lista, 0 se nessuna ne ha. I valori storici
        ''' diventano così nome_1 (la memorizzazione più recente, il numero più alto) ... nome_N,
        ''' senza numeri negativi.
        ''' </summary>
        Public Function MaxStorageNumber(ByVal list As List(Of DataItem)) As Integer
            Dim massimo As Integer = 0
            If list Is Nothing Then Return massimo
            For Each item As DataItem In list
                Dim storage As Integer
                If item Is Nothing Then Continue For
                If item.Code().IndexOfAny(New Char() {"*"c, "&"c}) < 0 Then Continue For
                If Integer.TryParse(item.GroupD(), storage) AndAlso storage > massimo Then massimo = storage
            Next
            Return massimo
        End Function

    End Module
End Namespace
