' Examples of the VB libraries, the mode chosen by the first argument:
'   location   TORSATRALocation: the simulator installs in the registry, the version key, folder, build and theatre.
'   table      DorveTo: loads a weapon table (falcon4.wcd or falcon4_wcd.xml), prints its records, saves it as XML.
Module Program

    Sub Main(ByVal args() As String)
        Select Case If(args.Length > 0, args(0), "")
            Case "location"
                Location()
            Case "table"
                Table(args.Skip(1).ToArray)
            Case Else
                Console.WriteLine("Usage: VbExamples.exe location | table <falcon4.wcd | falcon4_wcd.xml> [out.xml]")
        End Select
    End Sub

    ' Finds the install as the editor does at start: the last listed version key with a baseDir.
    Sub Location()
        Dim loc As New clsTorsatraLocation
        Console.WriteLine("Installs: " & String.Join(", ", If(loc.FalconInstalls("Benchmark Sims"), New String() {})))
        Dim key As String = ""
        Dim dir As String = loc.FalconLoc(key)
        Console.WriteLine("Version key: " & key)
        Console.WriteLine("Folder: " & dir)
        Dim ver, major, minor, writeBuild, buildString As String, build As Integer
        If loc.GetFalconVer(clsTorsatraLocation.FalconType.TORSATRA, dir, ver, major, minor, build, writeBuild, buildString) Then
            Console.WriteLine("Build: " & build & " (version " & ver & ")")
        Else
            Console.WriteLine("Build: unknown (no Bin\x64\Falcon TORSATRA.exe there)")
        End If
        Console.WriteLine("Theatre: " & loc.FalconCurTheater(key))
    End Sub

End Module
