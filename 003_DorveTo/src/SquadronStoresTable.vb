''' <summary>
''' Loads and saves a table of squadron store records, each holding one byte per weapon type,
''' optional per-weapon flags, and the infiniteAG, infiniteAA and infiniteGun bytes. The table can
''' come from a packed binary file or from an XML file. LoadSSD picks the file and the reader and
''' reports the chosen format through its ByRef ReadXml argument, so a later SaveSSD call with the
''' same flag writes the same format back. MinorPart and Build must be set before any read, because
''' every reader sizes each record's arrays from them. The file also holds TaskForce, which extends
''' Unit's byte-stream constructor with two more bytes and version-dependent padding.
''' </summary>
Public Class SquadronStoresTable

    Private L As New CampLib
    ''' <summary>
    ''' Defaults to 0, so until it is set the readers use the older MAXIMUM_WEAPTYPES width.
    ''' </summary>
    Private m_MinorPart As Integer
    Public Property MinorPart() As Integer
        Get
            Return m_MinorPart
        End Get
        Set(ByVal value As Integer)
            m_MinorPart = value
        End Set
    End Property
    ''' <summary>
    ''' Both thresholds must hold together, so a Build of 17837 or more with MinorPart below 34
    ''' still gives the older width.
    ''' </summary>
    Private m_Build As Integer
    Public Property Build() As Integer
        Get
            Return m_Build
        End Get
        Set(ByVal value As Integer)
            m_Build = value
        End Set
    End Property

    ''' <summary>
    ''' Tries candidates in order and returns Nothing if none exists. When ReadXml is True it sets
    ''' ReadXml to False whenever it falls back to a binary file. fName is ByVal, so ReadXml is the
    ''' only way the caller learns which format was read.
    ''' </summary>
    Public Function LoadSSD(ByVal DefaultDir As String, ByVal fName As String, ByRef ReadXml As Boolean) As F4Structs.SquadronStoresDataType()
        Dim SquadronStoresData() As F4Structs.SquadronStoresDataType = Nothing
        If ReadXml Then
            If System.IO.File.Exists(fName) Then
                ' The DOM reader is used here, so records are placed by their Num attribute rather
                ' than by document order.
                SquadronStoresData = ReadXmlSSD_DOM(fName)
            Else
                ' The whole path is lowercased so the case-sensitive Replace matches the standard
                ' name whatever its case. Example: Data\Falcon4_SSD.xml becomes data\falcon4.ssd.
                ' A name other than falcon4_ssd.xml is left unchanged and is tested again.
                fName = LCase(fName)
                fName = fName.Replace("falcon4_ssd.xml", "falcon4.ssd")
                If System.IO.File.Exists(fName) Then
                    SquadronStoresData = ReadSquadStoresTable(fName)
                    ReadXml = False
                Else
                    ' DefaultDir is concatenated directly, so it must end with a path separator.
                    fName = DefaultDir & "falcon4_ssd.xml"
                    If System.IO.File.Exists(fName) Then
                        SquadronStoresData = ReadXmlSSD_DOM(fName)
                    Else
                        fName = LCase(fName)
                        fName = fName.Replace("falcon4_ssd.xml", "falcon4.ssd")
                        If System.IO.File.Exists(fName) Then
                            SquadronStoresData = ReadSquadStoresTable(fName)
                            ReadXml = False
                        End If
                    End If
                End If
            End If
        Else
            ' In binary mode ReadXml is never changed, even when the DefaultDir copy is used.
            If System.IO.File.Exists(fName) Then
                SquadronStoresData = ReadSquadStoresTable(fName)
            Else
                fName = DefaultDir & "falcon4.ssd"
                If System.IO.File.Exists(fName) Then
                    SquadronStoresData = ReadSquadStoresTable(fName)
                End If
            End If
        End If
        Return SquadronStoresData
    End Function
    ''' <summary>
    ''' Returns False for a Nothing table. Binary file errors are caught and also give False, while
    ''' XML file errors propagate from WriteXmlSSD. ReadXml is only read here, never changed.
    ''' </summary>
    Public Function SaveSSD(ByVal SquadronStoresDataTable As F4Structs.SquadronStoresDataType(), ByVal fName As String, ByRef ReadXml As Boolean) As Boolean
        Dim blnSaved As Boolean = False
        If IsNothing(SquadronStoresDataTable) Then
            Return False
        End If
        If ReadXml Then
            blnSaved = WriteXmlSSD(SquadronStoresDataTable, fName)
        Else
            ' Packing runs outside the Try, so an exception while building the bytes propagates.
            ' Only opening and writing the file are turned into a False result.
            Dim bytes() As Byte = WriteFalconSSD(SquadronStoresDataTable)
            Try
                ' FileMode.Create truncates an existing file, so a shorter table leaves no bytes
                ' of the old one behind.
                Using ssdStream As New System.IO.FileStream(fName, IO.FileMode.Create)
                    ssdStream.Write(bytes, 0, bytes.Length)
                    ssdStream.Close()
                    blnSaved = True
                End Using
            Catch ex As Exception
                blnSaved = False
            End Try
        End If
        Return blnSaved
    End Function

    ''' <summary>
    ''' Binary layout: a little-endian Int16 record count, then per record MAXIMUM_WEAPTYPES store
    ''' bytes (MAXIMUM_WEAPTYPES_NEW when MinorPart >= 34 and Build >= 17837, as in the XML readers)
    ''' followed by the infiniteAG, infiniteAA and infiniteGun bytes. With count 2 the file is
    ''' 2 + 2 * (MAXIMUM_WEAPTYPES + 3) bytes. Flags are not part of this format.
    ''' </summary>
    Public Function ReadSquadStoresTable(ByVal SquadStoresTableFilePath As String) As F4Structs.SquadronStoresDataType()
        If Not IO.File.Exists(SquadStoresTableFilePath) Then
            Return Nothing
        End If
        Dim ssdStream As IO.FileStream = New IO.FileStream(SquadStoresTableFilePath, IO.FileMode.Open, IO.FileAccess.Read)
        ' Dim takes an upper bound, so the buffer holds one byte more than the file, and that last
        ' byte stays zero.
        Dim bytearray(ssdStream.Length) As Byte
        ssdStream.Read(bytearray, 0, ssdStream.Length)

        ssdStream.Close()
        Dim offset As Integer = 0
        Dim i As Integer
        Dim SSDs As Int16
        ' The count is read as a signed Int16 at offset 0. A count of 0 gives an empty array with
        ' upper bound -1, and the record loop does not run.
        SSDs = BitConverter.ToInt16(bytearray, offset)
        offset += 2

        Dim SSDtable(SSDs - 1) As F4Structs.SquadronStoresDataType
        Dim WeaponCount As Integer = L.MAXIMUM_WEAPTYPES
        ' The width is chosen once for the whole file, so every record is read as the same number
        ' of bytes.
        If m_MinorPart >= 34 And m_Build >= 17837 Then WeaponCount = L.MAXIMUM_WEAPTYPES_NEW
        For j As Integer = 0 To SSDs - 1
            Dim SSD As F4Structs.SquadronStoresDataType
            SSD = New F4Structs.SquadronStoresDataType
            ' ReDim Preserve on the new record's unset Stores creates a zero-filled array. flags
            ' is left unset for binary-loaded records, and WriteXmlSSD later allocates it.
            ReDim Preserve SSD.Stores(WeaponCount - 1)
            For i = 0 To WeaponCount - 1
                SSD.Stores(i) = bytearray(offset)
                offset += 1
            Next
            SSD.infiniteAG = bytearray(offset)
            offset += 1
            SSD.infiniteAA = bytearray(offset)
            offset += 1
            SSD.infiniteGun = bytearray(offset)
            offset += 1
            ' offset carries on from one record to the next without realignment, so the records
            ' sit back to back.
            SSDtable(j) = SSD
        Next
        Return SSDtable
    End Function
    ''' <summary>
    ''' Packs the table in the layout ReadSquadStoresTable reads. SSD.Length is an Int32, so
    ''' GetBytes yields four bytes, and only the first two are copied. Example: 300 records give the
    ''' bytes 2C 01. Each record's size comes from its own Stores length, not from MinorPart or
    ''' Build.
    ''' </summary>
    Public Function WriteFalconSSD(ByVal SSD As F4Structs.SquadronStoresDataType()) As Byte()
        ' The one-byte array is widened to two here to hold the count before any record is
        ' appended.
        Dim bytes As Byte() = New Byte(0) {}
        Dim offset As Integer = 0
        Dim ssdBytes() As Byte

        Dim c() As Byte = BitConverter.GetBytes(SSD.Length)
        ReDim Preserve bytes(1)
        Array.Copy(c, 0, bytes, offset, 2)
        offset += 2
        For x As Integer = 0 To SSD.Length - 1
            ssdBytes = WriteSSD(SSD(x))
            ' Each record's bytes are appended by growing the array by exactly their length, so
            ' offset always equals the old length.
            ReDim Preserve bytes(bytes.Length + ssdBytes.Length - 1)
            Array.Copy(ssdBytes, 0, bytes, offset, ssdBytes.Length)
            offset += ssdBytes.Length
        Next
        Return bytes
    End Function
    ''' <summary>
    ''' Emits the Stores bytes in index order and then the three infinite bytes, so the result is
    ''' Stores.Length + 3 bytes. Example: two stores give five bytes. The flags are not written.
    ''' </summary>
    Public Function WriteSSD(ByVal SSD As F4Structs.SquadronStoresDataType) As Byte()
        Dim bytes() As Byte = New Byte(0) {}
        Dim offset As Integer = 0
        ' ReDim to upper bound -1 empties the array. Each later ReDim with upper bound
        ' bytes.Length then adds exactly one slot.
        ReDim Preserve bytes(-1)
        For C As Integer = 0 To SSD.Stores.Length - 1
            ReDim Preserve bytes(bytes.Length)
            bytes(offset) = SSD.Stores(C)
            offset += 1
        Next
        ReDim Preserve bytes(bytes.Length)
        bytes(offset) = SSD.infiniteAG
        offset += 1
        ReDim Preserve bytes(bytes.Length)
        bytes(offset) = SSD.infiniteAA
        offset += 1
        ReDim Preserve bytes(bytes.Length)
        bytes(offset) = SSD.infiniteGun
        offset += 1
        Return bytes
    End Function

    ''' <summary>
    ''' Sizes the table by the number of SSD nodes and fills each record at the index given by its
    ''' Num attribute. Num values must therefore lie in 0 to count-1, which WriteXmlSSD guarantees
    ''' by numbering records in order. Entries missing from the XML stay 0, which matches the
    ''' writer's omission of zero stores and flags.
    ''' </summary>
    Public Function ReadXmlSSD_DOM(ByVal fName As String) As F4Structs.SquadronStoresDataType()
        If Not IO.File.Exists(fName) Then
            Return Nothing
        End If
        Dim AllSSD() As F4Structs.SquadronStoresDataType = New F4Structs.SquadronStoresDataType() {}
        Dim SSdnum, i As Integer
        Dim s As String
        Dim nList As Xml.XmlNodeList
        Dim nNode As Xml.XmlNode
        Dim doc As New System.Xml.XmlDocument
        doc.Load(fName)

        nList = doc.SelectNodes("/SSDRecords/SSD")
        SSdnum = nList.Count
        ' With no SSD nodes this gives upper bound -1, and an empty array is returned.
        ReDim Preserve AllSSD(SSdnum - 1)
        ' All records get their arrays before parsing, so a node may fill any index whatever its
        ' position in the file.
        For n As Integer = 0 To AllSSD.Length - 1
            If m_MinorPart >= 34 And m_Build >= 17837 Then
                ReDim Preserve AllSSD(n).Stores(L.MAXIMUM_WEAPTYPES_NEW - 1)
                ReDim Preserve AllSSD(n).flags(L.MAXIMUM_WEAPTYPES_NEW - 1)
            Else
                ReDim Preserve AllSSD(n).Stores(L.MAXIMUM_WEAPTYPES - 1)
                ReDim Preserve AllSSD(n).flags(L.MAXIMUM_WEAPTYPES - 1)
            End If
        Next

        Dim WeaponCount As Integer
        If m_MinorPart >= 34 And m_Build >= 17837 Then
            WeaponCount = L.MAXIMUM_WEAPTYPES_NEW
        Else
            WeaponCount = L.MAXIMUM_WEAPTYPES
        End If

        For Each nNode In nList
            ' Num is a string used directly as an array index through implicit conversion. A
            ' non-numeric value throws, and a missing attribute leaves GetNamedItem returning
            ' Nothing.
            Dim TmpSSDnum As String = nNode.Attributes.GetNamedItem("Num").Value
            Dim ws, wf As Integer
            ' ws and wf keep the index of the last match, and the next search starts there. This
            ' relies on ascending element order, as the writer produces. Example: after
            ' WpnStores_3, the search for WpnStores_7 starts at 3. An element whose index is below
            ' the last match is not found.
            ws = 0 : wf = 0
            For v As Integer = 0 To nNode.ChildNodes.Count - 1
                ' InStr only screens the name. The inner loop needs an exact name with an index
                ' below WeaponCount, so WpnStores_ entries outside the current width are ignored.
                If InStr(nNode.ChildNodes(v).Name, "WpnStores_") > 0 Then
                    For i = ws To WeaponCount - 1
                        If nNode.ChildNodes(v).Name = "WpnStores_" & i Then
                            s = nNode.ChildNodes.Item(v).InnerText
                            ' Non-numeric text is skipped, leaving 0. CByte throws for numbers
                            ' outside 0 to 255, such as 300.
                            If IsNumeric(s) Then
                                AllSSD(TmpSSDnum).Stores(i) = CByte(s)
                                ws = i
                                Exit For
                            End If
                        End If
                    Next
                End If
                If InStr(nNode.ChildNodes(v).Name, "WpnFlags_") > 0 Then
                    For i = wf To WeaponCount - 1
                        If nNode.ChildNodes(v).Name = "WpnFlags_" & i Then
                            s = nNode.ChildNodes.Item(v).InnerText
                            If IsNumeric(s) Then
                                AllSSD(TmpSSDnum).flags(i) = CByte(s)
                                wf = i
                                Exit For
                            End If
                        End If
                    Next
                End If
                ' A repeated InfiniteAG, InfiniteAA or InfiniteGun element overwrites the earlier
                ' value.
                If nNode.ChildNodes(v).Name = "InfiniteAG" Then
                    s = nNode.ChildNodes.Item(v).InnerText
                    If IsNumeric(s) Then
                        AllSSD(TmpSSDnum).infiniteAG = CByte(s)
                    End If
                End If
                If nNode.ChildNodes(v).Name = "InfiniteAA" Then
                    s = nNode.ChildNodes.Item(v).InnerText
                    If IsNumeric(s) Then
                        AllSSD(TmpSSDnum).infiniteAA = CByte(s)
                    End If
                End If
                If nNode.ChildNodes(v).Name = "InfiniteGun" Then
                    s = nNode.ChildNodes.Item(v).InnerText
                    If IsNumeric(s) Then
                        AllSSD(TmpSSDnum).infiniteGun = CByte(s)
                    End If
                End If
            Next
        Next

        Return AllSSD
    End Function

    ''' <summary>
    ''' Uses the same parse as ReadXmlSSD_DOM but writes every SSD node into one record, ignoring
    ''' Num. A later node overwrites the fields it contains, while fields it lacks keep the earlier
    ''' values. It returns Nothing when the file is missing.
    ''' </summary>
    Public Function ReadXmlSSD_DOM_Single(ByVal fName As String) As F4Structs.SquadronStoresDataType
        If Not IO.File.Exists(fName) Then
            Return Nothing
        End If
        Dim AllSSD As New F4Structs.SquadronStoresDataType
        ' Both arrays start unset so the ReDim below creates zero-filled arrays of the chosen
        ' width.
        AllSSD.Stores = Nothing
        AllSSD.flags = Nothing
        Dim i As Integer
        Dim s As String
        Dim nList As Xml.XmlNodeList
        Dim nNode As Xml.XmlNode
        Dim doc As New System.Xml.XmlDocument
        doc.Load(fName)

        nList = doc.SelectNodes("/SSDRecords/SSD")
        If m_MinorPart >= 34 And m_Build >= 17837 Then
            ReDim Preserve AllSSD.Stores(L.MAXIMUM_WEAPTYPES_NEW - 1)
            ReDim Preserve AllSSD.flags(L.MAXIMUM_WEAPTYPES_NEW - 1)
        Else
            ReDim Preserve AllSSD.Stores(L.MAXIMUM_WEAPTYPES - 1)
            ReDim Preserve AllSSD.flags(L.MAXIMUM_WEAPTYPES - 1)
        End If

        Dim WeaponCount As Integer
        If m_MinorPart >= 34 And m_Build >= 17837 Then
            WeaponCount = L.MAXIMUM_WEAPTYPES_NEW
        Else
            WeaponCount = L.MAXIMUM_WEAPTYPES
        End If

        For Each nNode In nList
            Dim TmpSSDnum As String = nNode.Attributes.GetNamedItem("Num").Value
            Dim ws, wf As Integer
            ws = 0 : wf = 0
            For v As Integer = 0 To nNode.ChildNodes.Count - 1
                If InStr(nNode.ChildNodes(v).Name, "WpnStores_") > 0 Then
                    For i = ws To WeaponCount - 1
                        If nNode.ChildNodes(v).Name = "WpnStores_" & i Then
                            s = nNode.ChildNodes.Item(v).InnerText
                            If IsNumeric(s) Then
                                AllSSD.Stores(i) = CByte(s)
                                ws = i
                                Exit For
                            End If
                        End If
                    Next
                End If
                If InStr(nNode.ChildNodes(v).Name, "WpnFlags_") > 0 Then
                    For i = wf To WeaponCount - 1
                        If nNode.ChildNodes(v).Name = "WpnFlags_" & i Then
                            s = nNode.ChildNodes.Item(v).InnerText
                            If IsNumeric(s) Then
                                AllSSD.flags(i) = CByte(s)
                                wf = i
                                Exit For
                            End If
                        End If
                    Next
                End If
                If nNode.ChildNodes(v).Name = "InfiniteAG" Then
                    s = nNode.ChildNodes.Item(v).InnerText
                    If IsNumeric(s) Then
                        AllSSD.infiniteAG = CByte(s)
                    End If
                End If
                If nNode.ChildNodes(v).Name = "InfiniteAA" Then
                    s = nNode.ChildNodes.Item(v).InnerText
                    If IsNumeric(s) Then
                        AllSSD.infiniteAA = CByte(s)
                    End If
                End If
                If nNode.ChildNodes(v).Name = "InfiniteGun" Then
                    s = nNode.ChildNodes.Item(v).InnerText
                    If IsNumeric(s) Then
                        AllSSD.infiniteGun = CByte(s)
                    End If
                End If
            Next
        Next

        Return AllSSD
    End Function

    ''' <summary>
    ''' A streaming reader that grows the table by one record at each SSD start element. Each child
    ''' value goes to the most recently created record, so document order decides the record index
    ''' and Num is ignored.
    ''' </summary>
    Public Function ReadXmlSSD(ByVal fName As String) As F4Structs.SquadronStoresDataType()
        If Not IO.File.Exists(fName) Then
            Return Nothing
        End If
        Dim AllSSD() As F4Structs.SquadronStoresDataType = New F4Structs.SquadronStoresDataType() {}
        Dim SSDCount As Integer
        Dim varName, varValue As String

        Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(fName)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While reader.NodeType = Xml.XmlNodeType.Element OrElse reader.Read()
                If reader.IsStartElement() Then
                    ' Read all branches and process each as required
                    If reader.Name <> "SSDRecords" Then
                        If reader.Name = "SSD" Then
                            SSDCount += 1
                            ' Each new record gets its Stores and flags arrays as soon as it is
                            ' created, so later child elements can index them.
                            ReDim Preserve AllSSD(SSDCount - 1)
                            If m_MinorPart >= 34 And m_Build >= 17837 Then
                                ReDim Preserve AllSSD(SSDCount - 1).Stores(L.MAXIMUM_WEAPTYPES_NEW - 1)
                                ReDim Preserve AllSSD(SSDCount - 1).flags(L.MAXIMUM_WEAPTYPES_NEW - 1)
                            Else
                                ReDim Preserve AllSSD(SSDCount - 1).Stores(L.MAXIMUM_WEAPTYPES - 1)
                                ReDim Preserve AllSSD(SSDCount - 1).flags(L.MAXIMUM_WEAPTYPES - 1)
                            End If
                        End If
                    End If
                End If

                If reader.NodeType = Xml.XmlNodeType.Element Then
                    ' The element's name is taken here, and the following Read moves to its
                    ' content.
                    varName = reader.Name 'get next node
                    reader.Read()
                    ' A text node yields its text. Newline whitespace after a container such as
                    ' SSD, or a following element with an empty Value, both yield "", which
                    ' IsNumeric rejects, so container elements store nothing.
                    varValue = If(String.IsNullOrEmpty(reader.Value) OrElse reader.Value.Contains(Environment.NewLine), "", reader.Value) 'get value
                    ''save value
                    Dim WeaponCount As Integer
                    If m_MinorPart >= 34 And m_Build >= 17837 Then
                        WeaponCount = L.MAXIMUM_WEAPTYPES_NEW
                    Else
                        WeaponCount = L.MAXIMUM_WEAPTYPES
                    End If
                    ' Every index is compared against the exact name, so at most one slot matches
                    ' and names beyond WeaponCount are dropped.
                    For i As Integer = 0 To WeaponCount - 1
                        If varName = "WpnStores_" & i Then
                            If IsNumeric(varValue) Then
                                AllSSD(SSDCount - 1).Stores(i) = CByte(varValue)
                            End If
                        End If
                    Next
                    For i As Integer = 0 To WeaponCount - 1
                        If varName = "WpnFlags_" & i Then
                            If IsNumeric(varValue) Then
                                AllSSD(SSDCount - 1).flags(i) = CByte(varValue)
                            End If
                        End If
                    Next
                    If varName = "InfiniteAG" Then
                        If IsNumeric(varValue) Then
                            AllSSD(SSDCount - 1).infiniteAG = CByte(varValue)
                        End If
                    End If
                    If varName = "InfiniteAA" Then
                        If IsNumeric(varValue) Then
                            AllSSD(SSDCount - 1).infiniteAA = CByte(varValue)
                        End If
                    End If
                    If varName = "InfiniteGun" Then
                        If IsNumeric(varValue) Then
                            AllSSD(SSDCount - 1).infiniteGun = CByte(varValue)
                        End If
                    End If
                End If
            End While
        End Using

        Return AllSSD
    End Function
    ''' <summary>
    ''' Writes to &lt;name&gt;_Temp.xml beside fName, then replaces fName with it. A temp file left
    ''' by an earlier save is deleted first, so the table is always written anew. File errors
    ''' propagate as exceptions; otherwise it returns True.
    ''' </summary>
    Public Function WriteXmlSSD(ByVal SquadronStoresDataTable As F4Structs.SquadronStoresDataType(), ByVal fName As String) As Boolean
        ' A Nothing table writes no file and returns False.
        If SquadronStoresDataTable Is Nothing Then
            Return False
        End If
        ' Example: a path ending in falcon4_ssd.xml gets a temp file named falcon4_ssd_Temp.xml in
        ' the same folder. A bare file name has an empty directory, so the temp file lands in the
        ' current directory.
        Dim fNameTemp As String = IO.Path.Combine(IO.Path.GetDirectoryName(fName), IO.Path.GetFileNameWithoutExtension(fName) & "_Temp.xml")
        If System.IO.File.Exists(fNameTemp) Then System.IO.File.Delete(fNameTemp)
        ' After the delete above the temp file is absent, so this block runs on each call that
        ' gets this far.
        If Not IO.File.Exists(fNameTemp) Then
            ' Create the settings for XmlWriter.
            Dim xmlWriterSettings As New Xml.XmlWriterSettings()
            xmlWriterSettings.Indent = True
            ' XmlWriter uses the four-spaces setting when indentation is turned on
            xmlWriterSettings.IndentChars = "    "
            ' Create the XmlWriter
            Dim xmlWriter As Xml.XmlWriter = Xml.XmlWriter.Create(fNameTemp, xmlWriterSettings)
            ' Write XML data.
            'add elements
            xmlWriter.WriteStartDocument()
            xmlWriter.WriteStartElement("SSDRecords")
            For s As Integer = 0 To SquadronStoresDataTable.Length - 1
                xmlWriter.WriteStartElement("SSD")
                ' Num is the array position, which ReadXmlSSD_DOM uses as the index on reload.
                xmlWriter.WriteAttributeString("Num", CStr(s))
                For z As Integer = 0 To SquadronStoresDataTable(s).Stores.Length - 1
                    ' A Byte in an If is True when it is nonzero, so zero stores are omitted, and
                    ' the readers restore them as 0.
                    If SquadronStoresDataTable(s).Stores(z) Then
                        xmlWriter.WriteElementString("WpnStores_" & CStr(z), SquadronStoresDataTable(s).Stores(z).ToString)
                    End If
                Next
                For z As Integer = 0 To SquadronStoresDataTable(s).Stores.Length - 1
                    ' Records loaded from the binary format have no flags array. One is allocated
                    ' here, zero-filled and as long as Stores, and because the array parameter
                    ' refers to the caller's array, the caller's records gain it too.
                    If SquadronStoresDataTable(s).flags Is Nothing Then
                        ReDim Preserve SquadronStoresDataTable(s).flags(SquadronStoresDataTable(s).Stores.Length - 1)
                    End If
                    ' A flag is written only when both the flag and its store are nonzero, so
                    ' flags on weapon types with no stores are dropped on save.
                    If SquadronStoresDataTable(s).flags(z) <> 0 And SquadronStoresDataTable(s).Stores(z) <> 0 Then
                        xmlWriter.WriteElementString("WpnFlags_" & CStr(z), SquadronStoresDataTable(s).flags(z).ToString)
                    End If
                Next
                ' The three infinite bytes are written even when 0, unlike stores and flags.
                xmlWriter.WriteElementString("InfiniteAG", SquadronStoresDataTable(s).infiniteAG.ToString)
                xmlWriter.WriteElementString("InfiniteAA", SquadronStoresDataTable(s).infiniteAA.ToString)
                xmlWriter.WriteElementString("InfiniteGun", SquadronStoresDataTable(s).infiniteGun.ToString)
                xmlWriter.WriteEndElement()
            Next
            xmlWriter.WriteEndDocument()
            ' Closing flushes the writer and releases the temp file before it is reopened for
            ' appending.
            xmlWriter.Close()
            xmlWriter = Nothing
            ' A trailing newline is appended after the closing tag.
            Using sw As IO.StreamWriter = IO.File.AppendText(fNameTemp)
                sw.WriteLine()
            End Using
        End If
        ' The target is deleted before the copy because File.Copy without overwrite fails on an
        ' existing file. Between these two steps no file exists at fName.
        If System.IO.File.Exists(fName) Then System.IO.File.Delete(fName)
        IO.File.Copy(fNameTemp, fName)
        If System.IO.File.Exists(fNameTemp) Then System.IO.File.Delete(fNameTemp)
        Return True
    End Function
End Class

''' <summary>
''' A Unit read from a byte buffer. The base constructor consumes Unit's fields and advances offset,
''' then orders and supply follow, and then the version padding. offset is ByRef so the caller
''' continues at the next object.
''' </summary>
Public Class TaskForce
    Inherits Unit
    Public orders As Byte
    Public supply As Byte

    ''' <summary>
    ''' Protected, so only derived types can create an instance without parsing bytes.
    ''' </summary>
    Protected Sub New()
    End Sub

    Public Sub New(ByVal bytes() As Byte, ByRef offset As Integer, ByVal version As Integer)
        ' The base constructor must run first and leave offset just past Unit's fields, where
        ' orders begins.
        MyBase.New(bytes, offset, version)
        Me.orders = bytes(offset) : offset += 1
        Me.supply = bytes(offset) : offset += 1
        ' Versions 83 and 84 skip 8 padding bytes after supply and 85 through 99 skip 9, as the
        ' writer pads; versions below 83 and 100 or above skip none.
        If version < 100 Then
            ' Example: with orders at offset 40, version 84 leaves offset at 50, version 90 at 51,
            ' and version 100 at 42.
            If version >= 83 And version < 85 Then
                offset += 8 'jump 8 bytes forward padding unaligned
            ElseIf version >= 85 Then
                offset += 9 'jump 9 bytes forward padding unaligned
            End If
        End If
    End Sub


End Class
