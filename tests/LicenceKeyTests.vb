Imports Licensing

''' <summary>
''' The licence library's key checks that need no database.
''' </summary>
<TestFixture>
Public Class LicenceKeyTests

    ''' <summary>
    ''' Return codes: 0 for an empty key, 1 for a wrong length (shorter, or one too long), 2 for the
    ''' right length with a bad checksum.
    ''' </summary>
    <Test>
    Public Sub ParseOEELicense_RefusesWrongLengthAndBadChecksum()
        Dim lic As New cLicenza
        Assert.AreEqual(0, lic.ParseOEELicense(""))
        Assert.AreEqual(1, lic.ParseOEELicense("ABCDEFGHIJ"))
        Assert.AreEqual(1, lic.ParseOEELicense(New String("A"c, cLicenza.LUNGHEZZA_CHIAVE_LICENZA + 1)))
        Assert.AreEqual(2, lic.ParseOEELicense(New String("A"c, cLicenza.LUNGHEZZA_CHIAVE_LICENZA)))
    End Sub

    ''' <summary>
    ''' A key made on this machine must decode to the same MAC, and that MAC must be one of the
    ''' machine's adapters.
    ''' </summary>
    <Test>
    Public Sub HardwareKey_IsAcceptedBackThroughChiaveHW_AndTamperingIsRefused()
        Dim maker As New cLicenza
        Dim key As String = maker.GetHardwareKEY()
        Assert.AreEqual(cLicenza.LUNGHEZZA_CHIAVE_HW, key.Length)

        Dim reader As New cLicenza
        reader.ChiaveHW = key
        Assert.IsTrue(reader.ChiaveHWValida)
        Assert.AreEqual(maker.MacAddr, reader.MacAddr)
        Assert.IsTrue(reader.IsMACPresent(reader.MacAddr))

        ' Changing the ninth character (to Z, or to Y when it already is Z) must invalidate the
        ' key and clear MacAddr. Dropping its first character must also invalidate it.
        reader.ChiaveHW = key.Substring(0, 8) & If(key(8) = "Z"c, "Y", "Z") & key.Substring(9)
        Assert.IsFalse(reader.ChiaveHWValida)
        Assert.AreEqual("", reader.MacAddr)

        reader.ChiaveHW = key.Substring(1)
        Assert.IsFalse(reader.ChiaveHWValida)
    End Sub

End Class
