' Holds per-project options: the OPC server rate and a profile folder. The profile folder is
' checked on every read and write against the owning Project's file, reached through Parent, which
' the owning Project sets.
Namespace Driver
''' <summary>
''' container to hold various project options
''' </summary>
Public Class ProjectOptions

    Sub New()
        ' These defaults apply to new options and to any value missing from a restored file.
        mOPCServerRate = 500
        mGenericProfileFolder = String.Empty
    End Sub

    Private mOPCServerRate As Integer
    Public Property OPCServerRate() As Integer
        Get
            Return mOPCServerRate
        End Get
        Set(ByVal Value As Integer)
            mOPCServerRate = Value
        End Set
    End Property


    ''' <summary>
    ''' Project that contains the option
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Property Parent() As Project
        Get
            Return mParent
        End Get
        Set(ByVal value As Project)
            mParent = value
        End Set
    End Property
    Private mParent As Project = Nothing


    Private mGenericProfileFolder As String
    Property GenericProfileFolder() As String
        Get
            CheckGenericProfileFolder()
            Return mGenericProfileFolder
        End Get
        Set(ByVal value As String)
            mGenericProfileFolder = value
            CheckGenericProfileFolder()
        End Set
    End Property

    ''' <summary>
    ''' This check does nothing until Parent is set. After that, an empty folder or one that does
    ''' not exist is replaced: with empty if the project file ends in the resolved suffix, and
    ''' otherwise with the directory that holds the project file.
    ''' </summary>
    Private Sub CheckGenericProfileFolder()
        If Not mParent Is Nothing Then
            If String.IsNullOrEmpty(mGenericProfileFolder) OrElse Not IO.Directory.Exists(mGenericProfileFolder) Then
                If Me.Parent.File.EndsWith(StringResolver.ResolveString(-1299203787)) Then
                    mGenericProfileFolder = String.Empty
                Else
                    mGenericProfileFolder = IO.Path.GetDirectoryName(Parent.File)
                End If
            End If
        End If

    End Sub


End Class
End Namespace
