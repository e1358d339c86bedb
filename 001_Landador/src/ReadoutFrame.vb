' Wraps one hex readout string. The constructor decodes the string, extracts a payload with
' ReadoutPayload and splits that payload into text and numeric fields, which the accessor
' functions return unchanged. Equality compares only the payloads, byte by byte, so two frames
' built from different strings match when their payloads do.
Option Strict Off
Friend NotInheritable Class ReadoutFrame

    Sub New(ByVal s As String)
        MANomeFileOriginale = s
        ' When ReadoutPayload returns Nothing, every field gets its empty value: blank texts, -1 numbers,
        ' platform 0 and no payload.
        Dim Data As Byte() = ReadoutFrameModule.ReadoutPayload(ByteUtils.HexToBytes(s))

        If Data IsNot Nothing Then
            _payload = Data
            ' IdText is characters 1 to 8 of BytesToHex(Data), and CodeText is characters 9 to 16.
            MAStr_Readout = Left(ByteUtils.BytesToHex(Data), 8)
            MAStr_MeterSN = Mid(ByteUtils.BytesToHex(Data), 9, 8)

            ' The last two bytes carry the numbers. For a payload ending &H3A &H05, Version is the
            ' low nibble 10, the high nibble 3 selects the platform, and Checksum is 5.
            Dim bt As Byte = Data(Data.Length - 2)
            MiTipoHWBoard = bt And &HF
            MiVersioneSTH = Data(Data.Length - 1)
            Dim b As Byte = bt >> 4
            ' A high nibble of 6 or more, for example from &H7A, maps to platform 0.
            If b < 6 Then
                MaTipoPiattaforma = CType(b, Landador.Utils.FileUtils.Platforms)
            Else
                MaTipoPiattaforma = 0
            End If
        Else
            _payload = Nothing
            MAStr_Readout = ""
            MiTipoHWBoard = -1
            MiVersioneSTH = -1
            MAStr_MeterSN = ""
            MaTipoPiattaforma = 0
        End If

    End Sub

    Private MANomeFileOriginale As String
    Private MAStr_Readout As String
    Private MAStr_MeterSN As String
    Private MiTipoHWBoard As Integer
    Private MiVersioneSTH As Integer
    Private MaTipoPiattaforma As Landador.Utils.FileUtils.Platforms = 0
    Friend _payload As Byte()

    Public Function Platform() As Landador.Utils.FileUtils.Platforms
        Return MaTipoPiattaforma
    End Function

    Public Function Version() As Integer
        Return MiTipoHWBoard
    End Function

    Public Function Checksum() As Integer
        Return MiVersioneSTH
    End Function

    Public Function CodeText() As String
        Return MAStr_MeterSN
    End Function

    Public Function IdText() As String
        Return MAStr_Readout
    End Function

    Public Function Source() As String
        Return MANomeFileOriginale
    End Function

    Public Shared Operator <>(ByVal a1 As ReadoutFrame, ByVal a2 As ReadoutFrame) As Boolean
        Return Not (a1 = a2)
    End Operator

    Public Shared Operator =(ByVal a1 As ReadoutFrame, ByVal a2 As ReadoutFrame) As Boolean
        If a1._payload IsNot Nothing AndAlso a2._payload IsNot Nothing Then
            Dim b As Boolean = False
            Dim ix As Integer
            ' Payloads of different lengths stay unequal. The And keeps scanning after a mismatch,
            ' and a single differing byte leaves b False.
            If a1._payload.Length = a2._payload.Length Then
                b = True
                For ix = 0 To a1._payload.Length - 1
                    b = b And (a1._payload(ix) = a2._payload(ix))
                Next
            End If
            Return b
        Else
            ' Two frames with no payload compare equal, while one with a payload and one without
            ' do not.
            Return (a1._payload Is Nothing) AndAlso (a2._payload Is Nothing)
        End If
    End Operator
End Class
