Imports System.IO
Imports Landador
Imports Landador.Configurazione
Imports Landador.Utils

Public Class ConfigurazioneTests

    ''' <summary>
    ''' Impostazioni come ServiceSettings: una sottoclasse senza attributi che passa per WCF.
    ''' </summary>
    Public Class ImpostazioniServizioProva
        Inherits UserSettingsBase
        Public Property ProjectFile As String = String.Empty
        Public Property Language As Lingue = Lingue.Italiano
    End Class

    <Fact>
    Public Sub LicenceSettings_SaveRestore_RoundTrip()
        ' The file sits in a new GUID-named folder that does not exist before Save, and the
        ' Finally block deletes that folder with everything in it, so a failed assertion leaves
        ' nothing behind.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "licence.xml")
        Try
            Dim ls As New LicenceSettings With {.InstallationCode = "INST-1", .RegistrationCode = "REG-2", .SoftwareLicence = True}
            ls.Save(file)

            Dim letto As LicenceSettings = LicenceSettings.Restore(file)
            Assert.Equal("INST-1", letto.InstallationCode)
            Assert.Equal("REG-2", letto.RegistrationCode)
            Assert.True(letto.SoftwareLicence)
            ' File is not written into the XML (checked next), yet Restore fills it with the path
            ' the settings were read from.
            Assert.Equal(file, letto.File)
            Assert.DoesNotContain("<File>", System.IO.File.ReadAllText(file))
        Finally
            Directory.Delete(Path.GetDirectoryName(file), True)
        End Try
    End Sub

    <Fact>
    Public Sub Sottoclasse_DataContractSerializer_RoundTrip_SenzaFile()
        Dim dcs As New System.Runtime.Serialization.DataContractSerializer(GetType(ImpostazioniServizioProva))
        Dim orig As New ImpostazioniServizioProva With {.ProjectFile = "p.xml", .Language = Lingue.Inglese, .File = "servizio.xml"}

        Dim ms As New MemoryStream
        dcs.WriteObject(ms, orig)
        ms.Position = 0
        Dim copia As ImpostazioniServizioProva = dcs.ReadObject(ms)

        Assert.Equal("p.xml", copia.ProjectFile)
        Assert.Equal(Lingue.Inglese, copia.Language)
        ' File does not travel through the serializer: the copy comes back with a non-empty value
        ' of its own, not the original's file name.
        Assert.False(String.IsNullOrEmpty(copia.File))
        Assert.NotEqual("servizio.xml", copia.File)
    End Sub

    <Fact>
    Public Sub Converter_BitEByte_ComeNeiTipiCosem()
        ' ClassId: due byte big-endian letti come (bytes(1), bytes(0)) e riscritti alto, basso.
        Dim classe As UShort = Converter.Bytes_To_UShort(&H8, &H1)
        ' Bytes_To_UShort puts its second argument high: &H01 * 256 + &H08 = &H108, and HiByte and
        ' LoByte split the value back into those two bytes.
        Assert.Equal(CUShort(&H108), classe)
        Assert.Equal(CByte(&H1), Converter.HiByte(classe))
        Assert.Equal(CByte(&H8), Converter.LoByte(classe))
        ' AttributeId: un byte letto con segno.
        Assert.Equal(CSByte(-2), Converter.ByteToSByte(&HFE))
        ' BitStr: bit dal più significativo, letti e riscritti nello stesso ordine.
        Dim bits As New List(Of Boolean)
        For a As Integer = 7 To 0 Step -1
            ' &HA5 is 1010 0101, so reading from bit 7 down gives True, False, True, False, False,
            ' True, False, True.
            bits.Add(Converter.GetBit(&HA5, a))
        Next
        Dim b As Byte = 0
        For i As Integer = 0 To 7
            ' bits(i) came from position 7 - i, so writing it back to that same position rebuilds
            ' &HA5.
            Converter.SetBit(b, 7 - i, bits(i))
        Next
        Assert.Equal(CByte(&HA5), b)
        Assert.True(bits(0))
        Assert.False(bits(1))
        Converter.SetBit(b, 7, False)
        ' Clearing bit 7 removes &H80: &HA5 - &H80 = &H25.
        Assert.Equal(CByte(&H25), b)
    End Sub

End Class
