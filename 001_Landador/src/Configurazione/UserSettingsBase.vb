Imports System.IO
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

Namespace Configurazione
    ''' <summary>
    ''' Base delle classi di impostazioni salvate in XML (XmlSerializer sul tipo concreto).
    ''' La classe non ha altre proprietà pubbliche oltre a File, esclusa sia dall'XML sia da
    ''' DataContractSerializer: una sottoclasse che passa per WCF porta solo i propri dati.
    ''' </summary>
    Public Class UserSettingsBase

#Region "Variabili Private"
        Private mFile As String
        ''' <summary>
        ''' True per un documento dell'utente (costruito con applicationSettings = False). Il valore
        ''' di default (False) è anche quello di un oggetto creato da DataContractSerializer, che
        ''' non esegue i costruttori.
        ''' </summary>
        Private mDocumento As Boolean
#End Region

#Region "Costruttori"
        Public Sub New()
            Me.New(Nothing, True)
        End Sub

        ''' <param name="applicationSettings">True: impostazioni dell'applicazione, il file di
        ''' default sta nella cartella dati dell'utente. False: un documento (es. il progetto), il
        ''' file di default sta nei Documenti dell'utente.</param>
        Public Sub New(ByVal applicationSettings As Boolean)
            Me.New(Nothing, applicationSettings)
        End Sub

        Public Sub New(ByVal file As String)
            Me.New(file, True)
        End Sub

        Public Sub New(ByVal file As String, ByVal applicationSettings As Boolean)
            mDocumento = Not applicationSettings
            mFile = file
        End Sub
#End Region

#Region "Proprietà"
        ''' <summary>
        ''' File delle impostazioni. Mai vuoto: senza un file assegnato vale il percorso di default
        ''' (vedi DefaultFile).
        ''' </summary>
        <XmlIgnore(), IgnoreDataMember()>
        Public Property File() As String
            Get
                If String.IsNullOrEmpty(mFile) Then mFile = DefaultFile()
                Return mFile
            End Get
            Set(ByVal value As String)
                mFile = value
            End Set
        End Property
#End Region

#Region "Metodi Pubblici"
        ''' <summary>
        ''' Salva le impostazioni nel file corrente.
        ''' </summary>
        Public Sub Save()
            Save(File)
        End Sub

        ''' <summary>
        ''' Salva le impostazioni nel file indicato, che diventa il file corrente. La cartella viene
        ''' creata se manca; il file viene scritto solo a serializzazione riuscita.
        ''' </summary>
        Public Sub Save(ByVal file As String)
            Dim ms As New MemoryStream
            Dim ser As New XmlSerializer(Me.GetType())
            ser.Serialize(ms, Me)
            Dim cartella As String = Path.GetDirectoryName(file)
            If Not String.IsNullOrEmpty(cartella) AndAlso Not Directory.Exists(cartella) Then
                Directory.CreateDirectory(cartella)
            End If
            IO.File.WriteAllBytes(file, ms.ToArray())
            mFile = file
        End Sub
#End Region

#Region "Metodi Pubblici Condivisi"
        ''' <summary>
        ''' Legge le impostazioni dal file indicato; l'oggetto restituito ha File = file.
        ''' Un file mancante o non valido genera l'eccezione del framework.
        ''' </summary>
        Public Shared Function Restore(Of T As {UserSettingsBase, New})(ByVal file As String) As T
            Dim result As T
            Using fs As New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read)
                result = Restore(Of T)(fs)
            End Using
            result.File = file
            Return result
        End Function

        ''' <summary>
        ''' Legge le impostazioni dal file di default del tipo T.
        ''' </summary>
        Public Shared Function Restore(Of T As {UserSettingsBase, New})() As T
            Return Restore(Of T)(New T().File)
        End Function

        ''' <summary>
        ''' Legge le impostazioni da uno stream; File resta quello di default.
        ''' </summary>
        Public Shared Function Restore(Of T As {UserSettingsBase, New})(ByVal s As Stream) As T
            Dim ser As New XmlSerializer(GetType(T))
            Return CType(ser.Deserialize(s), T)
        End Function
#End Region

#Region "Metodi Privati"
        ''' <summary>
        ''' Impostazioni: [ApplicationData]\Azienda\Assembly\NomeTipo.xml.
        ''' Documenti: [Documenti]\NomeTipo.xml, così la sua cartella esiste già.
        ''' </summary>
        Private Function DefaultFile() As String
            Dim nome As String = Me.GetType().Name & ".xml"
            Dim cartella As String
            If mDocumento Then
                cartella = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Else
                cartella = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                If cartella <> String.Empty Then cartella = Path.Combine(cartella, App.Azienda, App.Assembly)
            End If
            ' Senza cartelle dell'utente (nessuna HOME) si ripiega sulla cartella dell'eseguibile.
            If cartella = String.Empty Then cartella = App.Path
            Return Path.Combine(cartella, nome)
        End Function
#End Region

    End Class
End Namespace
