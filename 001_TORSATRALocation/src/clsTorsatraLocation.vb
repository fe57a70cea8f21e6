''' <summary>
''' Reads install data under LocalMachine\Software\CompanyName. Registry calls are wrapped so
''' failures give "", Nothing or a default instead of an exception.
''' </summary>
Public Class clsTorsatraLocation
    ''' <summary>
    ''' Returns the subkey names under Software\CompanyName, or Nothing when the key is missing or
    ''' cannot be read.
    ''' </summary>
    Public Function FalconInstalls(ByVal CompanyName As String) As String()

        Try
            Using objRegHelper As New clsRegistryHelper
                Return objRegHelper.GetInstalls(clsRegistryHelper.RegistryHive.LocalMachine, CompanyName)
            End Using
        Catch
        End Try

    End Function
    Public Enum FalconType
        TORSATRA
        AF
        FreeFalcon
    End Enum
    ''' <summary>
    ''' Returns the version suffix of the installed key whose baseDir equals FalconDir. Names are
    ''' scanned from last to first. With no match, the result is the suffix of the first name. An
    ''' empty or missing list returns "FalconInt is empty" or "FalconInt is nothing" instead of a version.
    ''' </summary>
    Public Function FalconKey(ByVal FalconDir As String) As String

        Dim FalconInt() As String

        Dim sKeyVal As String = "baseDir"
        Dim CompanyName As String = "Benchmark Sims"
        Dim App As String = "Falcon TORSATRA "
        Dim KeyName As String = ""
        Dim KeyVal As String = ""
        'Grab the registry key for the correct build of TORSATRA to pass to DTC Client
        FalconInt = FalconInstalls(CompanyName)
        If Not FalconInt Is Nothing Then
            If FalconInt.Length > 0 Then
                'Loop through all the TORSATRA versions until we find the one that matches the currently selected "BaseDir"
                For a As Integer = FalconInt.Length - 1 To 0 Step -1

                    'Grab the version number of each particular key
                    KeyName = FalconInt(a)
                    'Strip out any letters
                    KeyName = Replace(KeyName, App, "", Compare:=CompareMethod.Text)

                    ' KeyName is now the subkey name with App removed: App & "4.37" gives "4.37".
                    ' GetValue appends the key name directly to App, so the trailing space in App
                    ' rebuilds the full subkey name.
                    Try
                        Using objRegHelper As New clsRegistryHelper
                            'Grab the current "BaseDir" of that version of TORSATRA
                            KeyVal = objRegHelper.GetValue(clsRegistryHelper.RegistryHive.LocalMachine, CompanyName, App, KeyName, sKeyVal)
                        End Using
                    Catch
                    End Try


                    'Test base dir with version of TORSATRA found
                    'If a match then stop and send KeyName off to DTC Client
                    If KeyVal = FalconDir Then
                        Exit For
                    End If
                Next
            Else
                KeyName = "FalconInt is empty"
            End If
        Else
            KeyName = "FalconInt is nothing"
        End If
        Return KeyName
    End Function
    ''' <summary>
    ''' Returns the baseDir for KeyName and writes the chosen version back through KeyName. When
    ''' KeyName is empty, the last listed entry that has a baseDir is chosen and stored in KeyName.
    ''' </summary>
    Public Function FalconLoc(ByRef KeyName As String) As String

        Dim FalconInt() As String

        Dim sKeyVal As String = "baseDir"
        Dim CompanyName As String = "Benchmark Sims"
        Dim App As String = "Falcon TORSATRA "
        Dim KeyVal As String = ""
        If KeyName Is Nothing Then
            KeyName = ""
        End If
        'Grab the registry key for the correct build of TORSATRA to pass to DTC Client
        FalconInt = FalconInstalls(CompanyName)
        If Not FalconInt Is Nothing Then
            If FalconInt.Length > 0 Then
                Dim KeyVer As String
                'Loop through all the TORSATRA versions until we find the one that matches the currently selected "BaseDir"
                For a As Integer = FalconInt.Length - 1 To 0 Step -1

                    'Grab the version number of each particular key
                    KeyVer = FalconInt(a)
                    'Strip out any letters
                    KeyVer = Replace(KeyVer, App, "", Compare:=CompareMethod.Text)

                    Try
                        Using objRegHelper As New clsRegistryHelper
                            'Grab the current "BaseDir" of that version of TORSATRA
                            KeyVal = objRegHelper.GetValue(clsRegistryHelper.RegistryHive.LocalMachine, CompanyName, App, KeyVer, sKeyVal)
                        End Using
                    Catch
                    End Try
                    ' GetValue returns "" when the value is missing, so entries with no baseDir
                    ' are skipped here.
                    If KeyVal <> "" Then
                        'Test base dir with version of TORSATRA found
                        'If a match then stop and send KeyName off to DTC Client
                        If KeyVer = KeyName Then
                            Exit For
                        Else
                            If KeyName = "" Then
                                KeyName = KeyVer
                                Exit For
                            End If
                        End If
                    End If
                Next
                ' A named version that is not installed has no baseDir.
                If KeyVer <> KeyName Then KeyVal = ""
            Else
                KeyVal = "FalconInt is empty"
            End If
        Else
            KeyVal = "FalconInt is nothing"
        End If
        Return KeyVal
    End Function
    ''' <summary>
    ''' Reads baseDir from LocalMachine\Software\CompanyVal\App\Falcon. AppVal starts with "\"
    ''' because GetValue joins App and the key name with no separator. Returns "" if the key or
    ''' value is missing.
    ''' </summary>
    Public Function FalconAFLoc() As String

        Dim sKey As String = ""
        Dim sKeyVal As String = "baseDir"
        Dim CompanyVal As String = "Lead Pursuit"
        Dim App As String = "Battlefield Operations"
        Dim AppVal As String = "\Falcon"
        Try
            Using objRegHelper As New clsRegistryHelper
                sKey = objRegHelper.GetValue(clsRegistryHelper.RegistryHive.LocalMachine, CompanyVal, App, AppVal, sKeyVal)
            End Using
        Catch
        End Try
        Return sKey
    End Function
    ''' <summary>
    ''' Reads the version of the executable chosen by FalconVer into the ByRef arguments. A missing
    ''' file returns False with the outputs untouched. A build that cannot be read returns False
    ''' with Build 0.
    ''' </summary>
    Public Function GetFalconVer(ByVal FalconVer As Integer, ByVal strFalconDir As String, ByRef Ver As String, ByRef MajorPart As String, ByRef MinorPart As String, ByRef Build As Integer, ByRef WriteBuild As String, ByRef BuildString As String) As Boolean

        'FalconVer: 0 for Falcon, 1 for Falcon AF, 2 for Free Falcon
        Dim sFalconExe As String
        ' Any FalconVer other than 1 or 2 uses the 64-bit path.
        If FalconVer = 0 Then
            sFalconExe = strFalconDir & "\Bin\x64\Falcon TORSATRA.exe"
        ElseIf FalconVer = 1 Then
            sFalconExe = strFalconDir & "\FalconAF.exe"
        ElseIf FalconVer = 2 Then
            sFalconExe = strFalconDir & "\FFViper.exe"
        Else
            sFalconExe = strFalconDir & "\Bin\x64\Falcon TORSATRA.exe"
        End If
        If Not IO.File.Exists(sFalconExe) Then
            If FalconVer = 0 Then
                sFalconExe = strFalconDir & "\Bin\x64\Falcon TORSATRA.exe"
                If Not IO.File.Exists(sFalconExe) Then
                    Return False
                End If
            Else
                Return False
            End If
        End If
        Ver = FileVersionInfo.GetVersionInfo(sFalconExe).ProductVersion
        MajorPart = FileVersionInfo.GetVersionInfo(sFalconExe).ProductMajorPart
        MinorPart = FileVersionInfo.GetVersionInfo(sFalconExe).ProductMinorPart
        Dim BuildRev As String = FileVersionInfo.GetVersionInfo(sFalconExe).FilePrivatePart
        ' Returns True with Build 0 and leaves WriteBuild and BuildString unchanged.
        If FalconVer = 1 Then
            'Falcon AF does not seem to use the Revision Part (the 4th block after the minor part) to write the actual build number
            Build = 0
            Return True
        End If


        Try
            ' Only builds with a major part of at least 4 and a minor part of at least 37 pack the
            ' build into the fourth version field. FilePrivatePart is at most 65535, so padding to
            ' five digits gives it a fixed width. For 4.37 with part 123 the text is "4" & "37" &
            ' "00123" = "43700123", which fits in an Integer.
            If MajorPart >= 4 And MinorPart >= 37 Then
                'new builds are stored in the 4th block of version info along with the first digit of the Major part * 1 MilliBillion (4037......)
                WriteBuild = BuildRev
                ' Padding happens after WriteBuild was set, so WriteBuild keeps the unpadded part
                ' ("123", not "00123").
                If BuildRev.Length = 4 Then
                    BuildRev = "0" & BuildRev
                ElseIf BuildRev.Length = 3 Then
                    BuildRev = "00" & BuildRev
                ElseIf BuildRev.Length = 2 Then
                    BuildRev = "000" & BuildRev
                ElseIf BuildRev.Length = 1 Then
                    BuildRev = "0000" & BuildRev
                End If
                BuildString = MajorPart & MinorPart & BuildRev
                If IsNumeric(BuildString) Then
                    Build = BuildString
                Else
                    Build = 0
                End If
            Else
                ' PrivateBuild is text. If it is not a whole number, the conversion to Integer
                ' throws and the Catch returns False with Build 0 and WriteBuild "".
                Build = System.Diagnostics.FileVersionInfo.GetVersionInfo(sFalconExe).PrivateBuild
                WriteBuild = Build
            End If
            Return True
        Catch ex As Exception
            Build = 0
            WriteBuild = ""
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Only FalconVer 0 has an editor path. Other values return False with the outputs untouched.
    ''' The build is packed the same way as in GetFalconVer.
    ''' </summary>
    Public Function GetEditorVer(ByVal FalconVer As Integer, ByVal strFalconDir As String, ByRef EditorVer As String, ByRef EditorMajorPart As String, ByRef EditorMinorPart As String, ByRef EditorBuild As Integer) As Boolean

        'FalconVer: 0 for Falcon, 1 for Falcon AF, 2 for Free Falcon
        Dim sFalconExe As String
        If FalconVer = 0 Then
            sFalconExe = strFalconDir & "\Bin\x64\Editor.exe"
        Else
            Return False
        End If
        If Not IO.File.Exists(sFalconExe) Then
            Return False
        End If
        EditorVer = FileVersionInfo.GetVersionInfo(sFalconExe).ProductVersion
        EditorMajorPart = FileVersionInfo.GetVersionInfo(sFalconExe).ProductMajorPart
        EditorMinorPart = FileVersionInfo.GetVersionInfo(sFalconExe).ProductMinorPart
        Dim EditorBuildRev As String = FileVersionInfo.GetVersionInfo(sFalconExe).FilePrivatePart


        Try
            If EditorMajorPart >= 4 And EditorMinorPart >= 37 Then
                'new builds are stored in the 4th block of version info along with the first digit of the Major part * 1 MilliBillion (4037......)

                If EditorBuildRev.Length = 4 Then
                    EditorBuildRev = "0" & EditorBuildRev
                ElseIf EditorBuildRev.Length = 3 Then
                    EditorBuildRev = "00" & EditorBuildRev
                ElseIf EditorBuildRev.Length = 2 Then
                    EditorBuildRev = "000" & EditorBuildRev
                ElseIf EditorBuildRev.Length = 1 Then
                    EditorBuildRev = "0000" & EditorBuildRev
                End If

                Dim EditorBuildString As String = EditorMajorPart & EditorMinorPart & EditorBuildRev

                If IsNumeric(EditorBuildString) Then
                    EditorBuild = EditorBuildString
                Else
                    EditorBuild = 0
                End If
            Else
                EditorBuild = System.Diagnostics.FileVersionInfo.GetVersionInfo(sFalconExe).PrivateBuild
            End If
            Return True
        Catch ex As Exception
            EditorBuild = 0
            Return False
        End Try

    End Function
    ''' <summary>
    ''' FalconVer is ignored here. Unlike GetFalconVer, a packed build that is not numeric returns
    ''' False.
    ''' </summary>
    Public Function GetFalconTestVer(ByVal FalconVer As Integer, ByVal strFalconDir As String, ByRef Ver As String, ByRef MajorPart As String, ByRef MinorPart As String, ByRef Build As Integer, ByRef WriteBuild As String) As Boolean

        'FalconVer: 0 for FalconTest, 1 for Falcon AF (makes no sense, kept for IF structure), 2 for Free Falcon (same as 1)
        Dim sFalconExe As String
        sFalconExe = strFalconDir & "\Bin\x64\Falcon TORSATRA Test.exe"
        If Not IO.File.Exists(sFalconExe) Then
            Return False
        End If
        Ver = FileVersionInfo.GetVersionInfo(sFalconExe).ProductVersion
        MajorPart = FileVersionInfo.GetVersionInfo(sFalconExe).ProductMajorPart
        MinorPart = FileVersionInfo.GetVersionInfo(sFalconExe).ProductMinorPart
        Dim BuildRev As String = FileVersionInfo.GetVersionInfo(sFalconExe).FilePrivatePart

        If MajorPart >= 4 And MinorPart >= 37 Then
            'new builds are stored in the 4th block of version info along with the first digit of the Major part * 1 MilliBillion (4037......)
            WriteBuild = BuildRev
            If BuildRev.Length = 4 Then
                BuildRev = "0" & BuildRev
            ElseIf BuildRev.Length = 3 Then
                BuildRev = "00" & BuildRev
            ElseIf BuildRev.Length = 2 Then
                BuildRev = "000" & BuildRev
            ElseIf BuildRev.Length = 1 Then
                BuildRev = "0000" & BuildRev
            End If
            Dim BuildString As String = MajorPart & MinorPart & BuildRev
            If IsNumeric(BuildString) Then
                Build = BuildString
                Return True
            Else
                Build = 0
                Return False
            End If
        Else
            Try
                Build = System.Diagnostics.FileVersionInfo.GetVersionInfo(sFalconExe).PrivateBuild
                WriteBuild = Build
                Return True
            Catch ex As Exception
                Build = 0
                WriteBuild = Build
                Return False
            End Try

        End If
    End Function
    ''' <summary>
    ''' KeyName must be a version suffix such as FalconKey returns. An empty one fails the helper's
    ''' input check, and "" is returned.
    ''' </summary>
    Public Function FalconCurTheater(ByVal KeyName As String) As String

        Dim sKeyVal As String = "curTheater"
        Dim CurTheater As String = ""
        Dim CompanyName As String = "Benchmark Sims"
        Dim App As String = "Falcon TORSATRA "
        Try
            Using objRegHelper As New clsRegistryHelper
                CurTheater = objRegHelper.GetValue(clsRegistryHelper.RegistryHive.LocalMachine, CompanyName, App, KeyName, sKeyVal)
            End Using
        Catch
        End Try
        Return CurTheater
    End Function
    ''' <summary>
    ''' Like FalconKey, but returns the matching baseDir and hands the version back through KeyName.
    ''' An empty or missing list returns "".
    ''' </summary>
    Public Function FalconDirectory(ByVal Directory As String, ByRef KeyName As String) As String

        Dim FalconInt() As String

        Dim KeyVal As String = ""
        Dim sKeyVal As String = "baseDir"
        Dim CompanyName As String = "Benchmark Sims"
        Dim App As String = "Falcon TORSATRA "

        'Grab the registry key for the correct build of TORSATRA to pass to DTC Client
        FalconInt = FalconInstalls(CompanyName)
        If FalconInt Is Nothing Then
            Return KeyVal
        End If

        'Loop through all the TORSATRA versions until we find the one that matches the currently selected "BaseDir"
        For a As Integer = FalconInt.Length - 1 To 0 Step -1

            'Grab the version number of each particular key
            KeyName = FalconInt(a)
            'Strip out any letters
            KeyName = Replace(KeyName, App, "", Compare:=CompareMethod.Text)

            Try
                Using objRegHelper As New clsRegistryHelper
                    'Grab the current "BaseDir" of that version of TORSATRA
                    KeyVal = objRegHelper.GetValue(clsRegistryHelper.RegistryHive.LocalMachine, CompanyName, App, KeyName, sKeyVal)
                End Using
            Catch ex As Exception
                ' A failed read clears KeyName, but KeyVal keeps whatever the previous entry set.
                KeyName = ""
            End Try
            'Test base dir with version of TORSATRA found
            'If a match then stop and send KeyName off to DTC Client
            If KeyVal = Directory Then
                Exit For
            End If
        Next
        Return KeyVal
    End Function
    ''' <summary>
    ''' The value is read as bytes and decoded with the system's default ANSI code page. Any
    ''' exception while reading or decoding leaves the default "Viper".
    ''' </summary>
    Public Function FalconPilot(ByVal KeyName As String) As String

        Dim Pilot As String = "Viper"
        Dim sKeyVal As String = "pilotname"
        Dim CompanyName As String = "Benchmark Sims"
        Dim App As String = "Falcon TORSATRA "
        Try
            Dim arrPilot() As Byte
            Using objRegHelper As New clsRegistryHelper
                arrPilot = objRegHelper.GetValue(clsRegistryHelper.RegistryHive.LocalMachine, CompanyName, App, KeyName, sKeyVal)
            End Using

            Pilot = System.Text.Encoding.Default.GetString(arrPilot, 0, arrPilot.Length)

        Catch
        End Try
        Return Pilot
    End Function
    ''' <summary>
    ''' Same handling as FalconPilot: any exception leaves "Viper".
    ''' </summary>
    Public Function FalconCallsign(ByVal KeyName As String) As String

        Dim Callsign As String = "Viper"
        Dim sKeyVal As String = "PilotCallsign"
        Dim CompanyName As String = "Benchmark Sims"
        Dim App As String = "Falcon TORSATRA "
        Try
            Dim arrCallsign() As Byte
            Using objRegHelper As New clsRegistryHelper
                arrCallsign = objRegHelper.GetValue(clsRegistryHelper.RegistryHive.LocalMachine, CompanyName, App, KeyName, sKeyVal)
            End Using

            Callsign = System.Text.Encoding.Default.GetString(arrCallsign, 0, arrCallsign.Length)

        Catch
        End Try
        Return Callsign
    End Function


End Class
