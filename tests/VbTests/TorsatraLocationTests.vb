Imports TORSATRALocation
Imports Microsoft.Win32
Imports Xunit

' Runs against the stand-in simulator install stubs/install and its registry entries (version key 4.37), both
' written by stubs/setup.sh; tests/run.sh runs it and sets MONO_REGISTRY_PATH and MONO_IOMAP.
Public Class TorsatraLocationTests
    ' The checkout root is five folders above tests/VbTests/bin/Debug/net48/.
    Friend Shared ReadOnly Install As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "install"))
    ''' <summary>
    ''' xUnit builds a new instance of the test class for each test, so every test gets its own
    ''' clsTorsatraLocation.
    ''' </summary>
    Private ReadOnly Loc As New clsTorsatraLocation

    <Fact>
    Public Sub InstallIsFoundByFolderAndByVersionKey()
        ' The company name is looked up in the registry, and the result must contain the install's
        ' version entry, compared without regard to case.
        Assert.Contains("falcon torsatra 4.37", Loc.FalconInstalls("Benchmark Sims"), StringComparer.OrdinalIgnoreCase)
        ' An unknown company gives Nothing, not an empty list.
        Assert.Null(Loc.FalconInstalls("No Such Company"))
        ' Going the other way, the install folder is mapped back to its version key.
        Assert.Equal("4.37", Loc.FalconKey(Install))
        ' Starting from Nothing, FalconLoc fills the ByRef key with the version it finds and
        ' returns that version's folder.
        Dim key As String = Nothing
        Assert.Equal(Install, Loc.FalconLoc(key))
        Assert.Equal("4.37", key)
        ' A key that names no installed version makes FalconLoc return an empty string, not
        ' Nothing.
        key = "9.99" ' not installed
        Assert.Equal("", Loc.FalconLoc(key))
        ' With an empty key, FalconDirectory accepts the given folder and fills the key in from
        ' it.
        key = ""
        Assert.Equal(Install, Loc.FalconDirectory(Install, key))
        Assert.Equal("4.37", key)
    End Sub

    <Fact>
    Public Sub AFFolderIsReadFromItsOwnKey()
        ' The AF key does not exist yet, so the AF folder is read as an empty string.
        Assert.Equal("", Loc.FalconAFLoc())
        Using reg As New clsRegistryHelper
            Const Hive As clsRegistryHelper.RegistryHive = clsRegistryHelper.RegistryHive.LocalMachine
            ' CreateKey and DeleteKey take "Falcon" while SetValue takes "\Falcon", so the value
            ' lands under the key created here.
            reg.CreateKey(Hive, "Lead Pursuit", "Battlefield Operations", "Falcon")
            reg.SetValue(Hive, "Lead Pursuit", "Battlefield Operations", "\Falcon", "baseDir", "/af", RegistryValueKind.String)
            ' The Finally removes the key even when the assert fails, so the empty-result check
            ' above still holds for later runs.
            Try
                Assert.Equal("/af", Loc.FalconAFLoc())
            Finally
                reg.DeleteKey(Hive, "Lead Pursuit", "Battlefield Operations", "Falcon")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub VersionsArePackedFromTheExecutables()
        ' The ByRef outputs start unset, so each assert shows what the call wrote.
        Dim ver, major, minor, writeBuild, buildString As String, build As Integer
        ' With a first argument of 0, the version string, its parts and the build are read from
        ' the install's executable.
        Assert.True(Loc.GetFalconVer(0, Install, ver, major, minor, build, writeBuild, buildString))
        Assert.Equal({"4.37.0.123", "4", "37", "123", "43700123"}, {ver, major, minor, writeBuild, buildString})
        Assert.Equal(43700123, build)
        ' Build is reset before each call so the same number cannot carry over from the call
        ' before.
        build = 0
        Assert.True(Loc.GetEditorVer(0, Install, ver, major, minor, build))
        Assert.Equal(43700123, build)
        build = 0
        Assert.True(Loc.GetFalconTestVer(0, Install, ver, major, minor, build, writeBuild))
        Assert.Equal(43700123, build)
    End Sub

    <Fact>
    Public Sub MissingExecutableGivesFalse()
        Dim ver, major, minor, writeBuild, buildString As String, build As Integer
        Dim missing As String = IO.Path.Combine(Install, "missing")
        Assert.False(Loc.GetFalconVer(0, missing, ver, major, minor, build, writeBuild, buildString))
        ' A first argument of 2 to GetFalconVer, or of 1 to GetEditorVer, gives False even though
        ' the install folder exists.
        Assert.False(Loc.GetFalconVer(2, Install, ver, major, minor, build, writeBuild, buildString))
        Assert.False(Loc.GetEditorVer(0, missing, ver, major, minor, build))
        Assert.False(Loc.GetEditorVer(1, Install, ver, major, minor, build))
        Assert.False(Loc.GetFalconTestVer(0, missing, ver, major, minor, build, writeBuild))
        ' Every call here failed, and ver still holds Nothing, so no failing call wrote to it.
        Assert.Null(ver)
    End Sub

    <Fact>
    Public Sub TheatrePilotAndCallsignAreRead()
        ' For an unknown key the theatre comes back empty, while pilot and callsign both fall back
        ' to "Viper".
        Assert.Equal("korea", Loc.FalconCurTheater("4.37"))
        Assert.Equal("Stand-in Pilot", Loc.FalconPilot("4.37"))
        Assert.Equal("Hawk", Loc.FalconCallsign("4.37"))
        Assert.Equal("", Loc.FalconCurTheater("9.99"))
        Assert.Equal("Viper", Loc.FalconPilot("9.99"))
        Assert.Equal("Viper", Loc.FalconCallsign("9.99"))
    End Sub
End Class
