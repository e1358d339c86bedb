Imports System.Text
Imports Landador.Driver

Namespace Finestre

    ''' <summary>
    ''' CSV export and import of a device's variables (File menu, Import/Export). The fields are
    ''' those of the header frmMain passes (Name;RefreshTime;Tipo;Indirizzo;TipoDati;Bit;Attivo;
    ''' Description). RefreshTime, Tipo and Bit are not variable properties: they are written from
    ''' what the device and the variable hold (the device's refresh time, the type's name, 0) and
    ''' ignored on import.
    ''' </summary>
    Friend NotInheritable Class VariabiliCsv

        ' Field positions in a row; they follow the header.
        Private Const F_NAME As Integer = 0
        Private Const F_REFRESH As Integer = 1
        Private Const F_TIPO As Integer = 2
        Private Const F_INDIRIZZO As Integer = 3
        Private Const F_TIPODATI As Integer = 4
        Private Const F_BIT As Integer = 5
        Private Const F_ATTIVO As Integer = 6
        Private Const F_DESCRIPTION As Integer = 7

        ''' <summary>Outcome of an import: Errore is Nothing when the file was applied.</summary>
        Friend NotInheritable Class Esito
            Public Errore As String
            Public Aggiunte As Integer
            Public Modificate As Integer
        End Class

        Private Sub New()
        End Sub

        ''' <summary>The header line, then one line per variable of the device.</summary>
        Friend Shared Function Esporta(ByVal disp As Dispositivo, ByVal intestazione As String, ByVal sep As String) As String
            Dim sb As New StringBuilder
            sb.AppendLine(intestazione)
            For Each v As Variabile In disp.Variabili
                Dim campi() As String = {v.Name, disp.RefreshTime.ToString(Globalization.CultureInfo.InvariantCulture), _
                                         CType(v.TipoDati, ProtocolDataType).ToString, v.Indirizzo, _
                                         v.TipoDati.ToString(Globalization.CultureInfo.InvariantCulture), "0", _
                                         If(v.Attivo, "1", "0"), v.Description}
                For i As Integer = 0 To campi.Length - 1
                    ' The separator and line breaks cannot be part of a field.
                    campi(i) = If(campi(i), String.Empty).Replace(sep, " ").Replace(vbCr, " ").Replace(vbLf, " ")
                Next
                sb.AppendLine(String.Join(sep, campi))
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Reads a file made by Esporta into the device: a variable with the same name is modified,
        ''' any other is added. The whole file is checked first; on the first error nothing changes
        ''' and Errore says why (row number first).
        ''' </summary>
        Friend Shared Function Importa(ByVal disp As Dispositivo, ByVal righe() As String, ByVal intestazione As String, ByVal sep As String, ByVal log As McLog.Log) As Esito
            Dim esito As New Esito
            If righe Is Nothing OrElse righe.Length = 0 OrElse Not String.Equals(righe(0).Trim, intestazione, StringComparison.OrdinalIgnoreCase) Then
                esito.Errore = My.Resources.TestiCommon.ImportErrorCSV
                Return esito
            End If
            Dim numCampi As Integer = intestazione.Split(New String() {sep}, StringSplitOptions.None).Length

            ' Check every row before changing anything.
            Dim lette As New List(Of String())
            Dim numeri As New List(Of Integer)
            For r As Integer = 1 To righe.Length - 1
                If righe(r).Trim.Length = 0 Then Continue For
                Dim campi() As String = righe(r).Split(New String() {sep}, StringSplitOptions.None)
                Dim errore As String = ControllaRiga(campi, numCampi, disp)
                If errore IsNot Nothing Then
                    esito.Errore = My.Resources.TestiCommon.ImportRowFormat(r + 1) & ": " & errore
                    Return esito
                End If
                lette.Add(campi)
                numeri.Add(r + 1)
            Next

            If log IsNot Nothing Then log.WriteInfo(My.Resources.TestiCommon.ImportVarsInizio)
            For i As Integer = 0 To lette.Count - 1
                Dim campi() As String = lette(i)
                Dim nome As String = campi(F_NAME).Trim
                Dim v As Variabile = disp.GetVariabile(nome)
                Dim nuova As Boolean = v Is Nothing
                ' Setting the type resets the value: only a new variable gets it (an existing one keeps its type).
                If nuova Then
                    v = New Variabile
                    v.Name = nome
                    v.TipoDati = Integer.Parse(campi(F_TIPODATI).Trim, Globalization.CultureInfo.InvariantCulture)
                End If
                v.Indirizzo = campi(F_INDIRIZZO).Trim
                v.Attivo = LeggiAttivo(campi(F_ATTIVO))
                v.Description = campi(F_DESCRIPTION).Trim
                If nuova Then
                    disp.Variabili.Add(v)
                    esito.Aggiunte += 1
                    If log IsNot Nothing Then log.WriteInfo(My.Resources.TestiCommon.ImportAddFormat(nome, disp.Name))
                Else
                    esito.Modificate += 1
                    If log IsNot Nothing Then log.WriteInfo(My.Resources.TestiCommon.ImportModifyFormat(nome, disp.Name))
                End If
            Next
            If log IsNot Nothing Then log.WriteInfo(My.Resources.TestiCommon.ImportVarsFine)
            Return esito
        End Function

        ''' <summary>Nothing when the row can be imported, otherwise the message that says why not.</summary>
        Private Shared Function ControllaRiga(ByVal campi() As String, ByVal numCampi As Integer, ByVal disp As Dispositivo) As String
            If campi.Length <> numCampi Then Return My.Resources.TestiCommon.ImportErrorNum
            If campi(F_NAME).Trim.Length = 0 Then Return My.Resources.TestiCommon.ImportErrorCSV
            Dim n As Integer
            For Each f As Integer In New Integer() {F_REFRESH, F_TIPODATI, F_BIT}
                If Not Integer.TryParse(campi(f).Trim, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, n) Then
                    Return My.Resources.TestiCommon.ImportErrorIntValue
                End If
            Next
            Dim attivo As String = campi(F_ATTIVO).Trim
            If Not (attivo = "0" OrElse attivo = "1" OrElse attivo.Equals(Boolean.TrueString, StringComparison.OrdinalIgnoreCase) OrElse attivo.Equals(Boolean.FalseString, StringComparison.OrdinalIgnoreCase)) Then
                Return My.Resources.TestiCommon.ImportErrorActive
            End If
            Dim tipo As Integer = Integer.Parse(campi(F_TIPODATI).Trim, Globalization.CultureInfo.InvariantCulture)
            If Not [Enum].IsDefined(GetType(ProtocolDataType), tipo) Then Return My.Resources.TestiCommon.ImportErrorNotCompatible
            ' An existing variable keeps its data type: a row that changes it is refused.
            Dim esistente As Variabile = disp.GetVariabile(campi(F_NAME).Trim)
            If esistente IsNot Nothing AndAlso esistente.TipoDati <> tipo Then
                Return My.Resources.TestiCommon.VariabileNonCompatibileFormat(esistente.Name)
            End If
            Return Nothing
        End Function

        Private Shared Function LeggiAttivo(ByVal s As String) As Boolean
            s = s.Trim
            Return s = "1" OrElse s.Equals(Boolean.TrueString, StringComparison.OrdinalIgnoreCase)
        End Function

    End Class

End Namespace
