Imports Microsoft.Win32

''' <summary>
''' Writes and removes the HKEY_CLASSES_ROOT entries for one server; Register and Unregister work on
''' the same keys, named by the class id, prog id and name given to the constructor.
''' </summary>
Friend NotInheritable Class OpcServerRegistrar

#Region "Declarations"

  ''' <summary>
  ''' The five fields are set only by the constructor and serve both as key names and as the values
  ''' written under them.
  ''' </summary>
  Private _classId As String
  Private _progId As String
  Private _name As String
  Private _serverPath As String
  Private _displayName As String
#End Region


#Region "Public Functions & Subs"

  Public Sub New(ByVal Name As String, ByVal ClassId As String, _
                 ByVal ProgId As String, ByVal ServerPath As String, ByVal DisplayName As String)
    _name = Name
    _classId = ClassId
    _progId = ProgId
    _serverPath = ServerPath
    _displayName = DisplayName
  End Sub


  ''' <summary>
  ''' Builds three trees in turn: a key named _classId under the parent opened here, a key named
  ''' _progId at the root, and keys named _name and _classId under a second parent. Both parent keys
  ''' must already exist, or OpenSubKey returns Nothing and the next call fails.
  ''' </summary>
  Public Sub Register(ByVal isApp As Boolean)
    Dim root As RegistryKey = Nothing
    Dim progIDrootKey As RegistryKey = Nothing
    Dim ClsIdKey As RegistryKey = Nothing
    Dim progIDKey As RegistryKey = Nothing
    root = Registry.ClassesRoot.OpenSubKey(StringResolver.ResolveString(-1299243731), True)

    ' CreateSubKey opens a key that already exists, so running Register twice rewrites the same
    ' values instead of failing.
    progIDrootKey = root.CreateSubKey(_classId)
    root.Close()
    progIDrootKey.SetValue(String.Empty, _name, RegistryValueKind.String)

    progIDrootKey.SetValue(StringResolver.ResolveString(-1299243743), _classId, RegistryValueKind.String)
    ClsIdKey = progIDrootKey.CreateSubKey(StringResolver.ResolveString(-1299243755))
    progIDKey = ClsIdKey.CreateSubKey(StringResolver.ResolveString(-1299243654))
    progIDKey.SetValue(String.Empty, String.Empty, RegistryValueKind.String)
    progIDKey.Close()
    progIDKey = ClsIdKey.CreateSubKey(StringResolver.ResolveString(-1299243697))
    progIDKey.SetValue(String.Empty, String.Empty, RegistryValueKind.String)
    progIDKey.Close()
    ClsIdKey.Close()
    ' Only when isApp is False is an extra subkey written, holding _serverPath as its default
    ' value.
    If Not isApp Then
      ClsIdKey = progIDrootKey.CreateSubKey(StringResolver.ResolveString(-1299243364))
      ClsIdKey.SetValue(String.Empty, _serverPath, RegistryValueKind.String)
      ClsIdKey.Close()
    End If
    ClsIdKey = progIDrootKey.CreateSubKey(StringResolver.ResolveString(-1299243384))
    ClsIdKey.SetValue(String.Empty, _progId, RegistryValueKind.String)
    ClsIdKey.Close()
    progIDrootKey.Close()

    ' This key points back to _classId through a subkey with the same resolved name as the first
    ' parent key.
    root = Registry.ClassesRoot.CreateSubKey(_progId)
    root.SetValue(String.Empty, _name, RegistryValueKind.String)
    progIDrootKey = root.CreateSubKey(StringResolver.ResolveString(-1299243731))
    progIDrootKey.SetValue(String.Empty, _classId, RegistryValueKind.String)
    progIDrootKey.Close()

    progIDrootKey = root.CreateSubKey(StringResolver.ResolveString(-1299243267))
    progIDrootKey.SetValue(String.Empty, String.Empty, RegistryValueKind.String)
    progIDrootKey.Close()
    root.Close()

    root = Registry.ClassesRoot.OpenSubKey(StringResolver.ResolveString(-1299243743), True)

    progIDrootKey = root.CreateSubKey(_name)
    root.Close()

    progIDrootKey.SetValue(String.Empty, _name, RegistryValueKind.String)
    progIDrootKey.SetValue(StringResolver.ResolveString(-1299243743), _classId, RegistryValueKind.String)
    progIDrootKey.Close()

    root = Registry.ClassesRoot.OpenSubKey(StringResolver.ResolveString(-1299243743), True)
    progIDrootKey = root.CreateSubKey(_classId)
    root.Close()
    progIDrootKey.SetValue(String.Empty, _name, RegistryValueKind.String)

    ' A DWord of 1 is always written; isApp then chooses between _displayName and a fixed resolved
    ' string, each stored under its own value name.
    progIDrootKey.SetValue(StringResolver.ResolveString(-1299243273), 1, RegistryValueKind.DWord)
    If isApp Then
      progIDrootKey.SetValue(StringResolver.ResolveString(-1299243303),
          _displayName, _
          RegistryValueKind.String)
    Else
      progIDrootKey.SetValue(StringResolver.ResolveString(-1299243324),
                         StringResolver.ResolveString(-1299243464), _
                         RegistryValueKind.String)
    End If

    progIDrootKey.Close()

  End Sub


  ''' <summary>
  ''' Each tree is deleted only if present, so this can run after a partial Register, or none at
  ''' all.
  ''' </summary>
  Public Sub Unregister()

    Dim root As RegistryKey = Nothing

    root = Registry.ClassesRoot.OpenSubKey(StringResolver.ResolveString(-1299243731), True)
    If SubKeyExists(root, _classId) Then
      root.DeleteSubKeyTree(_classId)
    End If
    root.Close()

    If SubKeyExists(Registry.ClassesRoot, _progId) Then
      Registry.ClassesRoot.DeleteSubKeyTree(_progId)
    End If

    root = Registry.ClassesRoot.OpenSubKey(StringResolver.ResolveString(-1299243743), True)
    If SubKeyExists(root, _name) Then
      root.DeleteSubKeyTree(_name)
    End If
    root.Close()

    root = Registry.ClassesRoot.OpenSubKey(StringResolver.ResolveString(-1299243743), True)
    If SubKeyExists(root, _classId) Then
      root.DeleteSubKeyTree(_classId)
    End If
    root.Close()

  End Sub


#End Region

#Region "Private Functions & Subs"

  ''' <summary>
  ''' Matching is exact, case included, against the names that GetSubKeyNames returns.
  ''' </summary>
  Private Function SubKeyExists(ByVal rk As RegistryKey, ByVal strSubkey As String) As Boolean
    Dim subNames As New List(Of String)
    subNames.AddRange(rk.GetSubKeyNames)
    Return subNames.Contains(strSubkey)
  End Function
  Private Function ValueNameExists(ByVal rk As RegistryKey, ByVal strValueName As String) As Boolean
    Dim valueNames As New List(Of String)
    valueNames.AddRange(rk.GetValueNames)
    Return valueNames.Contains(strValueName)
  End Function
#End Region
End Class
