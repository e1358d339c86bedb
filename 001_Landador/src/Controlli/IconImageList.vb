Imports System.ComponentModel

Namespace Controlli

    ''' <summary>
    ''' Componente che condivide un'unica ImageList fra i controlli e le voci di menu/barra di una
    ''' finestra. I designer gli passano, controllo per controllo, i valori letti dal .resx: se
    ''' agganciare la lista (SetImageList...), quale immagine mostrare (SetImageKey/Index...).
    ''' Le immagini sono segnaposto vuoti; la lista contiene sempre le chiavi degli stati
    ''' (i nomi di StatoEnum) che l'albero e le griglie cercano.
    ''' </summary>
    <ProvideProperty("ImageKeyTSI", GetType(ToolStripItem))>
    Public Class IconImageList
        Inherits Component
        Implements IExtenderProvider

#Region " Campi "
        ''' <summary>
        ''' Chiavi delle immagini di stato (nomi di StatoEnum) che devono esistere nella lista.
        ''' </summary>
        Private Shared ReadOnly mChiaviStato As String() = {"Disconnesso", "Connesso", "Errore", "Indefinito", "LastKnowValue"}

        Private ReadOnly mImageList As ImageList
        Private ReadOnly mChiaviTSI As New Dictionary(Of ToolStripItem, String)
        Private ReadOnly mChiaviControlli As New Dictionary(Of Object, String)
        Private ReadOnly mIndiciControlli As New Dictionary(Of Object, Integer)
#End Region

        Public Sub New()
            mImageList = New ImageList()
            mImageList.ColorDepth = ColorDepth.Depth32Bit
            mImageList.ImageSize = New Size(16, 16)
            For Each chiave As String In mChiaviStato
                aggiungiSegnaposto(chiave)
            Next
        End Sub

#Region " Proprietà "
        ''' <summary>
        ''' La lista condivisa.
        ''' </summary>
        Public ReadOnly Property ImageList() As ImageList
            Get
                Return mImageList
            End Get
        End Property
#End Region

#Region " Liste "
        ''' <summary>
        ''' True aggancia la lista condivisa a TreeView, TabControl, ToolStrip (anche MenuStrip e
        ''' ContextMenuStrip), Button, Label o ListView (lista piccola); False la sgancia, ma solo
        ''' se il controllo ha proprio questa lista. Altri oggetti vengono ignorati.
        ''' </summary>
        Public Sub SetImageList(ByVal target As Object, ByVal value As Boolean)
            Dim lista As ImageList = If(value, mImageList, Nothing)
            If TypeOf target Is TreeView Then
                With CType(target, TreeView)
                    If value OrElse .ImageList Is mImageList Then .ImageList = lista
                End With
            ElseIf TypeOf target Is TabControl Then
                With CType(target, TabControl)
                    If value OrElse .ImageList Is mImageList Then .ImageList = lista
                End With
            ElseIf TypeOf target Is ToolStrip Then
                With CType(target, ToolStrip)
                    If value OrElse .ImageList Is mImageList Then .ImageList = lista
                End With
            ElseIf TypeOf target Is ButtonBase Then
                With CType(target, ButtonBase)
                    If value OrElse .ImageList Is mImageList Then .ImageList = lista
                End With
            ElseIf TypeOf target Is Label Then
                With CType(target, Label)
                    If value OrElse .ImageList Is mImageList Then .ImageList = lista
                End With
            ElseIf TypeOf target Is ListView Then
                SetSmallImageList(target, value)
            End If
            applicaImmagine(target)
        End Sub

        ''' <summary>
        ''' Aggancia (True) o sgancia (False) la lista come LargeImageList di una ListView.
        ''' </summary>
        Public Sub SetLargeImageList(ByVal target As Object, ByVal value As Boolean)
            Dim lv As ListView = TryCast(target, ListView)
            If lv IsNot Nothing AndAlso (value OrElse lv.LargeImageList Is mImageList) Then
                lv.LargeImageList = If(value, mImageList, Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Aggancia (True) o sgancia (False) la lista come SmallImageList di una ListView.
        ''' </summary>
        Public Sub SetSmallImageList(ByVal target As Object, ByVal value As Boolean)
            Dim lv As ListView = TryCast(target, ListView)
            If lv IsNot Nothing AndAlso (value OrElse lv.SmallImageList Is mImageList) Then
                lv.SmallImageList = If(value, mImageList, Nothing)
            End If
        End Sub
#End Region

#Region " Immagini di Button e Label "
        ''' <summary>
        ''' Chiave dell'immagine di un Button o di una Label; vale quando il controllo ha la lista
        ''' condivisa e prevale sull'indice.
        ''' </summary>
        Public Sub SetImageKey(ByVal target As Object, ByVal key As String)
            If target Is Nothing Then Return
            mChiaviControlli(target) = key
            applicaImmagine(target)
        End Sub

        ''' <summary>
        ''' Indice dell'immagine di un Button o di una Label; vale quando il controllo ha la lista
        ''' condivisa.
        ''' </summary>
        Public Sub SetImageIndex(ByVal target As Object, ByVal index As Integer)
            If target Is Nothing Then Return
            mIndiciControlli(target) = index
            applicaImmagine(target)
        End Sub

        ''' <summary>
        ''' Applica chiave o indice ricordati solo se il controllo usa la lista condivisa: così un
        ''' valore mancante nel .resx (letto come 0) non toglie l'immagine propria del controllo.
        ''' </summary>
        Private Sub applicaImmagine(ByVal target As Object)
            If target Is Nothing Then Return
            Dim chiave As String = Nothing
            Dim indice As Integer = -1
            If Not mChiaviControlli.TryGetValue(target, chiave) Then chiave = Nothing
            If Not mIndiciControlli.TryGetValue(target, indice) Then indice = -1
            If String.IsNullOrEmpty(chiave) AndAlso (indice < 0 OrElse indice >= mImageList.Images.Count) Then Return

            If TypeOf target Is ButtonBase Then
                With CType(target, ButtonBase)
                    If .ImageList IsNot mImageList Then Return
                    If String.IsNullOrEmpty(chiave) Then .ImageIndex = indice Else .ImageKey = chiave
                End With
            ElseIf TypeOf target Is Label Then
                With CType(target, Label)
                    If .ImageList IsNot mImageList Then Return
                    If String.IsNullOrEmpty(chiave) Then .ImageIndex = indice Else .ImageKey = chiave
                End With
            End If
        End Sub
#End Region

#Region " Immagini delle ToolStripItem "
        ''' <summary>
        ''' Mette in ToolStripItem.Image l'immagine della lista con quella chiave e ricorda la
        ''' chiave (GetImageKeyTSI). Una chiave assente viene aggiunta come segnaposto vuoto. Una
        ''' chiave vuota dimentica quella ricordata. Altri oggetti vengono ignorati.
        ''' </summary>
        Public Sub SetImageKeyTSI(ByVal target As Object, ByVal key As String)
            Dim tsi As ToolStripItem = TryCast(target, ToolStripItem)
            If tsi Is Nothing Then Return
            If String.IsNullOrEmpty(key) Then
                If mChiaviTSI.Remove(tsi) Then tsi.Image = Nothing
                Return
            End If
            If Not mImageList.Images.ContainsKey(key) Then aggiungiSegnaposto(key)
            mChiaviTSI(tsi) = key
            tsi.Image = mImageList.Images(key)
        End Sub

        ''' <summary>
        ''' Come SetImageKeyTSI, con l'indice nella lista; un indice fuori lista viene ignorato.
        ''' </summary>
        Public Sub SetImageIndexTSI(ByVal target As Object, ByVal index As Integer)
            Dim tsi As ToolStripItem = TryCast(target, ToolStripItem)
            If tsi Is Nothing OrElse index < 0 OrElse index >= mImageList.Images.Count Then Return
            SetImageKeyTSI(tsi, mImageList.Images.Keys(index))
        End Sub

        ''' <summary>
        ''' La chiave ricordata per la voce, o una stringa vuota.
        ''' </summary>
        Public Function GetImageKeyTSI(ByVal tsi As ToolStripItem) As String
            Dim chiave As String = Nothing
            If tsi IsNot Nothing AndAlso mChiaviTSI.TryGetValue(tsi, chiave) Then Return chiave
            Return String.Empty
        End Function
#End Region

        Public Function CanExtend(ByVal extendee As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf extendee Is ToolStripItem
        End Function

        Private Sub aggiungiSegnaposto(ByVal chiave As String)
            mImageList.Images.Add(chiave, New Bitmap(16, 16))
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                mChiaviTSI.Clear()
                mChiaviControlli.Clear()
                mIndiciControlli.Clear()
                mImageList.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
