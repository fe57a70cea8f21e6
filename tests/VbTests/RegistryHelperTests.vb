Imports TORSATRALocation
Imports Microsoft.Win32
Imports Xunit

Public Class RegistryHelperTests
    Private Const Hive As clsRegistryHelper.RegistryHive = clsRegistryHelper.RegistryHive.CurrentUser

    <Fact>
    Public Sub ValueSetIsReadBackListedAndDeleted()
        Using reg As New clsRegistryHelper
            Assert.True(reg.CreateKey(Hive, "WcTests", "App", "\Key"))
            Assert.True(reg.SetValue(Hive, "WcTests", "App", "\Key", "baseDir", "C:\Falcon", RegistryValueKind.String))
            Assert.Equal("C:\Falcon", reg.GetValue(Hive, "WcTests", "App", "\Key", "baseDir"))
            Assert.Contains("baseDir", reg.GetValueNames(Hive, "WcTests", "App", "\Key"))
            Assert.True(reg.DeleteValue(Hive, "WcTests", "App", "\Key", "baseDir"))
            Assert.Empty(reg.GetValueNames(Hive, "WcTests", "App", "\Key"))
            Assert.True(reg.DeleteKey(Hive, "WcTests", "App", "Key"))
        End Using
    End Sub
End Class
