' Keeps Connessione items in a list that calls Init on each one as it is added or inserted. Remove
' first empties the item's Dispositivi and calls Reset, and only then drops it from the list.
Namespace Driver
Public Class Connessioni
    Inherits List(Of Connessione)

    ''' <summary>
    ''' These are Shadows members, not overrides, so code holding this object as a plain List(Of
    ''' Connessione) reaches the base methods and skips Init and cleanup.
    ''' </summary>
    Public Shadows Sub Add(ByVal item As Connessione)
        MyBase.Add(item)
        item.Init()
    End Sub

    Public Shadows Sub Insert(ByVal index As Integer, ByVal item As Connessione)
        MyBase.Insert(index, item)
        item.Init()
    End Sub

    Public Shadows Sub Remove(ByVal item As Connessione)
        If Me.Contains(item) Then
            For a As Integer = item.Dispositivi.Count - 1 To 0 Step -1
                item.Dispositivi.Remove(item.Dispositivi(a))
            Next
            item.Reset()
            MyBase.Remove(item)
        End If
    End Sub

    Public Sub RemoveAll()
        For a As Integer = Count - 1 To 0 Step -1
            Remove(Item(a))
        Next
    End Sub

End Class
End Namespace
