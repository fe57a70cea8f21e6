''' <summary>
''' Converts weapon-load lists between the binary falcon4.wld layout and the XML layout. L supplies
''' MAX_WEAPONS_IN_LIST, which fixes the slot count of every record in both formats.
''' </summary>
Public Class WeaponListData
    Private L As CampLib

    Public Sub New()
        L = New CampLib
    End Sub

    ''' <summary>
    ''' Load the WeaponListData file, if possible: checks if required file format exists.
    ''' First checks if .xml file exists if ReadXml else if .wld file format exists.
    ''' </summary>
    ''' <param name="fName">init filename path for init directory, ext as xml or wld</param>
    ''' <returns>WeaponListDataType() </returns>
    Public Function LoadWLD(ByVal DefaultDir As String, ByVal fName As String, ByRef ReadXml As Boolean) As F4Structs.WeaponListDataType()
        ' Set the current culture to en-US
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        ' Set the decimal separator to period (not changing globally windows figures format)
        Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        ' The en-US culture set above stays on the calling thread after this returns. IsNumeric,
        ' CShort and CByte in the XML readers parse with it.
        Dim WeaponListDataTable As F4Structs.WeaponListDataType() = Nothing
        If ReadXml Then
            If IO.File.Exists(fName) Then
                ' We will use that xml file
                WeaponListDataTable = ReadXmlWLD(fName)
            Else
                ' Replace is case-sensitive, so the path is lower-cased first. A path not ending
                ' in falcon4_wld.xml is left unchanged, and the existence check just repeats.
                fName = LCase(fName)
                fName = fName.Replace("falcon4_wld.xml", "falcon4.wld")
                If IO.File.Exists(fName) Then
                    ' Or we'll use this wld file and set preference to it
                    WeaponListDataTable = ReadWLDTable(fName)
                    ' ReadXml is ByRef so the caller learns that the binary file was loaded
                    ' instead. A later SaveWLD given the same flag then writes binary, not XML.
                    ReadXml = False
                Else
                    fName = DefaultDir & "falcon4_wld.xml"
                    If IO.File.Exists(fName) Then
                        ' We will use that xml file
                        WeaponListDataTable = ReadXmlWLD(fName)
                    Else
                        fName = LCase(fName)
                        fName = fName.Replace("falcon4_wld.xml", "falcon4.wld")
                        If IO.File.Exists(fName) Then
                            ' Or we'll use this wld file and set preference to it
                            WeaponListDataTable = ReadWLDTable(fName)
                            ReadXml = False
                        End If
                    End If
                End If
            End If
        Else
            If IO.File.Exists(fName) Then
                ' We will use that wld file
                WeaponListDataTable = ReadWLDTable(fName)
            Else
                ' Or check the default wld file
                fName = DefaultDir & "falcon4.wld"
                If IO.File.Exists(fName) Then
                    WeaponListDataTable = ReadWLDTable(fName)
                End If
            End If
        End If
        ' This is Nothing when neither format was found, either at fName or in DefaultDir.
        Return WeaponListDataTable
    End Function

    ''' <summary>
    ''' Save the WeaponListData table file.
    ''' </summary>
    ''' <param name="WeaponListDataTable">WeaponListDataTable</param>
    ''' <param name="fName">init filename path, ext as xml or wld</param>
    ''' <param name="ReadXml">Flag to set xml format</param>
    ''' <returns>true if file saved</returns>
    Public Function SaveWLD(ByVal WeaponListDataTable As F4Structs.WeaponListDataType(), ByVal fName As String, ByRef ReadXml As Boolean) As Boolean
        SaveWLD = False
        ' A Nothing table returns False without touching any file.
        If IsNothing(WeaponListDataTable) Then
            Return (False)
        End If

        If ReadXml Then
            ' Exceptions from the XML path are not caught here and reach the caller. Only binary
            ' write errors become False.
            SaveWLD = WriteXmlWLD(WeaponListDataTable, fName)
        Else
            Dim DataTable() As Byte = WriteFalconWLD(WeaponListDataTable)
            Try
                Using LData As New IO.FileStream(fName, IO.FileMode.Create)
                    LData.Write(DataTable, 0, DataTable.Length)
                    LData.Close()
                    SaveWLD = True
                End Using
            Catch ex As Exception
                SaveWLD = False
            End Try
        End If
        Return (SaveWLD)
    End Function

    ''' <summary>
    ''' The returned record gets its own arrays, so editing the copy leaves src unchanged. All three
    ''' arrays of src must be non-Nothing.
    ''' </summary>
    Public Function CopyWeaponListDataType(ByRef src As F4Structs.WeaponListDataType) As F4Structs.WeaponListDataType
        Dim dst As F4Structs.WeaponListDataType
        ReDim dst.Name(src.Name.Count - 1)
        Array.Copy(src.Name, dst.Name, src.Name.Length)
        ReDim dst.Quantity(src.Quantity.Count - 1)
        Array.Copy(src.Quantity, dst.Quantity, src.Quantity.Length)
        ReDim dst.WeaponID(src.WeaponID.Count - 1)
        Array.Copy(src.WeaponID, dst.WeaponID, src.WeaponID.Length)
        Return dst
    End Function

#Region "WeaponListData Falcon block Read/Write functions"
    ''' <summary>
    ''' Read WeaponListDataTable Table from compressed falcon4.wld file.
    ''' </summary>
    ''' <param name="WLDTableFilePath">WeaponListDataTable file path</param>
    ''' <returns>WeaponListDataType()</returns>
    Public Function ReadWLDTable(ByVal WLDTableFilePath As String) As F4Structs.WeaponListDataType()
        Dim FRecord As Byte()
        Dim WLDTable As F4Structs.WeaponListDataType()
        Dim Indx As Integer = 0
        Dim RecNum As Short

        If Not IO.File.Exists(WLDTableFilePath) Then
            Return (Nothing)
        End If

        Dim WLDFile As New IO.FileStream(WLDTableFilePath, IO.FileMode.Open, IO.FileAccess.Read)
        ReDim FRecord(WLDFile.Length)
        WLDFile.Read(FRecord, 0, WLDFile.Length)
        WLDFile.Close()

        ' Read Number of records in the File
        RecNum = BitConverter.ToInt16(FRecord, Indx)
        Indx += 2
        ' A count of zero gives an empty array. The count is a signed 16-bit value, so a table of
        ' more than 32767 records cannot round-trip.
        ReDim WLDTable(RecNum - 1)
        ' A file shorter than its count implies throws while reading, instead of returning a
        ' partial table.
        For indx1 As Integer = 0 To RecNum - 1
            Dim WLDRec As New F4Structs.WeaponListDataType
            ReDim Preserve WLDRec.Name(15)
            ' Names are decoded with the system ANSI code page. Trailing NUL padding is kept here
            ' and only stripped when writing XML.
            WLDRec.Name = Text.Encoding.Default.GetString(FRecord, Indx, 16)
            Indx += 16
            ' Each record holds 16 name bytes, then N Int16 weapon IDs, then N one-byte
            ' quantities, where N is MAX_WEAPONS_IN_LIST. That is 16 + 3N bytes, so N = 4 gives 28
            ' bytes.
            ReDim Preserve WLDRec.WeaponID(L.MAX_WEAPONS_IN_LIST - 1)
            For i As Integer = 0 To L.MAX_WEAPONS_IN_LIST - 1
                WLDRec.WeaponID(i) = BitConverter.ToInt16(FRecord, Indx)
                Indx += 2
            Next
            ReDim Preserve WLDRec.Quantity(L.MAX_WEAPONS_IN_LIST - 1)
            For i As Integer = 0 To L.MAX_WEAPONS_IN_LIST - 1
                WLDRec.Quantity(i) = FRecord(Indx)
                Indx += 1
            Next
            WLDTable(indx1) = WLDRec
        Next
        Return (WLDTable)
    End Function

    ''' <summary>
    ''' Write a WeaponListDataType Table records as falcon4.wld file.
    ''' </summary>
    ''' <param name="WLD">WeaponListDataType Table</param>
    ''' <returns>WeaponListDataType() as byte()</returns>
    Public Function WriteFalconWLD(ByVal WLD() As F4Structs.WeaponListDataType) As Byte()
        Dim FRecord(0), RecLenB() As Byte
        Dim i As Integer

        i = 0

        ' GetBytes of an Integer gives four bytes. Only the low two, in machine byte order, are
        ' stored, which matches the Int16 count read by ReadWLDTable.
        RecLenB = BitConverter.GetBytes(WLD.Length)
        ReDim Preserve FRecord(1)
        Array.Copy(RecLenB, 0, FRecord, i, 2)
        i += 2

        For z As Integer = 0 To WLD.Length - 1
            Dim TempRecord As Byte()
            TempRecord = WriteWLD(WLD(z))
            ReDim Preserve FRecord(FRecord.Length + TempRecord.Length - 1)
            Array.Copy(TempRecord, 0, FRecord, i, TempRecord.Length)
            i += TempRecord.Length
        Next
        Return (FRecord)
    End Function

    ''' <summary>
    ''' Write WeaponList as a byte block
    ''' </summary>
    ''' <param name="WLD">WeaponListDataType Table</param>
    ''' <returns>byte()</returns>
    Public Function WriteWLD(ByVal WLD As F4Structs.WeaponListDataType) As Byte()
        Dim WLDrec(0) As Byte
        Dim i As Integer
        Dim idBytes() As Byte

        i = 0
        ' The array starts empty, and each ReDim below grows it by exactly the bytes about to be
        ' written.
        ReDim Preserve WLDrec(-1)
        ' This forces the name to exactly 16 characters: shorter names are padded with NUL, longer
        ' ones are cut. WLD is a structure copy, so the caller's Name array keeps its size.
        ReDim Preserve WLD.Name(15)
        For k As Integer = 0 To WLD.Name.Length - 1
            ReDim Preserve WLDrec(WLDrec.Length)
            WLDrec(i) = Convert.ToByte(WLD.Name(k))
            i += 1
        Next
        ' WeaponID and Quantity must hold at least MAX_WEAPONS_IN_LIST entries.
        For k As Integer = 0 To L.MAX_WEAPONS_IN_LIST - 1
            idBytes = BitConverter.GetBytes(WLD.WeaponID(k))
            ReDim Preserve WLDrec(WLDrec.Length + 1)
            Array.Copy(idBytes, 0, WLDrec, i, 2)
            i += 2
        Next
        For k As Integer = 0 To L.MAX_WEAPONS_IN_LIST - 1
            ReDim Preserve WLDrec(WLDrec.Length)
            WLDrec(i) = Convert.ToByte(WLD.Quantity(k))
            i += 1
        Next
        Return (WLDrec)
    End Function

#End Region

#Region "WeaponListData xml file Read/Write functions"

    ''' <summary>
    ''' Reads WeaponListData Table read from falcon4_wld.xml file
    ''' </summary>
    ''' <param name="WLDTableFilePath">WeaponListData Table file path</param>
    ''' <returns>WeaponListDataType()</returns>
    Public Function ReadXmlWLD(ByVal WLDTableFilePath As String) As F4Structs.WeaponListDataType()
        Dim Cnt As Integer
        Dim nodeName As String
        Dim nodeValue As String

        If Not IO.File.Exists(WLDTableFilePath) Then
            Return (Nothing)
        End If

        ' Cnt is 0 here, so the table starts empty. A file with no WLD element returns an empty
        ' array rather than Nothing.
        Dim WLDTable(Cnt - 1) As F4Structs.WeaponListDataType
        Using reader As Xml.XmlReader = Xml.XmlReader.Create(WLDTableFilePath)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While (reader.NodeType = Xml.XmlNodeType.Element OrElse reader.Read)
                If reader.IsStartElement Then
                    If reader.Name <> "WLDRecords" Then
                        ' Records are appended in document order, and the Num attribute does not
                        ' choose the slot. A field element before the first WLD would index slot
                        ' -1 and throw.
                        If reader.Name = "WLD" Then
                            Cnt += 1
                            ReDim Preserve WLDTable(Cnt - 1)
                            ReDim Preserve WLDTable(Cnt - 1).WeaponID(L.MAX_WEAPONS_IN_LIST - 1)
                            ReDim Preserve WLDTable(Cnt - 1).Quantity(L.MAX_WEAPONS_IN_LIST - 1)
                        End If
                    End If
                End If
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    nodeName = reader.Name
                    reader.Read()
                    If String.IsNullOrEmpty(reader.Value) OrElse (reader.Value.Contains(Environment.NewLine) = True) Then
                        nodeValue = ""
                    Else
                        nodeValue = reader.Value
                    End If
                    If nodeName = "Name" Then
                        Dim tmpName As String
                        tmpName = Trim(nodeValue)
                        ' Names are capped at 16 characters, the fixed width of the binary name
                        ' field.
                        If tmpName.Length <= 16 Then
                            WLDTable(Cnt - 1).Name = tmpName
                        Else
                            WLDTable(Cnt - 1).Name = Mid(tmpName, 1, 16)
                        End If
                    End If
                    ' A slot with no WpnIdx_ or WpnCount_ element, or with a non-numeric value,
                    ' stays 0. This matches WriteXmlWLD, which omits zero entries. Values outside
                    ' the Int16 range or 0 to 255 make CShort or CByte throw.
                    For i As Integer = 0 To L.MAX_WEAPONS_IN_LIST - 1
                        If nodeName = "WpnIdx_" & i Then
                            If IsNumeric(nodeValue) Then WLDTable(Cnt - 1).WeaponID(i) = CShort(nodeValue)
                        End If
                    Next
                    For i As Integer = 0 To L.MAX_WEAPONS_IN_LIST - 1
                        If nodeName = "WpnCount_" & i Then
                            If IsNumeric(nodeValue) Then WLDTable(Cnt - 1).Quantity(i) = CByte(nodeValue)
                        End If
                    Next
                End If
            End While
        End Using
        Return (WLDTable)
    End Function

    Public Function ReadXmlWLD_Single(ByVal WLDFilePath As String) As F4Structs.WeaponListDataType
        Dim nodeName As String
        Dim nodeValue As String
        Dim WLDTable As F4Structs.WeaponListDataType

        ' Returning Nothing gives a default record whose arrays are all Nothing.
        If Not IO.File.Exists(WLDFilePath) Then
            Return (Nothing)
        End If

        WLDTable = New F4Structs.WeaponListDataType

        WLDTable.WeaponID = Nothing
        WLDTable.Quantity = Nothing

        Using reader As Xml.XmlReader = Xml.XmlReader.Create(WLDFilePath)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While (reader.NodeType = Xml.XmlNodeType.Element OrElse reader.Read)
                If reader.IsStartElement Then
                    If reader.Name <> "WLDRecords" Then
                        ' A second WLD element does not start a new record. Preserve keeps the
                        ' earlier values, so the fields merge into one and later ones win. A
                        ' weapon element before any WLD meets a Nothing array.
                        If reader.Name = "WLD" Then
                            ReDim Preserve WLDTable.WeaponID(L.MAX_WEAPONS_IN_LIST - 1)
                            ReDim Preserve WLDTable.Quantity(L.MAX_WEAPONS_IN_LIST - 1)
                        End If
                    End If
                End If
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    nodeName = reader.Name
                    reader.Read()
                    If String.IsNullOrEmpty(reader.Value) OrElse (reader.Value.Contains(Environment.NewLine) = True) Then
                        nodeValue = ""
                    Else
                        nodeValue = reader.Value
                    End If
                    If nodeName = "Name" Then
                        Dim tmpName As String
                        tmpName = Trim(nodeValue)
                        If tmpName.Length <= 16 Then
                            WLDTable.Name = tmpName
                        Else
                            WLDTable.Name = Mid(tmpName, 1, 16)
                        End If
                    End If
                    For i As Integer = 0 To L.MAX_WEAPONS_IN_LIST - 1
                        If nodeName = "WpnIdx_" & i Then
                            If IsNumeric(nodeValue) Then WLDTable.WeaponID(i) = CShort(nodeValue)
                        End If
                    Next
                    For i As Integer = 0 To L.MAX_WEAPONS_IN_LIST - 1
                        If nodeName = "WpnCount_" & i Then
                            If IsNumeric(nodeValue) Then WLDTable.Quantity(i) = CByte(nodeValue)
                        End If
                    Next
                End If
            End While
        End Using
        Return (WLDTable)
    End Function

    ''' <summary>
    ''' Write WeaponListData Table as xml file or update old with modified data.
    ''' </summary>
    ''' <param name="WeaponListDataTable">WeaponListData Table</param>
    ''' <param name="fName">init filename path for init directory, ext as xml</param>
    ''' <returns>true if file saved</returns>
    Public Function WriteXmlWLD(ByVal WeaponListDataTable As F4Structs.WeaponListDataType(), ByVal fName As String) As Boolean
        If WeaponListDataTable Is Nothing Then
            Return (False)
        End If
        ' The table is written to a _Temp.xml file beside fName, then copied over fName. For a
        ' bare file name, GetDirectoryName returns an empty string and the temp file goes to the
        ' current folder, beside fName.
        Dim fpath As String = IO.Path.Combine(IO.Path.GetDirectoryName(fName), IO.Path.GetFileNameWithoutExtension(fName) & "_Temp.xml")
        If IO.File.Exists(fpath) Then IO.File.Delete(fpath)
        If Not IO.File.Exists(fpath) Then
            Dim WLDRec As String
            Dim settings As New Xml.XmlWriterSettings()
            settings.Indent = True
            settings.IndentChars = "    "
            Dim WRITER As Xml.XmlWriter = Xml.XmlWriter.Create(fpath, settings)

            WRITER.WriteStartDocument()
            WRITER.WriteStartElement("WLDRecords")
            For RecNum As Integer = 0 To WeaponListDataTable.Length - 1
                WLDRec = New String(WeaponListDataTable(RecNum).Name)
                WLDRec = WLDRec.Replace(ControlChars.NullChar, " "c)
                WLDRec = Trim(WLDRec)
                ' A blank name is written as one space, which the readers trim back to empty.
                If WLDRec = Nothing Then
                    WLDRec = " "
                End If
                WRITER.WriteStartElement("WLD")
                ' Num is the record's array index.
                WRITER.WriteAttributeString("Num", RecNum)

                WRITER.WriteElementString("Name", WLDRec)

                For i As Integer = 0 To L.MAX_WEAPONS_IN_LIST - 1
                    If WeaponListDataTable(RecNum).WeaponID(i) <> 0 Then
                        WRITER.WriteElementString("WpnIdx_" & i, WeaponListDataTable(RecNum).WeaponID(i).ToString)
                    End If
                Next
                For i As Integer = 0 To L.MAX_WEAPONS_IN_LIST - 1
                    If WeaponListDataTable(RecNum).Quantity(i) <> 0 Then
                        WRITER.WriteElementString("WpnCount_" & i, WeaponListDataTable(RecNum).Quantity(i).ToString)
                    End If
                Next
                WRITER.WriteEndElement()
            Next
            WRITER.WriteEndDocument()
            WRITER.Close()
            WRITER = Nothing

            Using w As IO.StreamWriter = IO.File.AppendText(fpath)
                w.WriteLine("")
            End Using
        End If
        If IO.File.Exists(fName) Then IO.File.Delete(fName)
        IO.File.Copy(fpath, fName)
        If IO.File.Exists(fpath) Then IO.File.Delete(fpath)
        ' False comes only from a Nothing table; failures throw instead.
        Return (True)
    End Function

#End Region
End Class
