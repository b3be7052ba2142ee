''' <summary>
''' The licensing API against the licence server stand-in, whose address test.sh puts in
''' LICENCE_SERVER. Each test has a product, and so a registry key, of its own.
''' </summary>
Public Class BravaVioTests

    ''' <summary>
    ''' The product's registry key is deleted before the object is built, so no stored serial or
    ''' trial start carries over. Server falls back to the LICENCE_SERVER variable.
    ''' </summary>
    Private Shared Function NewProduct(ByVal Name As String, Optional ByVal Server As String = Nothing) As IxraVex.BravaVio
        BravaVio.RegDeleteKey(RegistryHive.CurrentUser, "Software\" & BravaVio.GetRegistryName(Name))
        Return New IxraVex.BravaVio(Name, "1.0", IxraVex.BravaVio.LicensingMode.Licensed, True, 30, If(Server, Environment.GetEnvironmentVariable("LICENCE_SERVER")))
    End Function

    ''' <summary>
    ''' Writes into the key the class reads, found through the same name rule, to set up stored
    ''' state directly.
    ''' </summary>
    Private Shared Sub Store(ByVal Name As String, ByVal ValueName As String, ByVal Value As String)
        BravaVio.WriteRegStr(RegistryHive.CurrentUser, "Software\" & BravaVio.GetRegistryName(Name), ValueName, Value)
    End Sub

    <Fact>
    Public Sub LookupIsRefusedWithTheServersReason()
        Dim objProduct As IxraVex.BravaVio = NewProduct("Test Lookup")
        ' Ask throws a plain Exception carrying the reply's text whenever the root element isn't
        ' data.
        Dim objError As Exception = Assert.Throws(Of Exception)(Function() objProduct.GetLicensingDataForSerial("ABCD-1234"))
        Assert.Contains("refuses every request", objError.Message)
    End Sub

    <Fact>
    Public Sub RenewalAndRegistrationAreRefusedAndStoreNothing()
        Dim objProduct As IxraVex.BravaVio = NewProduct("Test Register")
        Assert.False(objProduct.ApplyRenewalCode("RENEW-1"))
        ' Serial is left Nothing here, and the failure returns False from the catch before the
        ' registry is written.
        Assert.False(objProduct.RegisterSerial(New IxraVex.BravaVio.LicensingData With {.NumberOfLicenses = 5, .LicenseDuration = TimeSpan.FromDays(365)}))
        Assert.Null(objProduct.GetLicensingData())
        Assert.Equal("", objProduct.Serial)
    End Sub

    <Fact>
    Public Sub StoredSerialIsNotLicensedWhenRefusedOrUnreachable()
        Dim objProduct As IxraVex.BravaVio = NewProduct("Test Licensed")
        ' With two serials stored, CurrentSerial is BBBB, the last non-empty one.
        Store("Test Licensed", "Serial", "AAAA;BBBB")
        Assert.Equal("AAAA;BBBB", objProduct.Serial)
        ' IsLicensed refreshes, the refusal is swallowed, m_Data stays Nothing, and so
        ' LicenseDaysLeft is 0.
        Assert.False(objProduct.IsLicensed())
        Assert.Equal(0, objProduct.LicenseDaysLeft)

        ' Same stored serials, but the address is unreachable: RefreshLicensingData catches the
        ' failed upload just as it catches a refusal.
        Dim objOffline As New IxraVex.BravaVio("Test Licensed", "1.0", IxraVex.BravaVio.LicensingMode.Licensed, True, 30, "http://127.0.0.1:9/")
        Assert.False(objOffline.IsLicensed())
        ' Forcing clears any held data before asking again.
        objOffline.RefreshLicensingData(True)
        Assert.Null(objOffline.GetLicensingData())
    End Sub

    <Fact>
    Public Sub TrialDaysCountFromTheStoredFirstUse()
        Dim objProduct As IxraVex.BravaVio = NewProduct("Test Trial")
        ' The first read stores FirstUse as now, so the full 30 days remain.
        Assert.Equal(30, objProduct.TrialDaysLeft)
        Assert.NotEqual("", BravaVio.ReadRegStr(RegistryHive.CurrentUser, "Software\TestTrial", "FirstUse"))
        Store("Test Trial", "FirstUse", DateTimeOffset.Now.AddDays(-3.5).ToString("o"))
        ' 3.5 days floors to 3, so 30 - 3 = 27.
        Assert.Equal(27, objProduct.TrialDaysLeft)
        Store("Test Trial", "FirstUse", DateTimeOffset.Now.AddDays(-45).ToString("o"))
        ' 30 - 45 = -15, which Math.Max raises to 0.
        Assert.Equal(0, objProduct.TrialDaysLeft)
        Store("Test Trial", "FirstUse", "not a date")
        ' A date that can't be parsed gives 0 and doesn't restart the trial.
        Assert.Equal(0, objProduct.TrialDaysLeft)
    End Sub
End Class
