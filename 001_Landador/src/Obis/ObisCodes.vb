' Turns six-byte OBIS codes into readable descriptions, using settings restored through the base
' settings class. A list of pattern rows is scanned in order. The first row whose A group matches,
' or is the wildcard, and whose B–F sets contain the code's bytes supplies a text template. Group
' placeholders and bracketed offsets in that template are filled with numbers first. Indexed
' markers are then replaced with descriptions from the data set's value table, and any failed step
' yields "???".
Imports Landador.Driver.Cosem

Namespace Obis

    Public Class ObisCodes
        Inherits Global.Landador.Configurazione.UserSettingsBase

        ''' <summary>
        ''' Value table used by both lookup helpers below; GetDataSet returns this same instance, so
        ''' rows added through it change the descriptions produced.
        ''' </summary>
        Private obisData As New ObisDataSet
        Friend Function GetDataSet() As ObisDataSet
            Return obisData
        End Function

        Private obisRows As New List(Of ObisRow)

        ''' <summary>
        ''' The backing list itself is returned, so callers add or reorder rows in place; list order
        ''' decides which pattern wins.
        ''' </summary>
        Public ReadOnly Property Obis As List(Of ObisRow)
            Get
                Return obisRows
            End Get
        End Property

        Public Shared Shadows Function Restore(ByVal file As String) As ObisCodes
            Return Global.Landador.Configurazione.UserSettingsBase.Restore(Of ObisCodes)(file)
        End Function

        Public Shared Shadows Function Restore() As ObisCodes
            Return Global.Landador.Configurazione.UserSettingsBase.Restore(Of ObisCodes)()
        End Function

        Public Shared Shadows Function Restore(ByVal stream As System.IO.Stream) As ObisCodes
            Return Global.Landador.Configurazione.UserSettingsBase.Restore(Of ObisCodes)(stream)
        End Function

        Public Function GetObisDescription(ByVal oc As OctetString) As String
            With oc
                ' Only the first six bytes of the octet string are read, as groups A to F.
                Return GetObisDescription(.Value(0), .Value(1), .Value(2), .Value(3), .Value(4), .Value(5))
            End With
        End Function

        Public Function GetObisDescription(ByVal a As Byte, ByVal b As Byte, ByVal c As Byte, ByVal d As Byte, ByVal e As Byte, ByVal f As Byte) As String
            For Each l As ObisRow In obisRows
                With l
                    ' Rows are tried in list order and the first full match returns, so a wildcard
                    ' row placed early hides later specific rows.
                    If .A = a OrElse .A = GroupAcodes.All Then
                        If .B.Contains(b) AndAlso .C.Contains(c) AndAlso .D.Contains(d) AndAlso .E.Contains(e) AndAlso .F.Contains(f) Then
                            Dim sline As String = .ToString

                            sline = ApplyGroupValue(sline, "B", b)
                            sline = ApplyGroupValue(sline, "C", c)
                            sline = ApplyGroupValue(sline, "D", d)
                            sline = ApplyGroupValue(sline, "E", e)
                            sline = ApplyGroupValue(sline, "F", f)

                            ' Markers "{0" to "{9" are resolved in two steps: the index gives a
                            ' group letter for this A, and that group's byte selects the
                            ' description row.
                            For i As Integer = 0 To 9
                                Dim marker As String = "{" & i
                                If sline.Contains(marker) Then
                                    Dim n As String = GetGroupLetter(a, i)
                                    Dim v As Integer
                                    Select Case n
                                        Case "B" : v = b
                                        Case "C" : v = c
                                        Case "D" : v = d
                                        Case "E" : v = e
                                        Case "F" : v = f
                                        Case Else
                                            Return "???"
                                    End Select

                                    ' A group byte with no value row gives "???" as well.
                                    Dim valueRow As ObisDataSet.ObisValueRow = obisData.ObisValue.FindByGroupIndexValue(a, i, v)
                                    If valueRow Is Nothing Then Return "???"
                                    sline = sline.Replace(marker, valueRow.Description)
                                End If
                            Next

                            Return sline
                        End If
                    End If
                End With
            Next

            Return "???"
        End Function

        Private Function GetGroupLetter(ByVal groupA As Integer, ByVal index As Integer) As String
            For Each r As ObisDataSet.ObisValueRow In obisData.ObisValue
                If r.Group = groupA AndAlso r.Index = index Then
                    Return r.Letter
                End If
            Next
            ' An empty letter sends the caller into Case Else, which returns "???".
            Return String.Empty
        End Function

        Private Function ApplyGroupValue(ByVal line As String, ByVal group As String, ByVal value As Integer) As String
            ' Plain placeholders for the group take the raw byte value before any offsets are
            ' applied.
            line = line.Replace("{" & group, value.ToString())
            While line.Contains("Entry[" & group)
                Dim i As Integer = line.IndexOf("Entry[" & group)
                Dim e As Integer = line.IndexOf("]", i)
                Dim v As Integer = value
                ' The offset text starts seven characters after the match, past "Entry[" and the
                ' letter; with value 5, "Entry[C 2]" becomes "7".
                Dim n As String = line.Substring(i + 7, e - i - 7).Trim
                v += CInt(n)
                ' The whole bracket is replaced, so the loop ends once no "Entry[" for this group
                ' remains.
                line = line.Substring(0, i) & v & line.Substring(e + 1)
            End While
            Return line
        End Function

    End Class
End Namespace
