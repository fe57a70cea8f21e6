Imports TORSATRALocation
Imports Microsoft.Win32
Imports Xunit

' LocalMachine goes to this checkout's own Mono registry store (MONO_REGISTRY_PATH, set by tests/run.sh).
Public Class RegistryHelperTests
    ''' <summary>
    ''' Every call in this class uses the LocalMachine value of the helper's own hive enum.
    ''' </summary>
    Private Const Hive As clsRegistryHelper.RegistryHive = clsRegistryHelper.RegistryHive.LocalMachine

    <Fact>
    Public Sub KeysAndValuesAreCreatedListedReadAndDeleted()
        Using reg As New clsRegistryHelper
            Assert.True(reg.CreateKey(Hive, "WcTests", "App", "Key"))
            ' Value calls take the key with a leading backslash ("\Key"), while CreateKey and
            ' DeleteKey take the bare name "Key".
            Assert.True(reg.SetValue(Hive, "WcTests", "App", "\Key", "baseDir", "C:\Falcon", RegistryValueKind.String))
            Assert.Equal("C:\Falcon", reg.GetValue(Hive, "WcTests", "App", "\Key", "baseDir"))
            ' GetValueKind takes no key path, so it must follow the GetValue call that opened the
            ' key.
            Assert.Equal(RegistryValueKind.String, reg.GetValueKind("baseDir"))
            ' A value that does not exist comes back as an empty string, not Nothing or an
            ' exception.
            Assert.Equal("", reg.GetValue(Hive, "WcTests", "App", "\Key", "missing"))
            Assert.Equal({"baseDir"}, reg.GetValueNames(Hive, "WcTests", "App", "\Key"))
            ' Names are lowercased before the comparison, so the test does not depend on the case
            ' in which the store returns key names.
            Assert.Equal({"key"}, reg.GetKeyNames(Hive, "WcTests", "App", "").Select(Function(k) k.ToLower()))
            Assert.True(reg.DeleteValue(Hive, "WcTests", "App", "\Key", "baseDir"))
            Assert.Empty(reg.GetValueNames(Hive, "WcTests", "App", "\Key"))
            ' Deleting the last key also removes the then empty application and company keys.
            Assert.True(reg.DeleteKey(Hive, "WcTests", "App", "Key"))
            ' Once the company key is gone, GetInstalls returns Nothing.
            Assert.Null(reg.GetInstalls(Hive, "WcTests"))
        End Using
    End Sub

    <Fact>
    Public Sub EmptyInputAndMissingKeyAreRefusedWithTheirMessages()
        Using reg As New clsRegistryHelper
            ' Refusals are plain Exceptions whose message repeats the method name before the text.
            ' A name made only of a space counts as empty.
            Assert.Equal("RegistryHelper.GetKeyNames RegistryHelper.GetKeyNames Company Name and Application Name are required input parameters.",
                         Assert.Throws(Of Exception)(Function() reg.GetKeyNames(Hive, "WcTests", " ", "")).Message)
            Assert.Equal("RegistryHelper.CreateKey RegistryHelper.CreateKey Company Name, Application Name, and Key Name are required input parameters.",
                         Assert.Throws(Of Exception)(Function() reg.CreateKey(Hive, "WcTests", "App", "")).Message)
            Assert.Equal("RegistryHelper.SetValue RegistryHelper.SetValue Value Name is a required input parameter.",
                         Assert.Throws(Of Exception)(Function() reg.SetValue(Hive, "WcTests", "App", "\Key", " ", "x", RegistryValueKind.String)).Message)
            ' A value of Nothing is refused with its own message, separate from the blank-name
            ' case.
            Assert.Equal("RegistryHelper.SetValue RegistryHelper.SetValue Value Data is a required input parameter.",
                         Assert.Throws(Of Exception)(Function() reg.SetValue(Hive, "WcTests", "App", "\Key", "baseDir", Nothing, RegistryValueKind.String)).Message)
            ' The message names OpenRegistryKey behind GetValue, so the failure comes from the
            ' inner open of a key that does not exist and carries the outer method's prefix.
            Assert.Equal("RegistryHelper.GetValue RegistryHelper.OpenRegistryKey Registry key not found.",
                         Assert.Throws(Of Exception)(Function() reg.GetValue(Hive, "WcTests", "App", "\Key", "baseDir")).Message)
        End Using
    End Sub
End Class
