' Stand-in for the simulator's programs (Launcher.exe, Bin\x64\Falcon TORSATRA.exe, Falcon TORSATRA Test.exe,
' Editor.exe, Tools\OpenGLLOD\OpenGLLOD.exe). The simulator is a host program that can't be had here; stubs/setup.sh
' copies this exe to those names. Started under any name, it writes the arguments it got, one a line, to
' "<exe name>.args.txt" beside itself. Started as "StandIn.exe -setup <folder>", it writes the simulator's registry
' entries (HKLM) for an install in that folder instead.
Module StandIn

    Sub Main(ByVal args() As String)
        If args.Length = 2 AndAlso args(0) = "-setup" Then
            Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Benchmark Sims\Falcon TORSATRA 4.37")
                key.SetValue("baseDir", args(1))
                key.SetValue("curTheater", "korea")
                key.SetValue("pilotname", Text.Encoding.Default.GetBytes("Stand-in Pilot"), Microsoft.Win32.RegistryValueKind.Binary)
                key.SetValue("PilotCallsign", Text.Encoding.Default.GetBytes("Hawk"), Microsoft.Win32.RegistryValueKind.Binary)
            End Using
        Else
            IO.File.WriteAllLines(Reflection.Assembly.GetEntryAssembly().Location & ".args.txt", args)
        End If
    End Sub

End Module
