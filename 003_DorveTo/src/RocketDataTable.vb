' Loads and saves a table of entries, each holding a weaponId, an nweaponId and a weaponCount,
' either as a packed binary file or as XML. LoadRKT picks the file and format, falling back from
' the XML name to the binary name and from the given path to DefaultDir. It reports through its
' ByRef flag which format it actually read, and SaveRKT takes the same flag, so a table read from
' binary is written back as binary. ReadRocketTable and WriteFalconRKT/WriteRKT handle the binary
' form, and ReadXmlRKT and WriteXmlRKT handle the XML form.
Imports System.Threading
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports System.Text

Public Class RocketDataTable

    Public Function LoadRKT(ByVal DefaultDir As String, ByVal fName As String, ByRef ReadXml As Boolean) As F4Structs.RocketClassDataType()


        ' The culture change applies to the whole calling thread and persists after return. The
        ' implicit string-to-number conversions in ReadXmlRKT then read numeric text with en-US
        ' rules.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        Dim RocketDataTable As F4Structs.RocketClassDataType() = Nothing

        ' With XML requested, the order is: fName as given, then fName with falcon4_rkt.xml
        ' swapped for falcon4.rkt, then DefaultDir & falcon4_rkt.xml, then its binary counterpart.
        ' The first file that exists wins; if none exists, Nothing is returned and ReadXml stays
        ' True.
        If ReadXml = True Then
            If System.IO.File.Exists(fName) Then
                RocketDataTable = ReadXmlRKT(fName)
            Else
                ' Lowercasing lets the case-sensitive Replace match the name whatever its case. A
                ' path not containing falcon4_rkt.xml passes through unchanged and simply fails
                ' the next check again.
                fName = LCase(fName)
                fName = fName.Replace("falcon4_rkt.xml", "falcon4.rkt")
                If (System.IO.File.Exists(fName)) Then
                    RocketDataTable = ReadRocketTable(fName)
                    ' Tells the caller that binary data was loaded, so a later SaveRKT given this
                    ' flag writes binary rather than XML.
                    ReadXml = False
                Else

                    'Try to load one in the GameData directory
                    fName = DefaultDir & "falcon4_rkt.xml"
                    ' DefaultDir is joined by plain concatenation, so it must already end with a
                    ' directory separator.
                    If (System.IO.File.Exists(fName)) Then
                        RocketDataTable = ReadXmlRKT(fName)
                    Else
                        fName = LCase(fName)
                        fName = fName.Replace("falcon4_rkt.xml", "falcon4.rkt")
                        If (System.IO.File.Exists(fName)) Then
                            RocketDataTable = ReadRocketTable(fName)
                            ReadXml = False
                        End If
                    End If
                End If

            End If
        Else

            ' In binary mode only fName and DefaultDir & falcon4.rkt are tried, and XML is never
            ' consulted.
            If System.IO.File.Exists(fName) Then
                RocketDataTable = ReadRocketTable(fName)
            Else
                'Try to load one in the GameData directory
                fName = DefaultDir & "falcon4.rkt"
                If (System.IO.File.Exists(fName)) Then
                    RocketDataTable = ReadRocketTable(fName)
                End If
            End If
        End If

        Return RocketDataTable

    End Function

    ''' <summary>
    ''' ReadXml only selects the output format here and is not changed. A Nothing table returns
    ''' False without touching any file.
    ''' </summary>
    Public Function SaveRKT(ByVal RocketDataTable As F4Structs.RocketClassDataType(), ByVal fName As String, ByRef ReadXml As Boolean) As Boolean
        Dim ReturnValue As Boolean = False
        If (IsNothing(RocketDataTable)) Then Return False

        If (ReadXml = True) Then
            ReturnValue = WriteXmlRKT(RocketDataTable, fName)
        Else
            ' Write the custom file
            Dim RKTData As Byte() = WriteFalconRKT(RocketDataTable)
            ' Now write the file
            Try
                ' FileMode.Create truncates an existing file. Exceptions in this branch become
                ' False, while exceptions from WriteXmlRKT are not caught and reach the caller.
                Using outfile As New FileStream(fName, FileMode.Create)
                    outfile.Write(RKTData, 0, RKTData.Length)
                    outfile.Close()
                    ReturnValue = True
                End Using
            Catch ex As Exception
                ' Writing error
                ReturnValue = False
            End Try
        End If
        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns a new value carrying src's three fields; src is passed ByRef but never written.
    ''' </summary>
    Public Function CopyRocketClassDataType(ByRef src As F4Structs.RocketClassDataType) As F4Structs.RocketClassDataType
        Dim dst As F4Structs.RocketClassDataType
        dst.nweaponId = src.nweaponId
        dst.weaponCount = src.weaponCount
        dst.weaponId = src.weaponId
        Return dst
    End Function

    ''' <summary>
    ''' Binary layout: a two-byte entry count, then six-byte records of weaponId, nweaponId and
    ''' weaponCount, two bytes each, in BitConverter's byte order. Example: a count of 2 means 2 +
    ''' 2*6 = 14 bytes, with the second record at offset 8. A missing file returns Nothing.
    ''' </summary>
    Public Function ReadRocketTable(ByVal RocketTableFilePath As String) As F4Structs.RocketClassDataType()
        '*******************************************
        ' Read the rkt file table
        ' Start by opening a stream
        '*******************************************
        If Not System.IO.File.Exists(RocketTableFilePath) Then Return Nothing
        Dim rktfilestream As New FileStream(RocketTableFilePath, FileMode.Open, FileAccess.Read)
        Dim rktdata(CType(rktfilestream.Length, Integer)) As Byte
        rktfilestream.Read(rktdata, 0, CType(rktfilestream.Length, Integer))
        rktfilestream.Close()
        Dim arrayp As Integer = 0
        Dim Rocket_entries As Short = BitConverter.ToInt16(rktdata, arrayp)
        arrayp += 2
        ' A count of zero gives an empty array (upper bound -1), and the loop is skipped.
        Dim RocketDataTable(Rocket_entries - 1) As F4Structs.RocketClassDataType
        For count As Integer = 0 To Rocket_entries - 1
            Dim RKT As New F4Structs.RocketClassDataType
            RKT.weaponId = BitConverter.ToInt16(rktdata, arrayp)
            arrayp += 2
            RKT.nweaponId = BitConverter.ToInt16(rktdata, arrayp)
            arrayp += 2
            RKT.weaponCount = BitConverter.ToInt16(rktdata, arrayp)
            arrayp += 2
            RocketDataTable(count) = RKT
        Next count
        Return RocketDataTable
    End Function

    '###################################################
    ' Save Tyhe RocketClassDataType in FALCON4.RKT format
    '###################################################
    Public Function WriteFalconRKT(ByVal RKT As F4Structs.RocketClassDataType()) As Byte()
        Dim RKTdata As Byte() = New Byte(0) {}
        Dim arrayp As Integer = 0
        Dim templength As Byte()
        Dim temp As Byte()
        ' Length is an Integer, so GetBytes yields four bytes, and only the first two are copied.
        ' On a little-endian machine these are the low 16 bits of the count, the Int16 that
        ' ReadRocketTable reads back.
        templength = BitConverter.GetBytes(RKT.Length)
        Array.Resize(RKTdata, 2)
        Array.Copy(templength, 0, RKTdata, arrayp, 2)
        arrayp += 2
        ' Each record grows the buffer by its own size; for example, three entries give 2 + 3*6 =
        ' 20 bytes.
        For count As Integer = 0 To RKT.Length - 1
            temp = WriteRKT(RKT(count))
            Array.Resize(RKTdata, RKTdata.Length + temp.Length)
            Array.Copy(temp, 0, RKTdata, arrayp, temp.Length)
            arrayp += temp.Length
        Next
        Return RKTdata
    End Function

   
    '###################################################
    ' Save The RocketClassDataType  FALCON4.RKT Format
    '###################################################
    Public Function WriteRKT(ByVal RKT As F4Structs.RocketClassDataType) As Byte()
        Dim RKTdata As Byte() = New Byte(0) {}
        Dim arrayp As Integer = 0
        Dim temp As Byte()

        ' Fields go out in the same order ReadRocketTable reads them.
        temp = BitConverter.GetBytes(RKT.weaponId)
        Array.Resize(RKTdata, 2)
        Array.Copy(temp, 0, RKTdata, arrayp, 2)
        arrayp += 2

        temp = BitConverter.GetBytes(RKT.nweaponId)
        Array.Resize(RKTdata, RKTdata.Length + 2)
        Array.Copy(temp, 0, RKTdata, arrayp, 2)
        arrayp += 2


        temp = BitConverter.GetBytes(RKT.weaponCount)
        Array.Resize(RKTdata, RKTdata.Length + 2)
        Array.Copy(temp, 0, RKTdata, arrayp, 2)
        arrayp += 2

        Return RKTdata
    End Function


    '###################################################
    ' Read the RocketClassDataType table from xml format
    '###################################################
    Public Function ReadXmlRKT(ByVal RocketTableFilePath As String) As F4Structs.RocketClassDataType()
        ' A missing file yields Nothing. An existing file without RKT elements yields an empty
        ' array.
        If Not System.IO.File.Exists(RocketTableFilePath) Then Return Nothing
        Dim RocketDataTable(-1) As F4Structs.RocketClassDataType
        Dim RocketDataTableEntryNumber As Integer
        Dim fieldValue As String
        Using xmlReader As XmlReader = XmlReader.Create(RocketTableFilePath)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While xmlReader.NodeType = XmlNodeType.Element OrElse xmlReader.Read()
                If xmlReader.IsStartElement Then
                    If (xmlReader.Name = "RKTRecords") Then
                    ElseIf xmlReader.Name = "RKT" Then
                        ' Entries are appended in document order; Num is not used to place
                        ' them.
                        RocketDataTableEntryNumber += 1
                        ReDim Preserve RocketDataTable(RocketDataTableEntryNumber - 1)
                    End If
                End If
                ' For every element, the node after its start tag supplies the value. Only the
                ' three field names below use it, so values read for RKTRecords or RKT are
                ' discarded. Field elements write into the most recently appended entry, so each
                ' one must follow an RKT start tag.
                If (xmlReader.NodeType = XmlNodeType.Element) Then
                    Dim fieldName = xmlReader.Name
                    xmlReader.Read()
                    ' Empty text, or text containing a line break, counts as no value.
                    fieldValue = If(String.IsNullOrEmpty(xmlReader.Value) OrElse xmlReader.Value.Contains(Environment.NewLine), "", xmlReader.Value)

                    ' Non-numeric text is skipped, leaving the field unchanged. Numeric text is
                    ' converted to the field type implicitly under the thread culture.
                    If fieldName = "RocketPodIdx" AndAlso IsNumeric(fieldValue) Then
                        RocketDataTable(RocketDataTableEntryNumber - 1).weaponId = fieldValue
                    End If
                    If fieldName = "RocketWpnIdx" AndAlso IsNumeric(fieldValue) Then
                        RocketDataTable(RocketDataTableEntryNumber - 1).nweaponId = fieldValue
                    End If
                    If fieldName = "RocketCount" AndAlso IsNumeric(fieldValue) Then
                        RocketDataTable(RocketDataTableEntryNumber - 1).weaponCount = fieldValue
                    End If
                    
                End If
            End While
        End Using
        Return RocketDataTable
    End Function

    ''' <summary>
    ''' Writes the table to &lt;name&gt;_Temp.xml beside fName, then replaces fName with a copy of
    ''' it and deletes the temporary file. Returns True whenever it reaches the end; I/O failures
    ''' surface as exceptions.
    ''' </summary>
    Public Function WriteXmlRKT(ByVal RocketDataTable As F4Structs.RocketClassDataType(), ByVal fName As String) As Boolean
        If RocketDataTable Is Nothing Then Return False
        Dim tempFile As String
        tempFile = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(fName), Path.GetFileNameWithoutExtension(fName) & "_Temp.xml")
        If System.IO.File.Exists(tempFile) Then System.IO.File.Delete(tempFile)
        If Not (System.IO.File.Exists(tempFile)) Then

            '************************************************************
            ' Create the settings for the writer object
            '************************************************************
            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Indent = True
            settings.IndentChars = ("    ")
            Dim writer As XmlWriter = XmlWriter.Create(tempFile, settings)
            writer.WriteStartDocument()
            writer.WriteStartElement("RKTRecords")

            '************************************************************
            ' Write the elements
            '************************************************************
            For i As Integer = 0 To RocketDataTable.Length - 1

                writer.WriteStartElement("RKT")
                ' Num records the array index, but ReadXmlRKT places entries by document order, so
                ' reordering RKT elements reorders the table.
                writer.WriteAttributeString("Num", i)
                writer.WriteElementString("RocketPodIdx", RocketDataTable(i).weaponId.ToString)
                writer.WriteElementString("RocketWpnIdx", RocketDataTable(i).nweaponId.ToString)
                writer.WriteElementString("RocketCount", RocketDataTable(i).weaponCount.ToString)
                writer.WriteEndElement()

            Next

            writer.WriteEndDocument()
            ' Closing flushes the writer and releases the file before AppendText reopens it.
            writer.Close()
            writer = Nothing

            '************************************************************
            ' Append a new line to the end
            '************************************************************
            Using sw As StreamWriter = File.AppendText(tempFile)
                sw.WriteLine("")
            End Using
        End If

        ' Replace the target file
        If System.IO.File.Exists(fName) Then System.IO.File.Delete(fName)
        ' fName is deleted before the copy, so if Copy fails the temporary file is the only copy
        ' left.
        System.IO.File.Copy(tempFile, fName)
        If System.IO.File.Exists(tempFile) Then System.IO.File.Delete(tempFile)
        Return True
    End Function

End Class
