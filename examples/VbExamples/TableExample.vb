Imports System.IO

Partial Module Program

    ' Loads the weapon table as the editor does (XML first when the name is the XML one, else the binary file),
    ' prints one line a record and saves the table as XML (default: falcon4_wcd.xml beside the input).
    Sub Table(ByVal args() As String)
        If args.Length < 1 Then
            Console.WriteLine("Usage: VbExamples.exe table <falcon4.wcd | falcon4_wcd.xml> [out.xml]")
            Return
        End If
        Dim file As String = Path.GetFullPath(args(0))
        Dim dir As String = Path.GetDirectoryName(file) & Path.DirectorySeparatorChar
        Dim readXml As Boolean = file.EndsWith(".xml", StringComparison.OrdinalIgnoreCase)
        Dim wcd As New WeaponTable
        Dim weapons = wcd.LoadWCD(dir, file, readXml)
        If weapons Is Nothing Then
            Console.WriteLine("No weapon table at " & file)
            Return
        End If
        Console.WriteLine("{0} weapons read from the {1} table", weapons.Length, If(readXml, "XML", "binary"))
        For Each w In weapons
            Console.WriteLine("{0,4} {1,-18} strength {2,5} range {3,4} weight {4,5} blast {5,4} sim {6,4} hit {7}",
                              w.Index, New String(w.Name).TrimEnd(ChrW(0)), w.Strength, w.Range, w.Weight, w.BlastRadius,
                              w.SimDataIdx, String.Join("/", w.HitChance))
        Next
        Dim xmlFile As String = If(args.Length > 1, Path.GetFullPath(args(1)), dir & "falcon4_wcd.xml")
        If wcd.SaveWCD(weapons, xmlFile, True, 0, 0) Then Console.WriteLine("Saved as XML: " & xmlFile)
    End Sub

End Module
