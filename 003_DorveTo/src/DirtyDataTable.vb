' Loads and saves an array of dirty-data records, each holding only a priority, as either an XML
' file or a packed binary file. LoadDDP chooses the file and format by falling back from the given
' path to a default directory and from XML to binary. It reports the format it actually read
' through its ByRef flag, and SaveDDP takes the same flag to write back in that format. The binary
' layout is a two-byte record count followed by four priority bytes per record, assembled by
' WriteFalconDDP from WriteDDP's per-record bytes. The XML layout has DDP elements under a
' DDPRecords root, each with a Priority child.
Imports System.Xml

Public Class DirtyDataTable


    ''' <summary>
    ''' Tries up to four candidate paths in turn and returns Nothing when none exists, so callers
    ''' must check the result. Because ReadXml is ByRef, it ends up False whenever a binary file was
    ''' loaded, so a later SaveDDP with the same flag writes binary.
    ''' </summary>
    Public Function LoadDDP(ByVal DefaultDir As String, ByVal fName As String, ByRef ReadXml As Boolean) As F4Structs.DirtyDataClassType()
        Dim DDP() As F4Structs.DirtyDataClassType = Nothing

        If ReadXml = True Then
            'prefer xml
            If System.IO.File.Exists(fName) = True Then
                DDP = ReadXmlDDP(fName)
            Else
                ' Lowercasing first lets the replace match the XML name whatever its case, e.g.
                ' "C:\Data\Falcon4_DDP.xml" becomes "c:\data\falcon4.ddp". A name without
                ' falcon4_ddp.xml is unchanged, so the same missing path is simply checked again.
                fName = LCase(fName)
                fName = fName.Replace("falcon4_ddp.xml", "falcon4.ddp") 'might just be falcon4.ddp
                If System.IO.File.Exists(fName) = True Then
                    DDP = ReadFalconDDP(fName) 'read falcon file
                    ReadXml = False 'false now as default to falcon
                Else
                    'Nothing found, check for Default
                    fName = DefaultDir & "falcon4_ddp.xml"
                    ' DefaultDir is joined to the file name by plain concatenation, so it must
                    ' already end with a path separator.
                    If System.IO.File.Exists(fName) = True Then
                        DDP = ReadXmlDDP(fName)
                    Else
                        fName = LCase(fName)
                        fName = fName.Replace("falcon4_ddp.xml", "falcon4.ddp") 'might just be falcon4.ddp
                        If System.IO.File.Exists(fName) = True Then
                            DDP = ReadFalconDDP(fName) 'read falcon file
                            ReadXml = False 'false now as default to falcon
                        End If
                        'NOTHING!
                    End If
                End If
            End If
        Else
            'prefer falcon
            If System.IO.File.Exists(fName) = True Then
                DDP = ReadFalconDDP(fName)
            Else
                'Nothing found, check for Default
                fName = DefaultDir & "falcon4.ddp"
                If System.IO.File.Exists(fName) = True Then
                    DDP = ReadFalconDDP(fName)
                End If
            End If
        End If

        Return DDP
    End Function

    Public Function SaveDDP(ByVal DirtyDataEntries() As F4Structs.DirtyDataClassType, ByVal fName As String, ByRef ReadXml As Boolean) As Boolean
        Dim bOK As Boolean = False

        ' A Nothing array is refused here before WriteFalconDDP, which reads DDP.Length.
        If IsNothing(DirtyDataEntries) Then Return False

        If ReadXml = True Then
            bOK = WriteXmlDDP(DirtyDataEntries, fName)
        Else
            Dim DDPData() As Byte = WriteFalconDDP(DirtyDataEntries)
            Try
                ' FileMode.Create truncates an existing file, so a shorter array leaves no stale
                ' records behind; any IO failure inside the Try becomes a False result.
                Using s As System.IO.FileStream = New System.IO.FileStream(fName, IO.FileMode.Create)
                    s.Write(DDPData, 0, DDPData.Length)
                    s.Close()
                    bOK = True
                End Using
            Catch ex As Exception
                bOK = False
            End Try
        End If

        Return bOK
    End Function

    Public Function ReadFalconDDP(ByVal DDPFilePath As String) As F4Structs.DirtyDataClassType()
        If System.IO.File.Exists(DDPFilePath) = False Then Return Nothing

        Dim fs As New System.IO.FileStream(DDPFilePath, IO.FileMode.Open, IO.FileAccess.Read)
        Dim bin(fs.Length) As Byte 'declare array size. 0 based.
        fs.Read(bin, 0, fs.Length)
        fs.Close()

        Dim binPOS As Integer = 0
        ' The count is an Int16 at offset 0, followed by that many Int32 priorities from offset 2,
        ' in BitConverter's machine byte order. Example: a count of 3 puts priorities at offsets
        ' 2, 6 and 10. A count of 0 gives an empty array through ReDim ddps(-1).
        Dim numOffsets = BitConverter.ToInt16(bin, 0)
        binPOS += 2
        Dim ddps As F4Structs.DirtyDataClassType()
        ReDim ddps(numOffsets - 1)

        For i As Integer = 0 To numOffsets - 1
            Dim ddp As New F4Structs.DirtyDataClassType 'initialize
            ddp.Priority = BitConverter.ToInt32(bin, binPOS)
            binPOS += 4
            ddps(i) = ddp
        Next

        Return ddps

    End Function

    Public Function WriteFalconDDP(ByVal DDP() As F4Structs.DirtyDataClassType) As Byte()

        Dim W_DDP(0) As Byte 'initialize
        Dim bWriterPOS As Integer = 0
        Dim countBytes As Byte()
        Dim b_temp() As Byte

        ' DDP.Length is an Int32, but only its first two bytes are copied, matching the Int16 the
        ' reader takes. On little-endian machines these are the low bytes. Example: 3 records give
        ' 2 + 3×4 = 14 bytes.
        countBytes = BitConverter.GetBytes(DDP.Length) 'number of records
        Array.Resize(W_DDP, 2)
        Array.Copy(countBytes, 0, W_DDP, bWriterPOS, 2)
        bWriterPOS += 2

        For i = 0 To DDP.Length - 1
            b_temp = WriteDDP(DDP(i))
            ' The array grows by exactly each record's size, so bWriterPOS always equals the old
            ' length and each copy lands at the end.
            Array.Resize(W_DDP, W_DDP.Length + b_temp.Length)
            Array.Copy(b_temp, 0, W_DDP, bWriterPOS, b_temp.Length)
            bWriterPOS += b_temp.Length
        Next

        Return W_DDP
    End Function

    ''' <summary>
    ''' Copies four bytes of Priority's BitConverter form, the same size ReadFalconDDP reads back
    ''' per record; WriteFalconDDP appends these blocks in array order.
    ''' </summary>
    Public Function WriteDDP(ByVal DDP As F4Structs.DirtyDataClassType) As Byte()
        Dim W_DDP(0) As Byte 'initialize
        Dim bWriterPOS As Integer = 0
        Dim b_temp() As Byte

        b_temp = BitConverter.GetBytes(DDP.Priority) 'priority
        Array.Resize(W_DDP, 4)
        Array.Copy(b_temp, 0, W_DDP, bWriterPOS, 4)
        bWriterPOS += 4

        Return W_DDP
    End Function

    Public Function ReadXmlDDP(ByVal DDPFilePath As String) As F4Structs.DirtyDataClassType()
        If System.IO.File.Exists(DDPFilePath) = False Then Return Nothing

        ' Starting empty means a file with no DDP elements returns an empty array rather than
        ' Nothing.
        Dim DDPRecord() As F4Structs.DirtyDataClassType = {}
        Dim NodeVal As String
        Dim intNumDDP As Integer
        'Loop through the xml file
        Using DDPReader As XmlReader = XmlReader.Create(DDPFilePath)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            Do While DDPReader.NodeType = XmlNodeType.Element OrElse DDPReader.Read()
                If DDPReader.IsStartElement Then
                    If Not DDPReader.Name = "DDPRecords" Then
                        ' Each DDP start tag adds one default record. Later Priority values fill
                        ' the most recent one, so fields attach to their enclosing DDP purely by
                        ' document order.
                        If DDPReader.Name = "DDP" Then
                            'Increment the record number
                            intNumDDP += 1
                            'Resize!
                            ReDim Preserve DDPRecord(intNumDDP - 1)
                        End If
                    End If
                End If
                If DDPReader.NodeType = XmlNodeType.Element Then
                    'Get the name of the node
                    Dim NodeName As String = DDPReader.Name
                    'Read to the value node that comes after
                    DDPReader.Read()
                    'Ensure that the value is something
                    If String.IsNullOrEmpty(DDPReader.Value) OrElse DDPReader.Value.Contains(Environment.NewLine) Then
                        ' After a parent element such as DDP, the next node is indentation
                        ' whitespace that contains a newline, so it counts as no value.
                        NodeVal = ""
                    Else
                        NodeVal = DDPReader.Value
                    End If
                    'Determine the type of value we have..
                    If NodeName = "Priority" Then
                        If IsNumeric(NodeVal) = True Then
                            ' IsNumeric guards the implicit string conversion; a non-numeric
                            ' Priority leaves the record's default value.
                            DDPRecord(intNumDDP - 1).Priority = NodeVal
                        End If
                    End If
                End If
            Loop
        End Using

        Return DDPRecord
    End Function

    Public Function WriteXmlDDP(ByVal DirtyDataEntries() As F4Structs.DirtyDataClassType, ByVal fName As String) As Boolean
        If DirtyDataEntries Is Nothing = True Then Return False

        ' Writes to a sibling file first, e.g. "falcon4_ddp.xml" becomes "falcon4_ddp_Temp.xml" in
        ' the same folder, and only afterwards replaces the target by copying.
        Dim TempFileName As String = IO.Path.Combine(IO.Path.GetDirectoryName(fName), IO.Path.GetFileNameWithoutExtension(fName) & "_Temp.xml")
        If System.IO.File.Exists(TempFileName) = True Then System.IO.File.Delete(TempFileName)
        If System.IO.File.Exists(TempFileName) = False Then
            'The Writer Settings
            Dim XMLSettings As New System.Xml.XmlWriterSettings
            XMLSettings.Indent = True
            XMLSettings.IndentChars = "    "
            'The XMLWriter
            Dim XMLWriter As XmlWriter = XmlWriter.Create(TempFileName, XMLSettings)
            'The XMLDocument
            XMLWriter.WriteStartDocument()
            'The XMLHeader
            XMLWriter.WriteStartElement("DDPRecords") '<--- root
            For i As Integer = 0 To DirtyDataEntries.Length - 1
                XMLWriter.WriteStartElement("DDP")
                ' Num records the array index, but ReadXmlDDP ignores it and relies on element
                ' order.
                XMLWriter.WriteAttributeString("Num", i)
                'Priority
                XMLWriter.WriteElementString("Priority", DirtyDataEntries(i).Priority.ToString)
                'End Record
                XMLWriter.WriteEndElement() '<--- End record
            Next
            ' WriteEndDocument also closes the still-open DDPRecords root.
            XMLWriter.WriteEndDocument()
            XMLWriter.Close()
            XMLWriter = Nothing 'Release
            'Force a CRLF at end of temp file
            Using sWriter As System.IO.StreamWriter = System.IO.File.AppendText(TempFileName)
                sWriter.WriteLine("")
            End Using 'file is closed...disposed..
        End If

        ' File.Copy without the overwrite flag fails if the target exists, hence this deletion
        ' first.
        If System.IO.File.Exists(fName) = True Then
            System.IO.File.Delete(fName)
        End If

        System.IO.File.Copy(TempFileName, fName)

        'cleanup
        If System.IO.File.Exists(TempFileName) = True Then
            System.IO.File.Delete(TempFileName)
        End If

        ' Every path that completes returns True; file errors reach the caller as exceptions.
        Return True
    End Function

End Class
