Imports WindowsUtilityLib
Imports Xunit

Public Class RegistryHelperTests

    ' A value is written as the registry type of its own type, and reads back as the same text.
    <Fact>
    Public Sub ValuesKeepTheirType()
        Kit.UseAppliance("source36")
        Const KEY As String = "SOFTWARE\Minonex\WEBppliance"
        Dim registry As New RegistryHelper()
        registry.CreateNameValuePair(KEY, "Threads", 10)
        registry.CreateNameValuePair(KEY, "Flags", New Byte() {10, 255})
        registry.CreateNameValuePair(KEY, "Names", New String() {"a", "b"})
        Assert.Equal("10", registry.GetKeyValue(KEY, "Threads"))
        Assert.Equal("A FF ", registry.GetKeyValue(KEY, "Flags"))
        Assert.Equal("a b ", registry.GetKeyValue(KEY, "Names"))
    End Sub

End Class
