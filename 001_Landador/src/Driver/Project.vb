' Keeps a project's settings, loaded and saved through the inherited UserSettingsBase, along with
' its list of connections and a lazily created ProjectOptions. Name, version and timestamp are
' worked out when read, from the running application and the clock. Connection lookups search the
' Connessioni collection by Name, and GetUniqueConnName uses IsPresent to build a name that is not
' taken yet.
Imports Landador.Configurazione

Namespace Driver
Public Class Project
    Inherits UserSettingsBase

    Sub New()
        MyBase.New(False)
    End Sub

    Sub New(ByVal file As String)
        MyBase.New(file, False)

    End Sub

    Public Property AppName() As String
        Get
            ' The setter throws away what it is given, so a restored file can never change this
            ' value. The getter always reports the running application's name.
            Return Configurazione.App.Nome
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property Version() As String
        Get
            Return App.Versione
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Public Property DateTime() As String
        Get
            ' A fresh value is built on every read from the current date, a resolved separator and
            ' the current time. Any value that was stored is ignored.
            Return Now.ToShortDateString & StringResolver.ResolveString(-1299209449) & Now.ToShortTimeString
        End Get
        Set(ByVal Value As String)
        End Set
    End Property


    Private mOpzioniProgetto As ProjectOptions
    Public Property OpzioniProgetto() As ProjectOptions
        Get
            ' Creating the object on first read and always setting Parent ensures ProjectOptions
            ' can reach Parent.File when it checks GenericProfileFolder.
            If mOpzioniProgetto Is Nothing Then
                mOpzioniProgetto = New ProjectOptions
                mOpzioniProgetto.Parent = Me
            End If
            Return mOpzioniProgetto
        End Get
        Set(ByVal Value As ProjectOptions)
            mOpzioniProgetto = Value
            mOpzioniProgetto.Parent = Me
        End Set
    End Property

    ' Evito problemi in de serializzazione
    Private mConnessioni As New Connessioni
    ''' <summary>
    ''' Elenco delle unità leggibili dal MC.
    ''' </summary>
    Public ReadOnly Property Connessioni() As Connessioni
        Get
            Return mConnessioni
        End Get
    End Property

    ''' <summary>
    ''' Shadows hides the base Restore so that callers get a typed Project back from the generic
    ''' base loader.
    ''' </summary>
    Public Shared Shadows Function Restore(ByVal file As String) As Project
        Return UserSettingsBase.Restore(Of Project)(file)
    End Function

    Public Shared Shadows Function Restore() As Project
        Return UserSettingsBase.Restore(Of Project)()
    End Function


    ''' <summary>
    ''' Linear search by exact Name. The first match wins, and Nothing is returned if there is none.
    ''' </summary>
    Public Function GetConnessione(ByVal name As String) As Connessione
        For Each conn As Connessione In Me.Connessioni
            If conn.Name = name Then
                Return conn
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' If no name matches, the loop ends and the function returns the Boolean default, False.
    ''' </summary>
    Public Function IsPresent(ByVal name As String) As Boolean
        For Each conn As Connessione In Me.Connessioni
            If conn.Name = name Then
                Return True
            End If
        Next
    End Function

    Public Function GetUniqueConnName(ByVal name As String) As String
        If Not IsPresent(name) Then
            Return name
        Else
            Dim regex As New System.Text.RegularExpressions.Regex(StringResolver.ResolveString(-1299217236))
            Dim match As System.Text.RegularExpressions.Match
            match = regex.Match(name)
            ' This branch runs only if the regex matched and the match is shorter than 6
            ' characters. The prefix is the name minus the match length, and the numeric part goes
            ' up by one. The zero-filled format keeps the width, so a match of "07" on "Conn07"
            ' tries "Conn08" next.
            If match.Success And match.Length < 6 Then
                ' Trovato un numero alla fine 
                Dim prefix As String = name.Substring(0, name.Length - match.Length)
                Dim N As Integer = CInt(match.Value) + 1
                Dim serial As String = New String("0"c, match.Length)
                While True
                    If Not IsPresent(prefix & N.ToString(serial)) Then
                        Return prefix & N.ToString(serial)
                    End If
                    N += 1
                End While
            Else
                ' When there is no usable match, the code appends a resolved separator and a
                ' counter starting at 1. It keeps counting up until IsPresent returns False.
                Dim N As Integer = 1
                While True
                    If Not IsPresent(name & StringResolver.ResolveString(-1299217241) & N) Then
                        Return name & StringResolver.ResolveString(-1299217241) & N
                    End If
                    N += 1
                End While
            End If
        End If
    End Function

End Class
End Namespace
