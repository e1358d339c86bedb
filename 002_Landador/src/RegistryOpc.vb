Imports Microsoft.Win32
Imports System.Collections.Generic

''' <summary>
''' Classe per la gestione di registro di sistema per la creazione di server Opc
''' </summary>
Friend Class RegistryOPC

    ''' <summary>
    ''' Key and value names under HKEY_CLASSES_ROOT; adding and removing must use the same names to
    ''' reach the same keys.
    ''' </summary>
    Private Const IMPLEMENTED_CATEGORIES As String = "Implemented Categories"
    Private Const LOCAL_SERVER_32 As String = "LocalServer32"
    Private Const PROG_ID As String = "ProgID"
    Private Const APP_ID As String = "AppID"
    Private Const CLSID As String = "CLSID"
    Private Const OPC As String = "OPC"
    Private Const AUTHENTICATION_LEVEL As String = "AuthenticationLevel"
    Private Const RUN_AS As String = "RunAs"
    Private Const INTERACTIVE_USER As String = "Interactive User"
    Private Const LOCAL_SERVICE As String = "LocalService"
    ''' <summary>
    ''' Category identifiers, created as empty subkeys under Implemented Categories of the class
    ''' key.
    ''' </summary>
    Private Const CATID_OPCDAServer10 As String = "{63D5F430-CFE4-11D1-B2C8-0060083BA1FB}"
    Private Const CATID_OPCDAServer20 As String = "{63D5F432-CFE4-11D1-B2C8-0060083BA1FB}"

    ''' <summary>
    ''' The same GUID names the CLSID key, the AppID key and the AppID value, which links the class
    ''' to its launch settings.
    ''' </summary>
    Private mGUID As String
    Private mOPCName As String
    Private mName As String
    Private mPath As String
    Private mServiceName As String

    ''' <summary>
    ''' Costruttore
    ''' </summary>
    ''' <param name="name">Nome del server</param>
    ''' <param name="GUID">Guid del server</param>
    ''' <param name="OPCName">Nome Opc da registrare</param>
    ''' <param name="path">percorso del programma da registrare</param>
    ''' <param name="serviceName">Nome del servizio</param>
    Public Sub New(ByVal name As String, ByVal GUID As String, ByVal OPCName As String, ByVal path As String, ByVal serviceName As String)
        ' Only stores the values; the registry is touched only by AggiungiRegistrazioni and
        ' EliminaRegistrazioni, which need the same values to address the same keys.
        mName = name
        mGUID = GUID
        mOPCName = OPCName
        mPath = path
        mServiceName = serviceName
    End Sub

    ''' <summary>
    ''' Aggiunge al registro le entries per il server Opc
    ''' </summary>
    ''' <param name="isService">Se true aggiunge le entries per l'esecuzione in modalita' servizio</param>
    Public Sub AggiungiRegistrazioni(ByVal isService As Boolean)

        Dim parentKey As RegistryKey = Nothing
        Dim key As RegistryKey = Nothing
        Dim subKey As RegistryKey = Nothing
        Dim categoryKey As RegistryKey = Nothing

        '-----------------------------------------------------------------------------------
        ' Add a CLSID. Requires opening the CLSID key in readwrite mode.
        '-----------------------------------------------------------------------------------
        parentKey = Registry.ClassesRoot.OpenSubKey(CLSID, True)
        ' CreateSubKey opens the key if it already exists, so registering again overwrites the
        ' values instead of failing. The parent can be closed at once because key is a separate
        ' handle.
        key = parentKey.CreateSubKey(mGUID)
        parentKey.Close()

        ' Key Description
        key.SetValue(String.Empty, mName, RegistryValueKind.String)


        ' AppID Value
        key.SetValue(APP_ID, mGUID, RegistryValueKind.String)

        ' "Implemented Categories" Subkey.
        subKey = key.CreateSubKey(IMPLEMENTED_CATEGORIES)
        categoryKey = subKey.CreateSubKey(CATID_OPCDAServer10)
        ' Default Value
        categoryKey.SetValue(String.Empty, String.Empty, RegistryValueKind.String)
        categoryKey.Close()
        categoryKey = subKey.CreateSubKey(CATID_OPCDAServer20)
        ' Default Value
        categoryKey.SetValue(String.Empty, String.Empty, RegistryValueKind.String)
        categoryKey.Close()
        subKey.Close()

        ' In service mode no LocalServer32 path is written; the AppID gets LocalService instead,
        ' so exactly one launch method is registered.
        If Not isService Then
            ' "LocalServer32" Subkey.
            ' Default Value
            subKey = key.CreateSubKey(LOCAL_SERVER_32)
            subKey.SetValue(String.Empty, mPath, RegistryValueKind.String)
            subKey.Close()
        End If

        ' "ProgID" Subkey.
        subKey = key.CreateSubKey(PROG_ID)

        ' Default Value
        subKey.SetValue(String.Empty, mOPCName, RegistryValueKind.String)

        subKey.Close()

        key.Close()

        '-----------------------------------------------------------------------------------
        ' Add a "OPCName" Key
        '-----------------------------------------------------------------------------------
        parentKey = Registry.ClassesRoot.CreateSubKey(mOPCName)

        ' Description Value
        parentKey.SetValue(String.Empty, mName, RegistryValueKind.String)


        ' "CLSID" Subkey.
        key = parentKey.CreateSubKey(CLSID)

        ' Default Value
        key.SetValue(String.Empty, mGUID, RegistryValueKind.String)

        key.Close()

        ' Add an "OPC" Subkey under "OPCName"
        key = parentKey.CreateSubKey(OPC)

        ' Default Value  - Null String
        key.SetValue(String.Empty, String.Empty, RegistryValueKind.String)

        key.Close()

        parentKey.Close()

        'ADD AN AppID under root with The Project Name.
        parentKey = Registry.ClassesRoot.OpenSubKey(APP_ID, True)
        ' A second AppID entry is keyed by the server name and points to the GUID.
        key = parentKey.CreateSubKey(mName)
        parentKey.Close()
        key.SetValue(String.Empty, mName, RegistryValueKind.String)
        key.SetValue(APP_ID, mGUID, RegistryValueKind.String)
        key.Close()

        '-----------------------------------------------------------
        ' Add a new AppID
        '-----------------------------------------------------------
        parentKey = Registry.ClassesRoot.OpenSubKey(APP_ID, True)
        key = parentKey.CreateSubKey(mGUID)
        parentKey.Close()


        ' Description Value
        key.SetValue(String.Empty, mName, RegistryValueKind.String)
        ' The Authentication Level is set low to avoid an RPC error while
        ' connecting with DCOM across the network.
        ' The DWORD value is written from an Int32.
        key.SetValue(AUTHENTICATION_LEVEL, 1, RegistryValueKind.DWord)

        'Controlla se va aggiunta o meno la chiave per l'avvio come servizio
        If isService Then
            ' Service mode names the service to run under; otherwise the server runs as the
            ' interactive user.
            key.SetValue(LOCAL_SERVICE, mServiceName, RegistryValueKind.String)
        Else
            key.SetValue(RUN_AS, INTERACTIVE_USER, RegistryValueKind.String)
        End If

        key.Close()


    End Sub

    ''' <summary>
    ''' Rimuove dal registro di sistema le entries per il server Opc
    ''' </summary>
    Public Sub EliminaRegistrazioni()

        '-----------------------------------------------------------------------------------
        ' Remove the class id
        '-----------------------------------------------------------------------------------
        Dim key As RegistryKey = Nothing
        ' Removal needs no isService flag: deleting the whole CLSID tree takes LocalServer32 with
        ' it when present.
        key = Registry.ClassesRoot.OpenSubKey(CLSID, True)

        ' DeleteSubKeyTree throws when the subkey is missing, so each removal is checked first;
        ' removing entries that were never added does nothing.
        If containsSubKey(key, mGUID) Then
            key.DeleteSubKeyTree(mGUID)
        End If
        key.Close()

        ' Remove the OPCName Key
        If containsSubKey(Registry.ClassesRoot, mOPCName) Then
            Registry.ClassesRoot.DeleteSubKeyTree(mOPCName)
        End If

        '-----------------------------------------------------------------------------------
        ' Remove a OPCName AppID
        '-----------------------------------------------------------------------------------

        key = Registry.ClassesRoot.OpenSubKey(APP_ID, True)
        If containsSubKey(key, mName) Then
            key.DeleteSubKeyTree(mName)
        End If
        key.Close()

        key = Registry.ClassesRoot.OpenSubKey(APP_ID, True)
        If containsSubKey(key, mGUID) Then
            key.DeleteSubKeyTree(mGUID)
        End If
        key.Close()

    End Sub

    ''' <summary>
    ''' Controlla se la chiave di registro esiste
    ''' </summary>
    ''' <param name="reg">Chiave di registro</param>
    ''' <param name="subKeyName">Nome della subkey</param>
    ''' <returns>True se esiste, false altrimenti</returns>
    Private Function containsSubKey(ByVal reg As RegistryKey, ByVal subKeyName As String) As Boolean
        ' Windows compares key names without case, and Mono's registry hands them back in lower
        ' case, so the names are compared ignoring case.
        Dim lista As New List(Of String)
        lista.AddRange(reg.GetSubKeyNames())
        Return lista.Contains(subKeyName, StringComparer.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Controlla se il valore esiste all'interno della chiave
    ''' </summary>
    ''' <param name="reg">Chiave di registro</param>
    ''' <param name="valueName">Nome del valore</param>
    ''' <returns>True se esiste, false altrimenti</returns>
    Private Function containsValue(ByVal reg As RegistryKey, ByVal valueName As String) As Boolean
        Dim lista As New List(Of String)
        lista.AddRange(reg.GetValueNames())
        Return lista.Contains(valueName)
    End Function


End Class
