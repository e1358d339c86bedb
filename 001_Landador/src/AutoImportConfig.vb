' Stores a set of profile settings (Profile) and the readings that belong to it (DataItem). Each
' reading comes from a data line of the form code(value*unit)(qualifier). Parse turns one line
' into a DataItem. Setting its Code splits the code into class, group and parts A to D, then looks
' up a data type among the rows of Application2.ObisConfig, so Code must be set before anything
' overrides the type. GetTypedValue later converts the text value by that type, and FormatName
' builds an identifier from the code.
Imports System.Globalization

''' <summary>
''' Each setting is read by a Function and written by a Sub of the same name, and Visual Basic picks
''' the overload by whether an argument is passed.
''' </summary>
Friend NotInheritable Class Profile

#Region "Private Variables"

    Private m_State As ProtocolFrameType
    Private m_Name As String
    Private m_Codec As EncodingKind
    Private m_Route As RouteKind
    Private m_Channel As ChannelInfo
    Private m_Prefix As String
    Private m_Suffix As String
    Private m_IsActive As Boolean
    Private m_Unit As String
    Private m_Slot As SlotIndex
    Private m_Separator As Char
    Private m_Items As List(Of DataItem)
    Private m_Description As String

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Codec, Route, Channel and Separator are not set here, so they start at their type defaults
    ''' (zero enum values, Nothing and the null character); Slot alone starts at -1 rather than the
    ''' enum's zero.
    ''' </summary>
    Public Sub New()
        m_State = ProtocolFrameType.None
        m_Name = String.Empty
        m_Prefix = String.Empty
        m_Suffix = String.Empty
        m_IsActive = False
        m_Unit = String.Empty
        m_Slot = CType(-1, SlotIndex)
        m_Items = New List(Of DataItem)
        m_Description = String.Empty
    End Sub

#End Region

#Region "Public Properties"

    Public Function State() As ProtocolFrameType
        Return Me.m_State
    End Function

    Public Sub State(value As ProtocolFrameType)
        Me.m_State = value
    End Sub

    Public Function Name() As String
        Return Me.m_Name
    End Function

    Public Sub Name(value As String)
        Me.m_Name = value
    End Sub

    Public Function Codec() As EncodingKind
        Return Me.m_Codec
    End Function

    Public Sub Codec(value As EncodingKind)
        Me.m_Codec = value
    End Sub

    Public Function Route() As RouteKind
        Return Me.m_Route
    End Function

    Public Sub Route(value As RouteKind)
        Me.m_Route = value
    End Sub

    Public Function Channel() As ChannelInfo
        Return Me.m_Channel
    End Function

    Public Sub Channel(value As ChannelInfo)
        Me.m_Channel = value
    End Sub

    Public Function Prefix() As String
        Return Me.m_Prefix
    End Function

    Public Sub Prefix(value As String)
        Me.m_Prefix = value
    End Sub

    Public Function Suffix() As String
        Return Me.m_Suffix
    End Function

    Public Sub Suffix(value As String)
        Me.m_Suffix = value
    End Sub

    Public Function IsActive() As Boolean
        Return Me.m_IsActive
    End Function

    Public Sub IsActive(value As Boolean)
        Me.m_IsActive = value
    End Sub

    Public Function Unit() As String
        Return Me.m_Unit
    End Function

    Public Sub Unit(value As String)
        Me.m_Unit = value
    End Sub

    Public Function Slot() As SlotIndex
        Return Me.m_Slot
    End Function

    Public Sub Slot(value As SlotIndex)
        Me.m_Slot = value
    End Sub

    Public Function Separator() As Char
        Return Me.m_Separator
    End Function

    Public Sub Separator(value As Char)
        Me.m_Separator = value
    End Sub

    ''' <summary>
    ''' Returns the same list the constructor created, not a copy, so items the caller adds become
    ''' part of this profile; there is no setter to replace it.
    ''' </summary>
    Friend Function Items() As List(Of DataItem)
        Return Me.m_Items
    End Function

    Public Function Description() As String
        Return Me.m_Description
    End Function

    Public Sub Description(value As String)
        Me.m_Description = value
    End Sub

    Public Overrides Function ToString() As String
        Return Me.m_State.ToString()
    End Function

#End Region

End Class

''' <summary>
''' Setting Code fills the class, group and A to D fields and picks the data type, which Parse may
''' then override.
''' </summary>
Friend NotInheritable Class DataItem

#Region "Private Variables"

    Private m_Code As String
    Private m_Value As String
    Private m_Unit As String
    Private m_Qualifier As String
    ''' <summary>
    ''' Until a code is set, or when the code matches no configured row, the value is treated as a
    ''' visible string and GetTypedValue returns it unchanged.
    ''' </summary>
    Private m_DataType As Landador.Driver.ProtocolDataType
    ''' <summary>
    ''' m_Class and m_Group hold the dash-separated parts before the colon; the four m_Obis fields
    ''' hold the parts after it, split on dots and asterisks.
    ''' </summary>
    Private m_Class As String
    Private m_Group As String
    Private m_ObisA As String
    Private m_ObisB As String
    Private m_ObisC As String
    Private m_ObisD As String

#End Region

#Region "Constructor"

    Public Sub New()
        m_Code = String.Empty
        m_Value = String.Empty
        m_Unit = String.Empty
        m_Qualifier = String.Empty
        m_DataType = Landador.Driver.ProtocolDataType.VisibleString
        m_Class = String.Empty
        m_Group = String.Empty
        m_ObisA = String.Empty
        m_ObisB = String.Empty
        m_ObisC = String.Empty
        m_ObisD = String.Empty
    End Sub

#End Region

#Region "Public Properties"

    Public Function Unit() As String
        Return Me.m_Unit
    End Function

    Public Sub Unit(value As String)
        Me.m_Unit = value
    End Sub

    Public Function Value() As String
        Return Me.m_Value
    End Function

    Public Sub Value(newValue As String)
        Me.m_Value = newValue
    End Sub

    Public Function Code() As String
        Return Me.m_Code
    End Function

    ''' <summary>
    ''' The split must come first because the lookup below reads parts A, B and C; the type is reset
    ''' so a type found for an earlier code does not remain when the new code matches nothing.
    ''' </summary>
    Public Sub Code(value As String)
        Me.m_Code = value
        ParseObisValue()

        Me.m_DataType = Landador.Driver.ProtocolDataType.VisibleString

        For Each obis As Landador.ObisDS.DocumentRow In Application2.ObisConfig().Obis
            ' Part D is not in the key, so codes that differ only after C get the same type; the
            ' first row whose Name equals the key wins, and its Version is cast to the data type.
            Dim obisValue As String = Me.m_ObisA & StringResolver.ResolveString(-1299216299) & Me.m_ObisB & StringResolver.ResolveString(-1299216299) & Me.m_ObisC

            If obisValue = obis.Name() Then
                Me.m_DataType = CType(obis.Version(), Landador.Driver.ProtocolDataType)
                Exit For
            End If
        Next

    End Sub

    Public Function Qualifier() As String
        Return Me.m_Qualifier
    End Function

    Public Sub Qualifier(value As String)
        Me.m_Qualifier = value
    End Sub

    Public Function DataType() As Landador.Driver.ProtocolDataType
        Return Me.m_DataType
    End Function

    ''' <summary>
    ''' Returns the Path of the first configured row whose Name is a prefix of the whole code, so
    ''' row order decides when several names match; empty when none does.
    ''' </summary>
    Public Function LookupDescription() As String
        For Each datiObis As Landador.ObisDS.DocumentRow In Application2.ObisConfig().Obis
            If Me.m_Code.StartsWith(datiObis.Name()) Then
                Return datiObis.Path()
            End If
        Next

        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns a boxed number of the stored type when the text parses, else the text itself: for
    ''' TypeUnsigned16 a value of "70000" overflows and the string comes back. Integer types parse
    ''' with the current culture, while Float32 uses the invariant culture, so "12.5" is read with a
    ''' dot on any locale.
    ''' </summary>
    Public Function GetTypedValue() As Object
        Select Case Me.m_DataType
            Case Landador.Driver.ProtocolDataType.TypeUnsigned16
                Dim unsigned16 As UShort
                If UShort.TryParse(Me.m_Value, unsigned16) Then
                    Return unsigned16
                End If
                Return Me.m_Value
            Case Landador.Driver.ProtocolDataType.TypeInteger16
                Dim integer16 As Short
                If Short.TryParse(Me.m_Value, integer16) Then
                    Return integer16
                End If
                Return Me.m_Value
            Case Landador.Driver.ProtocolDataType.TypeUnsigned32
                Dim unsigned32 As UInteger
                If UInteger.TryParse(Me.m_Value, unsigned32) Then
                    Return unsigned32
                End If
                Return Me.m_Value
            Case Landador.Driver.ProtocolDataType.TypeInteger32
                Dim integer32 As Integer
                If Integer.TryParse(Me.m_Value, integer32) Then
                    Return integer32
                End If
                Return Me.m_Value
            Case Landador.Driver.ProtocolDataType.TypeFloat32
                Dim float32 As Single
                If Single.TryParse(Me.m_Value, NumberStyles.Float, CultureInfo.InvariantCulture, float32) Then
                    Return float32
                End If
                Return Me.m_Value
            Case Else
                Return Me.m_Value
        End Select
    End Function

    ''' <summary>
    ''' Returns the part before the dash (the class field), not m_Group.
    ''' </summary>
    Public Function Group() As String
        Return Me.m_Class
    End Function

    ''' <summary>
    ''' Returns the group field: the part after the dash, or the only part before the colon when
    ''' there is no dash.
    ''' </summary>
    Public Function Channel() As String
        Return Me.m_Group
    End Function

    Public Function GroupA() As String
        Return Me.m_ObisA
    End Function

    Public Function GroupB() As String
        Return Me.m_ObisB
    End Function

    Public Function GroupC() As String
        Return Me.m_ObisC
    End Function

    Public Function GroupD() As String
        Return Me.m_ObisD
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Example: "1-0:1.8.0*255" has its colon at index 3; "1-0" gives class "1" and group "0", and
    ''' "1.8.0*255" gives A "1", B "8", C "0", D "255". "1.8.1" has no colon, so class, group and D
    ''' stay empty. Code must not be Nothing, since IndexOf is called on it.
    ''' </summary>
    Private Sub ParseObisValue()
        Dim separatorIndex As Integer
        Dim splittingChars() As Char ' Character array 
        Dim obisValue As String = Me.m_Code
        Dim parts() As String

        ' Parts of an earlier code do not survive a new one.
        Me.m_Class = String.Empty : Me.m_Group = String.Empty
        Me.m_ObisA = String.Empty : Me.m_ObisB = String.Empty : Me.m_ObisC = String.Empty : Me.m_ObisD = String.Empty
        separatorIndex = obisValue.IndexOf(":"c)
        If separatorIndex >= 0 Then
            splittingChars = New Char() {"-"c}
            parts = obisValue.Substring(0, separatorIndex).Split(splittingChars)
            If parts.Length > 1 Then
                'Considero prima classe e poi gruppo
                Me.m_Class = parts(0)
                Me.m_Group = parts(1)
            Else
                'Considero solo gruppo perchè la classe è costante
                Me.m_Group = parts(0)
            End If

            obisValue = obisValue.Substring(separatorIndex + 1)
        End If

        splittingChars = New Char() {"."c, "*"c} ' Character array 
        parts = obisValue.Split(splittingChars)
        ' Split always returns at least one element, so A is set even for an empty code; parts
        ' beyond the fourth are dropped.
        If parts.Length > 0 Then
            Me.m_ObisA = parts(0)
        End If
        If parts.Length > 1 Then
            Me.m_ObisB = parts(1)
        End If
        If parts.Length > 2 Then
            Me.m_ObisC = parts(2)
        End If
        If parts.Length > 3 Then
            Me.m_ObisD = parts(3)
        End If

    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Dots, colons and dashes become underscores, but an asterisk stays; when D is a whole number
    ''' the name is cut at the asterisk and a counter is appended. The marker's index in the code
    ''' also indexes the name, because each replacement swaps one character for one.
    ''' </summary>
    Public Function FormatName(offset As Integer) As String
        Dim name As String = Me.m_Code.Replace("."c, "_"c)
        name = name.Replace(":"c, "_"c)
        name = name.Replace("-"c, "_"c)
        If String.IsNullOrEmpty(Me.m_ObisD) Then
            Return name
        End If

        Dim storage As Integer
        If Integer.TryParse(Me.m_ObisD, storage) Then
            Dim position As Integer = Me.m_Code.IndexOf("*"c)
            If position = -1 Then
                position = Me.m_Code.IndexOf("&"c)
            End If
            ' A fourth part after a dot is no storage number: the code keeps its plain name.
            If position = -1 Then Return name
            Dim number As Integer
            Dim baseName As String = name.Substring(0, position)
            ' Example: code "1.8.0*3" with offset 5 gives name "1_8_0*3", asterisk at 5, base
            ' "1_8_0" and number 0 - 3 + 5 + 1 = 3.
            number = 0 - storage + offset + 1
            Return baseName & StringResolver.ResolveString(-1299208882) & number.ToString()
        End If

        Return name
    End Function

    ''' <summary>
    ''' Reads "code(value)" or "code(value*unit)", optionally followed by "(qualifier)". A malformed
    ''' line, for example one with no opening parenthesis, makes Substring throw and yields Nothing
    ''' instead of an exception.
    ''' </summary>
    Public Shared Function Parse(line As String) As DataItem
        Dim item As New DataItem()
        If line = StringResolver.ResolveString(-1299208719) Then
            Return Nothing
        End If

        Dim openPos, closePos As Integer
        Dim content As String
        Dim number As Single
        Try
            With item
                openPos = line.IndexOf("("c)
                ' Code runs before any type is assigned below, because setting it resets the type
                ' from the configured rows.
                .Code(line.Substring(0, openPos))
                closePos = line.IndexOf(")"c, openPos)
                content = line.Substring(openPos + 1, closePos - openPos - 1)
                line = line.Substring(closePos + 1)
                openPos = content.IndexOf("*"c)
                If openPos = -1 Then
                    .Value(content)
                    ' Without a unit the type becomes Float32 only when the text parses with the
                    ' invariant culture and also contains the resolved string; otherwise the type
                    ' from the code lookup stays.
                    If Single.TryParse(content, NumberStyles.Float, CultureInfo.InvariantCulture, number) AndAlso content.Contains(StringResolver.ResolveString(-1299216299)) Then
                        .m_DataType = Landador.Driver.ProtocolDataType.TypeFloat32
                    End If
                Else
                    ' A unit marks the value as Float32 whatever the lookup found:
                    ' "1.8.0(001234.5*kWh)" gives value "001234.5" and unit "kWh".
                    .m_DataType = Landador.Driver.ProtocolDataType.TypeFloat32
                    .Value(content.Substring(0, openPos))
                    .Unit(content.Substring(openPos + 1, content.Length - openPos - 1))
                End If
                ' A remainder such as "(x)" loses its first and last characters to give "x"; two
                ' characters or fewer, such as "()", leave the qualifier empty.
                If line.Length > 2 Then
                    .Qualifier(line.Substring(1, line.Length - 2))
                End If
            End With
        Catch ex As Exception
            Return Nothing
        End Try

        Return item
    End Function

    Public Overrides Function ToString() As String
        Return Me.Code()
    End Function

#End Region

End Class
