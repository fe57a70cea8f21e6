' Examples of the VB libraries, the mode chosen by the first argument:
'   table      DorveTo: loads a weapon table (falcon4.wcd or falcon4_wcd.xml), prints its records, saves it as XML.
Module Program

    Sub Main(ByVal args() As String)
        Select Case If(args.Length > 0, args(0), "")
            Case "table"
                Table(args.Skip(1).ToArray)
            Case Else
                Console.WriteLine("Usage: VbExamples.exe table <falcon4.wcd | falcon4_wcd.xml> [out.xml]")
        End Select
    End Sub

End Module
