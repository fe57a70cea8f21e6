' Reads and writes tables of point records in two forms: a packed binary file that starts with a
' 16-bit record count followed by fixed-size records, and an XML file of PD elements under a
' PDRecords root. LoadPD and LoadPDX choose a source in a fixed order of candidate files and
' report through the ByRef ReadXml flag which form they used, so that SavePD and SavePDX can write
' the table back in that same form. The extended table can also be built from one XML file per
' subfolder of an ObjectiveRelatedData folder, and ReadXmlPdxItemCount gives the start index and
' record count of each folder in that combined array. Several methods switch the calling thread's
' culture to en-US with a point as decimal separator, and they never restore it, so every later
' IsNumeric, CSng and ToString on that thread uses the point.
Imports System.IO
Imports System.Math
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml

''' <summary>
''' .pd file functions
''' </summary>
Public Class PtDataTable

    ''' <summary>
    ''' Used in two ways: the XML readers give MaxHeight, MaxWidth and MaxLength this value when an
    ''' element is absent, and WriteXmlPDX writes those fields only when they are below it, so a
    ''' size at or above 10000 is saved as absent.
    ''' </summary>
    Private PT_DEFAULT_SIZE As Single = 10000
    ''' <summary>
    ''' Returns the basic table, or Nothing when no candidate file exists. With ReadXml True the
    ''' order is fName as XML, then fName turned into a falcon4.pd path, then DefaultDir &amp;
    ''' "falcon4_pd.xml", then the falcon4.pd beside it. With ReadXml False the order is fName as
    ''' binary, then DefaultDir &amp; "falcon4.pd". DefaultDir is joined by plain concatenation, so
    ''' it must end with a path separator.
    ''' </summary>
    Public Function LoadPD(DefaultDir As String, fName As String, ByRef ReadXml As Boolean) As F4Structs.PtDataType()
        'Force Culture Info fo avoiding problems in xml files if Language is not english a comma will be used instead of point
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        ' The culture and separator are set on the thread, not on a local object, so they stay in
        ' force after this method returns and also govern the parsing done by the readers called
        ' below.
        System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        Dim PtDataEntries As F4Structs.PtDataType() = Nothing
        If ReadXml Then
            If File.Exists(fName) Then
                PtDataEntries = ReadXmlPD(fName)
            Else
                ' The path is lowercased because the case-sensitive Replace below only matches the
                ' lowercase name; a path that does not contain "falcon4_pd.xml" is left unchanged
                ' apart from case, and the next check then tests the same file again.
                fName = LCase(fName)
                fName = fName.Replace("falcon4_pd.xml", "falcon4.pd")
                If File.Exists(fName) Then
                    PtDataEntries = ReadPtTable(fName)
                    ' The flag is cleared so the caller knows the data came from the binary form,
                    ' and a later SavePD given the same flag writes binary instead of XML.
                    ReadXml = False
                Else
                    ' Second attempt in the default folder, used only when neither the given XML
                    ' file nor its binary twin exists.
                    fName = DefaultDir & "falcon4_pd.xml"
                    If File.Exists(fName) Then
                        PtDataEntries = ReadXmlPD(fName)
                    Else
                        ' The same name swap as above turns the default XML path into DefaultDir &
                        ' "falcon4.pd", with the whole path in lowercase.
                        fName = LCase(fName)
                        fName = fName.Replace("falcon4_pd.xml", "falcon4.pd")
                        If File.Exists(fName) Then
                            PtDataEntries = ReadPtTable(fName)
                            ReadXml = False
                        End If

                    End If
                End If
            End If
        Else
            ' In binary mode no XML file is tried at all, and ReadXml stays False on every
            ' outcome.
            If File.Exists(fName) Then
                PtDataEntries = ReadPtTable(fName)
            Else
                fName = DefaultDir & "falcon4.pd"
                If File.Exists(fName) Then
                    PtDataEntries = ReadPtTable(fName)
                End If
            End If
        End If
        ' Callers must check for Nothing, which means none of the candidates existed; an empty
        ' array means a file was found but held no records.
        Return PtDataEntries
    End Function

    ''' <summary>
    ''' Writes XML when ReadXml is True and binary otherwise; the flag is only read here. A Nothing
    ''' table gives False. A failure while writing the binary file is caught and gives False, but
    ''' exceptions from WriteXmlPD reach the caller.
    ''' </summary>
    Public Function SavePD(PtDataEntries() As F4Structs.PtDataType, fName As String, ByRef ReadXml As Boolean) As Boolean
        Dim Saved As Boolean = False
        If IsNothing(PtDataEntries) Then
            Return False
        End If
        If ReadXml Then
            Saved = WriteXmlPD(PtDataEntries, fName)
        Else
            ' The whole binary image is built in memory before the file is opened, so the Try
            ' below covers only the open and the write, and an exception while building the bytes
            ' propagates.
            Dim NewFileContent() As Byte = WriteFalconPD(PtDataEntries)
            Try
                ' FileMode.Create truncates an existing file, so the old contents are gone once
                ' the stream opens, whether or not the write then succeeds.
                Using fStream As New FileStream(fName, IO.FileMode.Create)
                    fStream.Write(NewFileContent, 0, NewFileContent.Length)
                    fStream.Close()
                    Saved = True
                End Using
            Catch ex As Exception
                Saved = False
            End Try
        End If
        Return Saved
    End Function

    ''' <summary>
    ''' Parses the binary form: an Int16 count at offset 0, then one 12-byte record per entry
    ''' holding xOffset and yOffset as Singles, then type and flags as bytes, then two bytes that
    ''' are skipped. For a count of 3 the records start at offsets 2, 14 and 26, and the file is 38
    ''' bytes long. A missing file gives Nothing.
    ''' </summary>
    Public Function ReadPtTable(PtTableFilePath As String) As F4Structs.PtDataType()
        Dim Pds As F4Structs.PtDataType()
        If Not File.Exists(PtTableFilePath) Then
            Return Nothing
        End If

        Dim fileStr As New FileStream(PtTableFilePath, FileMode.Open, FileAccess.Read)
        ' A Visual Basic array bound is the upper index, so fileBytes has one element more than
        ' the file length; that last element stays zero and is not reached when the file is well
        ' formed.
        Dim fileBytes(CType(fileStr.Length, Int32)) As Byte
        fileStr.Read(fileBytes, 0, CType(fileStr.Length, Int32))
        fileStr.Close()

        Dim counter As Integer = 0

        ' BitConverter uses the machine's byte order, which is little-endian on usual Windows
        ' hardware. A count of 0 gives ReDim Pds(-1), an empty array, and the loop does not run.
        Dim PdNbr = BitConverter.ToInt16(fileBytes, counter)
        counter += 2

        ReDim Pds(PdNbr - 1)
        For PdIdx = 0 To PdNbr - 1
            Dim buff As New F4Structs.PtDataType
            ' Each value is taken at the running offset; when the file is shorter than the count
            ' requires, BitConverter throws before the array is returned.
            buff.xOffset = BitConverter.ToSingle(fileBytes, counter)
            counter += 4
            buff.yOffset = BitConverter.ToSingle(fileBytes, counter)
            counter += 4
            ' type sits at record offset 8 and flags at offset 9, each one raw byte.
            buff.type = fileBytes(counter)
            counter += 1
            buff.flags = fileBytes(counter)
            counter += 1
            ' Bytes 10 and 11 are padding, and skipping them keeps the next record 12 bytes after
            ' this one, which matches the two zero bytes that WritePD appends.
            counter += 2
            Pds(PdIdx) = buff
        Next '(PdIdx)

        Return Pds

    End Function

    ''' <summary>
    ''' Builds the whole binary image of a basic table: the count in two bytes, then WritePD's 12
    ''' bytes for each record in array order. For two records the result is 2 + 2 × 12 = 26 bytes. A
    ''' Nothing array would fail at PD.Length, which is why SavePD checks first.
    ''' </summary>
    Public Function WriteFalconPD(PD() As F4Structs.PtDataType) As Byte()
        Dim PDBytes() As Byte = New Byte(0) {}
        Dim counter As Integer = 0
        ' GetBytes on the Int32 length yields four bytes, and copying only the first two keeps the
        ' low-order half on a little-endian machine, which is what ReadPtTable reads back as an
        ' Int16, so only counts up to 32767 come back as the same positive number.
        Dim buff As Byte() = BitConverter.GetBytes(PD.Length)
        ' The array starts with one element and is grown to exactly two, so the count fills it
        ' completely before any record is appended.
        Array.Resize(PDBytes, 2)
        Array.Copy(buff, 0, PDBytes, counter, 2)
        counter += 2
        Dim b2 As Byte()
        ' Each record is appended by growing the array by its byte length and copying it in at
        ' counter, which always equals the previous length, so records follow each other with no
        ' gaps.
        For cPd = 0 To PD.Length - 1
            b2 = WritePD(PD(cPd))
            Array.Resize(PDBytes, PDBytes.Length + b2.Length)
            Array.Copy(b2, 0, PDBytes, counter, b2.Length)
            counter += b2.Length
        Next
        Return PDBytes
    End Function

    ''' <summary>
    ''' Produces the 12-byte record read by ReadPtTable: bytes 0–3 xOffset, 4–7 yOffset, 8 type, 9
    ''' flags, and 10–11 zero.
    ''' </summary>
    Public Function WritePD(PD As F4Structs.PtDataType) As Byte()
        Dim PDBytes() As Byte = New Byte(0) {}
        Dim counter As Integer = 0
        ' A Single becomes four bytes in machine order, the same order in which
        ' BitConverter.ToSingle reads them back.
        Dim buff As Byte() = BitConverter.GetBytes(PD.xOffset)
        Array.Resize(PDBytes, 4)
        Array.Copy(buff, 0, PDBytes, counter, 4)
        counter += 4
        buff = BitConverter.GetBytes(PD.yOffset)
        Array.Resize(PDBytes, PDBytes.Length + 4)
        Array.Copy(buff, 0, PDBytes, counter, 4)
        counter += 4

        Array.Resize(PDBytes, PDBytes.Length + 1)
        PDBytes(counter) = PD.type
        counter += 1
        Array.Resize(PDBytes, PDBytes.Length + 1)
        PDBytes(counter) = PD.flags
        counter += 1

        ' Pad to PDBytes to next 4 byte memory to match file spacing 
        Array.Resize(PDBytes, PDBytes.Length + 2)
        ' The two padding bytes are zero because Array.Resize fills new elements with zero;
        ' counter now equals 12, the full record length.
        counter += 2
        Return PDBytes
    End Function

    ''' <summary>
    ''' Streaming reader for the basic XML form. Records follow the document order of PD elements
    ''' and the Num attribute is not used; each named field element fills the most recently started
    ''' record, and unknown element names are ignored. A field that is absent or not numeric keeps
    ''' the value the new array element was created with. A missing file gives Nothing.
    ''' </summary>
    Public Function ReadXmlPD(PtTableFilePath As String) As F4Structs.PtDataType()
        Dim PDs() As F4Structs.PtDataType
        If Not File.Exists(PtTableFilePath) Then
            Return Nothing
        End If

        'Force Culture Info fo avoiding problems in xml files if Language is not english a comma will be used instead of point
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."

        ' Starting from an empty array means a file without PD elements returns zero records
        ' rather than Nothing.
        ReDim PDs(-1)
        Dim currBuff As String
        Dim PDCount As Integer
        Dim reader As System.Xml.XmlReader

        reader = System.Xml.XmlReader.Create(PtTableFilePath)
        Using (reader)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While reader.NodeType = Xml.XmlNodeType.Element OrElse reader.Read()
                ' IsStartElement calls MoveToContent, so when the reader stands on whitespace or a
                ' comment it moves forward to the next content node first; an element reached this
                ' way is then handled by the block below in the same pass.
                If reader.IsStartElement Then
                    If reader.Name <> "PDRecords" Then
                        If reader.Name = "PD" Then
                            PDCount += 1
                            ReDim Preserve PDs(PDCount - 1)
                        End If
                    End If
                End If
                ' For each element, the very next node is read as its value; for a PD or PDRecords
                ' start tag that node is the indenting whitespace, and for an empty element such
                ' as <Type/> it is whatever follows, so both give an empty value.
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    Dim NodeCurrName As String = reader.Name
                    reader.Read()
                    ' Whitespace between tags contains a line break, so this test discards it and
                    ' the field stays unchanged; text that itself contains a line break is
                    ' discarded in the same way.
                    If String.IsNullOrEmpty(reader.Value) OrElse reader.Value.Contains(Environment.NewLine) Then
                        currBuff = ""
                    Else
                        currBuff = reader.Value
                    End If
                    ' IsNumeric and CSng use the thread culture set above, so "1.5" is read as one
                    ' and a half; a value that fails IsNumeric leaves the field as it was.
                    If NodeCurrName = "OffsetX" Then
                        ' Field elements must follow a PD start tag, because the value is written
                        ' into the record at PDCount - 1.
                        If IsNumeric(currBuff) Then
                            PDs(PDCount - 1).xOffset = CSng(currBuff)
                        End If
                    End If
                    If NodeCurrName = "OffsetY" Then
                        If IsNumeric(currBuff) Then
                            PDs(PDCount - 1).yOffset = CSng(currBuff)
                        End If
                    End If
                    If NodeCurrName = "Type" Then
                        If IsNumeric(currBuff) Then
                            ' CByte rounds half to even and throws OverflowException outside 0 to
                            ' 255, so "2.5" becomes 2 and "256" stops the read.
                            PDs(PDCount - 1).type = CByte(currBuff)
                        End If
                    End If

                    If NodeCurrName = "Flags" Then
                        If IsNumeric(currBuff) Then
                            PDs(PDCount - 1).flags = CByte(currBuff)
                        End If
                    End If
                End If
            End While
        End Using

        Return PDs

    End Function

    ''' <summary>
    ''' Writes every record with all four fields, using the array index as the Num attribute. Any
    ''' existing file is deleted before the new one is written. It returns True once the writer is
    ''' closed; exceptions from file or XML operations reach the caller instead of turning into
    ''' False.
    ''' </summary>
    Public Function WriteXmlPD(PtDataEntries() As F4Structs.PtDataType, fName As String) As Boolean
        If PtDataEntries Is Nothing Then Return False
        'Force Culture Info fo avoiding problems in xml files if Language is not english a comma will be used instead of point
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        ' Single.ToString and Byte.ToString below format with the thread culture, so the point set
        ' here is the decimal separator that appears in the file.
        System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        If File.Exists(fName) Then
            File.Delete(fName)
        End If
        If Not File.Exists(fName) Then
            Dim settings As New Xml.XmlWriterSettings()
            settings.Indent = True
            settings.IndentChars = ("    ")
            ' Indenting with four spaces puts line-break whitespace between elements, which
            ' ReadXmlPD recognises and skips as an empty value.
            Dim writer As Xml.XmlWriter = Xml.XmlWriter.Create(fName, settings)
            writer.WriteStartDocument()
            writer.WriteStartElement("PDRecords")

            For cRec = 0 To PtDataEntries.Length - 1
                writer.WriteStartElement("PD")
                ' Num is the record's array index; ReadXmlPDX_DOM uses it as the target index,
                ' while ReadXmlPD ignores it and relies on document order.
                writer.WriteAttributeString("Num", cRec)

                writer.WriteElementString("OffsetX", PtDataEntries(cRec).xOffset.ToString)
                writer.WriteElementString("OffsetY", PtDataEntries(cRec).yOffset.ToString)
                writer.WriteElementString("Type", PtDataEntries(cRec).type.ToString)
                writer.WriteElementString("Flags", PtDataEntries(cRec).flags.ToString)

                writer.WriteEndElement()

            Next '(cRec)

            writer.WriteEndDocument()
            ' The writer keeps the file open until it is closed, so the trailing line break can
            ' only be appended after this.
            writer.Close()
            writer = Nothing
            ' A separate append adds one line break after the closing PDRecords tag, so the file
            ' ends with a newline.
            Using sw As StreamWriter = File.AppendText(fName)
                ' Add some text to file    
                sw.WriteLine("")
            End Using
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the extended table using the same fallback chain as LoadPD, with .pdx names, and
    ''' ReadXml reports the same way. With ReadXml True and DataReadMode 0, the per-objective
    ''' folders are tried first. That folder is looked for beside fName, not in DefaultDir.
    ''' </summary>
    Public Function LoadPDX(DefaultDir As String, fName As String, ByRef ReadXml As Boolean, DataReadMode As Integer) As F4Structs.PtDataTypeExtended()

        'Force Culture Info for avoiding problems in xml files if Language is not english a comma will be used instead of point
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."

        Dim PtDataEntries As F4Structs.PtDataTypeExtended() = Nothing
        Dim currDir As String = Path.GetDirectoryName(fName)
        ' The folder path is built by concatenating a backslash onto the directory of fName.
        Dim NewDirPath As String = currDir & "\ObjectiveRelatedData"
        If ReadXml Then
            If DataReadMode = 0 Then
                ' Only a missing folder gives Nothing and falls through to the single-file
                ' sources. An existing folder with no matching files gives an empty array, which
                ' is returned, and in that case the single XML file is never read.
                PtDataEntries = ReadXmlSeparatePDX(NewDirPath)
                If PtDataEntries IsNot Nothing Then
                    Return PtDataEntries
                End If
            End If
            If File.Exists(fName) Then
                ' The single XML file is parsed with the DOM reader, which places each record at
                ' the index given by its Num attribute.
                PtDataEntries = ReadXmlPDX_DOM(fName)
            Else
                fName = LCase(fName)
                fName = fName.Replace("falcon4_pdx.xml", "falcon4.pdx")
                If File.Exists(fName) Then
                    PtDataEntries = ReadPtTableExtended(fName)
                    ' As in LoadPD, the flag is cleared so that a later SavePDX writes the binary
                    ' form that was actually loaded.
                    ReadXml = False
                Else
                    fName = DefaultDir & "falcon4_pdx.xml"
                    If File.Exists(fName) Then
                        PtDataEntries = ReadXmlPDX_DOM(fName)
                    Else
                        fName = LCase(fName)
                        fName = fName.Replace("falcon4_pdx.xml", "falcon4.pdx")
                        If File.Exists(fName) Then
                            PtDataEntries = ReadPtTableExtended(fName)
                            ReadXml = False
                        End If

                    End If
                End If
            End If
        Else
            ' In binary mode neither the folder data nor any XML file is consulted.
            If File.Exists(fName) Then
                PtDataEntries = ReadPtTableExtended(fName)
            Else
                fName = DefaultDir & "falcon4.pdx"
                If File.Exists(fName) Then
                    PtDataEntries = ReadPtTableExtended(fName)
                End If

            End If
        End If
        Return PtDataEntries
    End Function

    ''' <summary>
    ''' Mirrors SavePD for the extended table: XML through WriteXmlPDX when ReadXml is True,
    ''' otherwise the binary image written with FileMode.Create. The culture is set here as well,
    ''' before the Nothing check, so it changes even when nothing is saved.
    ''' </summary>
    Public Function SavePDX(PtDataEntriesNew() As F4Structs.PtDataTypeExtended, fName As String, ByRef ReadXml As Boolean) As Boolean
        Dim Saved As Boolean = False
        'Force Culture Info for avoiding problems in xml files if Language is not english a comma will be used instead of point
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."

        If IsNothing(PtDataEntriesNew) Then
            Return False
        End If
        If ReadXml Then
            Saved = WriteXmlPDX(PtDataEntriesNew, fName)
        Else
            ' As in SavePD, the bytes are built before the Try, so only the file operations are
            ' covered by the handler.
            Dim NewFileContent() As Byte = WriteFalconPDX(PtDataEntriesNew)
            Try
                Using fStream As New FileStream(fName, IO.FileMode.Create)
                    fStream.Write(NewFileContent, 0, NewFileContent.Length)
                    fStream.Close()
                    Saved = True
                End Using
            Catch ex As Exception
                Saved = False
            End Try
        End If
        Return Saved
    End Function

    ''' <summary>
    ''' Parses the extended binary form: an Int16 count, then 28-byte records of six Singles at
    ''' offsets 0–23 followed by type, flags, rootIdx and branchIdx bytes at 24–27, with no padding.
    ''' For a count of 2 the records start at offsets 2 and 30, and the file is 58 bytes. heading,
    ''' branchNbr and the taxiway, runway, parking and crossing fields are not stored here; they
    ''' keep the values of a new PtDataTypeExtended, whereas the XML readers set heading to 360.
    ''' </summary>
    Public Function ReadPtTableExtended(PtTableFilePath As String) As F4Structs.PtDataTypeExtended()
        Dim Pds As F4Structs.PtDataTypeExtended()
        If Not File.Exists(PtTableFilePath) Then
            Return Nothing
        End If

        Dim fileStr As New FileStream(PtTableFilePath, FileMode.Open, FileAccess.Read)
        Dim fileBytes(CType(fileStr.Length, Int32)) As Byte
        fileStr.Read(fileBytes, 0, CType(fileStr.Length, Int32))
        fileStr.Close()

        Dim counter As Integer = 0

        ' The count is read in the same way as in ReadPtTable; a count of 0 gives an empty array.
        Dim PdNbr = BitConverter.ToInt16(fileBytes, counter)
        counter += 2

        ReDim Pds(PdNbr - 1)
        For PdIdx = 0 To PdNbr - 1
            Dim buff As New F4Structs.PtDataTypeExtended
            buff.xOffset = BitConverter.ToSingle(fileBytes, counter)
            counter += 4
            buff.yOffset = BitConverter.ToSingle(fileBytes, counter)
            counter += 4
            buff.zOffset = BitConverter.ToSingle(fileBytes, counter)
            counter += 4
            buff.maxheight = BitConverter.ToSingle(fileBytes, counter)
            counter += 4
            buff.maxwidth = BitConverter.ToSingle(fileBytes, counter)
            counter += 4
            buff.maxlength = BitConverter.ToSingle(fileBytes, counter)
            counter += 4
            buff.type = fileBytes(counter)
            counter += 1
            buff.flags = fileBytes(counter)
            counter += 1
            ' rootIdx and branchIdx are copied as raw bytes; unlike the XML readers, no branchNbr
            ' is derived from them here.
            buff.rootIdx = fileBytes(counter)
            counter += 1
            buff.branchIdx = fileBytes(counter)
            counter += 1
            Pds(PdIdx) = buff
        Next '(PdIdx)

        Return Pds

    End Function

    ''' <summary>
    ''' Builds the extended binary image: the same two-byte count, then WritePDX's 28 bytes per
    ''' record. For two records the result is 2 + 2 × 28 = 58 bytes.
    ''' </summary>
    Public Function WriteFalconPDX(PD() As F4Structs.PtDataTypeExtended) As Byte()
        Dim PDBytes() As Byte = New Byte(0) {}
        Dim counter As Integer = 0
        ' As in WriteFalconPD, the two low-order bytes of the Int32 length are what
        ' ReadPtTableExtended reads back as its Int16 count.
        Dim buff As Byte() = BitConverter.GetBytes(PD.Length)
        Array.Resize(PDBytes, 2)
        Array.Copy(buff, 0, PDBytes, counter, 2)
        counter += 2
        Dim b2 As Byte()
        For cPD = 0 To PD.Length - 1
            b2 = WritePDX(PD(cPD))
            Array.Resize(PDBytes, PDBytes.Length + b2.Length)
            Array.Copy(b2, 0, PDBytes, counter, b2.Length)
            counter += b2.Length
        Next
        Return PDBytes
    End Function

    ''' <summary>
    ''' Produces the 28-byte record read by ReadPtTableExtended: six Singles in field order, then
    ''' four bytes. No padding is added, because 24 + 4 already makes the stride 28 that the reader
    ''' steps by.
    ''' </summary>
    Public Function WritePDX(PD As F4Structs.PtDataTypeExtended) As Byte()
        Dim PDBytes() As Byte = New Byte(0) {}
        Dim counter As Integer = 0

        Dim buff As Byte() = BitConverter.GetBytes(PD.xOffset)
        Array.Resize(PDBytes, 4)
        Array.Copy(buff, 0, PDBytes, counter, 4)
        counter += 4
        buff = BitConverter.GetBytes(PD.yOffset)
        Array.Resize(PDBytes, PDBytes.Length + 4)
        Array.Copy(buff, 0, PDBytes, counter, 4)
        counter += 4
        buff = BitConverter.GetBytes(PD.zOffset)
        Array.Resize(PDBytes, PDBytes.Length + 4)
        Array.Copy(buff, 0, PDBytes, counter, 4)
        counter += 4
        buff = BitConverter.GetBytes(PD.maxheight)
        Array.Resize(PDBytes, PDBytes.Length + 4)
        Array.Copy(buff, 0, PDBytes, counter, 4)
        counter += 4
        buff = BitConverter.GetBytes(PD.maxwidth)
        Array.Resize(PDBytes, PDBytes.Length + 4)
        Array.Copy(buff, 0, PDBytes, counter, 4)
        counter += 4
        buff = BitConverter.GetBytes(PD.maxlength)
        Array.Resize(PDBytes, PDBytes.Length + 4)
        Array.Copy(buff, 0, PDBytes, counter, 4)
        counter += 4

        ' The four byte fields are appended one at a time, at offsets 24, 25, 26 and 27.
        Array.Resize(PDBytes, PDBytes.Length + 1)
        PDBytes(counter) = PD.type
        counter += 1
        Array.Resize(PDBytes, PDBytes.Length + 1)
        PDBytes(counter) = PD.flags
        counter += 1
        Array.Resize(PDBytes, PDBytes.Length + 1)
        PDBytes(counter) = PD.rootIdx
        counter += 1
        Array.Resize(PDBytes, PDBytes.Length + 1)
        PDBytes(counter) = PD.branchIdx
        counter += 1
        ' counter ends at 28, equal to the array length, so the record has no unused bytes.
        Return PDBytes
    End Function

    ''' <summary>
    ''' Loads the whole document and fills one record per /PDRecords/PD element, at the index given
    ''' by its Num attribute. Before its children are read, each record gets the values that
    ''' WriteXmlPDX implies by leaving an element out. Branch numbers are derived while reading. A
    ''' missing file gives Nothing, and a file without matching PD elements gives an empty array.
    ''' </summary>
    Public Function ReadXmlPDX_DOM(fName As String) As F4Structs.PtDataTypeExtended()
        Dim element As XmlNode

        If Not File.Exists(fName) Then
            Return Nothing
        End If

        Dim PDxs() As F4Structs.PtDataTypeExtended
        ReDim PDxs(-1)

        Dim currBuff As String
        Dim PDxNbr As Integer
        Dim BranchCount As Integer = 0
        Dim doc As XmlDocument = New XmlDocument()
        ' With no resolver, external resources such as a referenced DTD or external entities are
        ' not fetched while the document loads.
        doc.XmlResolver = Nothing
        doc.Load(fName)
        ' The absolute path matches only PD elements that are direct children of a PDRecords root;
        ' PD elements anywhere else are ignored, and a root with another name yields zero records.
        Dim PDxList As XmlNodeList = doc.SelectNodes("/PDRecords/PD")
        PDxNbr = PDxList.Count
        ' The array is sized once from the count, so Num values must be exactly 0 to count - 1 for
        ' every slot to be filled.
        ReDim Preserve PDxs(PDxNbr - 1)

        For Each element In PDxList
            ' A missing Num makes GetNamedItem return Nothing, so reading .Value throws, and a Num
            ' outside 0 to count - 1 throws IndexOutOfRangeException. With duplicate numbers the
            ' later PD overwrites the earlier one: for three PDs numbered 0, 1 and 1, slot 2 is
            ' never filled.
            Dim RecNumS As String = element.Attributes.GetNamedItem("Num").Value
            ' These defaults match what WriteXmlPDX leaves out: zero offsets and bytes,
            ' PT_DEFAULT_SIZE for the three sizes, and 360 for heading. branchNbr and the taxiway,
            ' runway, parking and crossing fields are not reset here.
            PDxs(CInt(RecNumS)).xOffset = 0
            PDxs(CInt(RecNumS)).yOffset = 0
            PDxs(CInt(RecNumS)).zOffset = 0
            PDxs(CInt(RecNumS)).maxheight = PT_DEFAULT_SIZE
            PDxs(CInt(RecNumS)).maxwidth = PT_DEFAULT_SIZE
            PDxs(CInt(RecNumS)).maxlength = PT_DEFAULT_SIZE
            PDxs(CInt(RecNumS)).type = 0
            PDxs(CInt(RecNumS)).flags = 0
            PDxs(CInt(RecNumS)).rootIdx = 0
            PDxs(CInt(RecNumS)).branchIdx = 0
            PDxs(CInt(RecNumS)).heading = 360
            ' Child nodes are visited in document order and element names are compared
            ' case-sensitively; comments and unknown elements match no test. InnerText also
            ' includes the text of any nested elements.
            For cpd = 0 To element.ChildNodes.Count - 1
                If element.ChildNodes(cpd).Name = "OffsetX" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    ' A value that fails IsNumeric under the en-US thread culture leaves the
                    ' default set above in place.
                    If IsNumeric(currBuff) Then
                        PDxs(CInt(RecNumS)).xOffset = CSng(currBuff)
                    End If
                End If
                If element.ChildNodes(cpd).Name = "OffsetY" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        PDxs(CInt(RecNumS)).yOffset = CSng(currBuff)
                    End If
                End If
                If element.ChildNodes(cpd).Name = "OffsetZ" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        PDxs(CInt(RecNumS)).zOffset = CSng(currBuff)
                    End If
                End If
                If element.ChildNodes(cpd).Name = "MaxHeight" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        PDxs(CInt(RecNumS)).maxheight = CSng(currBuff)
                    End If
                End If

                If element.ChildNodes(cpd).Name = "MaxWidth" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        PDxs(CInt(RecNumS)).maxwidth = CSng(currBuff)
                    End If
                End If

                If element.ChildNodes(cpd).Name = "MaxLength" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        PDxs(CInt(RecNumS)).maxlength = CSng(currBuff)
                    End If
                End If
                If element.ChildNodes(cpd).Name = "Type" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        ' CByte rounds half to even and throws OverflowException for values
                        ' outside 0 to 255, which ends the whole load.
                        PDxs(CInt(RecNumS)).type = CByte(currBuff)
                    End If
                End If
                If element.ChildNodes(cpd).Name = "Flags" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        PDxs(CInt(RecNumS)).flags = CByte(currBuff)
                    End If
                End If
                If element.ChildNodes(cpd).Name = "RootIdx" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        PDxs(CInt(RecNumS)).rootIdx = CByte(currBuff)
                    End If
                End If
                If element.ChildNodes(cpd).Name = "BranchIdx" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        PDxs(CInt(RecNumS)).branchIdx = CByte(currBuff)
                    End If
                End If
                If element.ChildNodes(cpd).Name = "Heading" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        PDxs(CInt(RecNumS)).heading = CSng(currBuff)
                    End If
                End If
                ' Flags bit value 2 resets the branch counter at the Flags element, and a nonzero
                ' rootIdx advances it once at the RootIdx element and stores it in branchNbr. The
                ' counter carries over from one PD element to the next, so branchNbr depends on
                ' the order of records in the file.
                If element.ChildNodes(cpd).Name = "Flags" AndAlso (PDxs(CInt(RecNumS)).flags And 2) <> 0 Then
                    BranchCount = 0
                End If
                If element.ChildNodes(cpd).Name = "RootIdx" AndAlso PDxs(CInt(RecNumS)).rootIdx <> 0 Then
                    ' In document order, PDs with (Flags 2, RootIdx 4), (RootIdx 4), (RootIdx 4)
                    ' and (Flags 2, RootIdx 7) get branchNbr 1, 2, 3 and 1. That result relies on
                    ' Flags coming before RootIdx inside a PD, as WriteXmlPDX writes them; a PD
                    ' with RootIdx 0 neither advances the count nor gets a branchNbr.
                    BranchCount += 1
                    PDxs(CInt(RecNumS)).branchNbr = BranchCount
                End If
                If element.ChildNodes(cpd).Name = "TaxiwayLetter" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        ' CInt rounds half to even, so "2.5" is stored as 2; text that is not
                        ' numeric leaves the field unchanged.
                        PDxs(CInt(RecNumS)).taxiwayLetter = CInt(currBuff)
                    End If
                End If
                If element.ChildNodes(cpd).Name = "RunwayNumber" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        PDxs(CInt(RecNumS)).runwayNumber = CInt(currBuff)
                    End If
                End If
                If element.ChildNodes(cpd).Name = "RunwaySide" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        PDxs(CInt(RecNumS)).runwaySide = CInt(currBuff)
                    End If
                End If
                If element.ChildNodes(cpd).Name = "ParkingPointGroup" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        PDxs(CInt(RecNumS)).parkingPointGroup = CInt(currBuff)
                    End If
                End If
                If element.ChildNodes(cpd).Name = "CrossingPoint" Then
                    currBuff = element.ChildNodes.Item(cpd).InnerText
                    If IsNumeric(currBuff) Then
                        ' A positive number or the word true in any letter case sets the flag, so
                        ' "1" and "True" set it while "0" does not; nothing here ever sets it back
                        ' to False.
                        If CDbl(currBuff) > 0 Then
                            PDxs(CInt(RecNumS)).isCrossingPoint = True
                        End If
                    ElseIf LCase(currBuff) = "true" Then
                        PDxs(CInt(RecNumS)).isCrossingPoint = True
                    End If
                End If
            Next '(cpd)


        Next
        Return PDxs
    End Function

    ''' <summary>
    ''' Streaming counterpart of ReadXmlPDX_DOM. Records follow document order and Num is ignored;
    ''' any element named PD, at any depth, starts a new record with the size and heading defaults.
    ''' Later field elements fill that latest record. It returns an empty array when the file has no
    ''' PD elements and Nothing when the file is missing.
    ''' </summary>
    Public Function ReadXmlPDX(fName As String) As F4Structs.PtDataTypeExtended()
        If Not File.Exists(fName) Then
            Return Nothing
        End If

        Dim PDxs() As F4Structs.PtDataTypeExtended
        ReDim PDxs(-1)

        Dim BranchCount As Integer = 0
        Dim currBuff As String
        Dim PDxCount As Integer
        Dim reader As System.Xml.XmlReader

        reader = System.Xml.XmlReader.Create(fName)
        Using (reader)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While reader.NodeType = Xml.XmlNodeType.Element OrElse reader.Read()
                ' As in ReadXmlPD, IsStartElement moves past whitespace and comments to the next
                ' content node, and the block below then handles an element reached this way.
                If reader.IsStartElement Then
                    If reader.Name <> "PDRecords" Then
                        If reader.Name = "PD" Then
                            PDxCount += 1
                            ReDim Preserve PDxs(PDxCount - 1)
                            ' The values WriteXmlPDX leaves out, as the DOM readers restore them.
                            PDxs(PDxCount - 1).maxheight = PT_DEFAULT_SIZE
                            PDxs(PDxCount - 1).maxwidth = PT_DEFAULT_SIZE
                            PDxs(PDxCount - 1).maxlength = PT_DEFAULT_SIZE
                            PDxs(PDxCount - 1).heading = 360
                        End If
                    End If
                End If
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    Dim NodeCurrName As String = reader.Name
                    reader.Read()
                    ' Indentation whitespace contains a line break, so it is discarded as an empty
                    ' value, just like an element with no text.
                    If String.IsNullOrEmpty(reader.Value) OrElse reader.Value.Contains(Environment.NewLine) Then
                        currBuff = ""
                    Else
                        currBuff = reader.Value
                    End If



                    ' Field elements must come after a PD start tag, because each value is stored
                    ' at PDxCount - 1.
                    If NodeCurrName = "OffsetX" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).xOffset = CSng(currBuff)
                        End If
                    End If
                    If NodeCurrName = "OffsetY" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).yOffset = CSng(currBuff)
                        End If
                    End If
                    If NodeCurrName = "OffsetZ" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).zOffset = CSng(currBuff)
                        End If
                    End If
                    If NodeCurrName = "MaxHeight" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).maxheight = CSng(currBuff)
                        End If
                    End If

                    If NodeCurrName = "MaxWidth" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).maxwidth = CSng(currBuff)
                        End If
                    End If

                    If NodeCurrName = "MaxLength" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).maxlength = CSng(currBuff)
                        End If
                    End If

                    If NodeCurrName = "Type" Then
                        If IsNumeric(currBuff) Then
                            ' CByte rounds half to even and throws OverflowException above 255, as
                            ' in the DOM reader.
                            PDxs(PDxCount - 1).type = CByte(currBuff)
                        End If
                    End If

                    If NodeCurrName = "Flags" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).flags = CByte(currBuff)
                        End If
                    End If

                    If NodeCurrName = "RootIdx" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).rootIdx = CByte(currBuff)
                        End If
                    End If

                    If NodeCurrName = "BranchIdx" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).branchIdx = CByte(currBuff)
                        End If
                    End If
                    If NodeCurrName = "Heading" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).heading = CSng(currBuff)
                        End If
                    End If
                    If PDxCount > 0 Then
                        ' The same branch counter rule applies here, at the Flags and RootIdx
                        ' elements once a PD has been started.
                        If NodeCurrName = "Flags" AndAlso (PDxs(PDxCount - 1).flags And 2) <> 0 Then
                            BranchCount = 0
                        End If
                        If NodeCurrName = "RootIdx" AndAlso PDxs(PDxCount - 1).rootIdx <> 0 Then
                            BranchCount += 1
                            PDxs(PDxCount - 1).branchNbr = BranchCount
                        End If
                    End If


                    If NodeCurrName = "TaxiwayLetter" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).taxiwayLetter = CInt(currBuff)
                        End If
                    End If
                    If NodeCurrName = "RunwayNumber" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).runwayNumber = CInt(currBuff)
                        End If
                    End If
                    If NodeCurrName = "RunwaySide" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).runwaySide = CInt(currBuff)
                        End If
                    End If
                    If NodeCurrName = "ParkingPointGroup" Then
                        If IsNumeric(currBuff) Then
                            PDxs(PDxCount - 1).parkingPointGroup = CInt(currBuff)
                        End If
                    End If

                    If NodeCurrName = "CrossingPoint" Then
                        ' A number of zero or less falls through to the ElseIf and fails the
                        ' "true" test, so it leaves the flag unset, which is the same outcome as
                        ' in the DOM reader.
                        If IsNumeric(currBuff) AndAlso CDbl(currBuff) > 0 Then
                            PDxs(PDxCount - 1).isCrossingPoint = True
                        ElseIf LCase(currBuff) = "true" Then
                            PDxs(PDxCount - 1).isCrossingPoint = True
                        End If
                    End If
                End If
            End While
        End Using

        Return PDxs
    End Function

    ''' <summary>
    ''' Writes the extended table to a temporary file and then replaces fName with it. Each field is
    ''' written only when it differs from the default the XML readers restore, and branchNbr is
    ''' never written. Numbers are rounded to three decimals, with midpoints rounded away from zero.
    ''' It returns True after the copy; exceptions from file or XML operations reach the caller.
    ''' </summary>
    Public Function WriteXmlPDX(PtDataEntriesNew() As F4Structs.PtDataTypeExtended, fName As String) As Boolean
        If PtDataEntriesNew Is Nothing Then Return False

        ' The temporary file sits beside the target with "_Temp" added and the extension forced to
        ' .xml, so "data\falcon4_pdx.xml" is written first as "data\falcon4_pdx_Temp.xml".
        Dim TempFile As String = Path.Combine(Path.GetDirectoryName(fName), Path.GetFileNameWithoutExtension(fName) & "_Temp" & ".xml")

        ' A culture created with useUserOverride False keeps the en-US decimal point whatever
        ' the user or thread settings are, so numbers formatted with nfi always use a point.
        Dim nfi As System.Globalization.NumberFormatInfo = New System.Globalization.CultureInfo("en-US", False).NumberFormat

        ' A temporary file left over from an earlier run is removed, so the writer always starts
        ' from an empty file.
        If File.Exists(TempFile) Then File.Delete(TempFile)
        If Not File.Exists(TempFile) Then
            Dim settings As New Xml.XmlWriterSettings()
            settings.Indent = True
            settings.IndentChars = ("    ")
            Dim writer As Xml.XmlWriter = Xml.XmlWriter.Create(TempFile, settings)
            writer.WriteStartDocument()
            writer.WriteStartElement("PDRecords")
            Dim Multiplier As Double
            Dim buff As Double
            For cRec = 0 To PtDataEntriesNew.Length - 1
                writer.WriteStartElement("PD")
                writer.WriteAttributeString("Num", cRec)
                ' The digit count is set to 3 before every value, so each number in the file
                ' carries exactly three decimals.
                nfi.NumberDecimalDigits = 3
                Multiplier = Math.Pow(10, nfi.NumberDecimalDigits)
                buff = PtDataEntriesNew(cRec).xOffset
                buff *= Multiplier
                ' The Single is widened to Double before scaling, so 0.1 becomes
                ' 0.100000001490116, which scales to 100.000001490116, rounds to 100 and prints as
                ' "0.100"; likewise 12.3456 gives 12345.6, rounds to 12346 and is written as
                ' "12.346".
                buff = Math.Round(buff, MidpointRounding.AwayFromZero)
                buff /= Multiplier
                ' The "F" format prints exactly NumberDecimalDigits digits after the point, so an
                ' offset of 2 is written as "2.000" and a negative one keeps its minus sign.
                writer.WriteElementString("OffsetX", buff.ToString("F", nfi))
                nfi.NumberDecimalDigits = 3
                Multiplier = Math.Pow(10, nfi.NumberDecimalDigits)
                buff = PtDataEntriesNew(cRec).yOffset
                buff *= Multiplier
                buff = Math.Round(buff, MidpointRounding.AwayFromZero)
                buff /= Multiplier
                writer.WriteElementString("OffsetY", buff.ToString("F", nfi))
                nfi.NumberDecimalDigits = 3
                Multiplier = Math.Pow(10, nfi.NumberDecimalDigits)
                buff = PtDataEntriesNew(cRec).zOffset
                buff *= Multiplier
                buff = Math.Round(buff, MidpointRounding.AwayFromZero)
                buff /= Multiplier
                writer.WriteElementString("OffsetZ", buff.ToString("F", nfi))
                ' Sizes at or above PT_DEFAULT_SIZE are left out and the XML readers put
                ' PT_DEFAULT_SIZE back, so a maxheight of 12000 reads back as 10000.
                If PtDataEntriesNew(cRec).maxheight < PT_DEFAULT_SIZE Then
                    nfi.NumberDecimalDigits = 3
                    Multiplier = Math.Pow(10, nfi.NumberDecimalDigits)
                    buff = PtDataEntriesNew(cRec).maxheight
                    buff *= Multiplier
                    buff = Math.Round(buff, MidpointRounding.AwayFromZero)
                    buff /= Multiplier
                    writer.WriteElementString("MaxHeight", buff.ToString("F", nfi))
                End If
                If PtDataEntriesNew(cRec).maxwidth < PT_DEFAULT_SIZE Then

                    nfi.NumberDecimalDigits = 3
                    Multiplier = Math.Pow(10, nfi.NumberDecimalDigits)
                    buff = PtDataEntriesNew(cRec).maxwidth
                    buff *= Multiplier
                    buff = Math.Round(buff, MidpointRounding.AwayFromZero)
                    buff /= Multiplier
                    writer.WriteElementString("MaxWidth", buff.ToString("F", nfi))
                End If

                If PtDataEntriesNew(cRec).maxlength < PT_DEFAULT_SIZE Then
                    nfi.NumberDecimalDigits = 3
                    Multiplier = Math.Pow(10, nfi.NumberDecimalDigits)
                    buff = PtDataEntriesNew(cRec).maxlength
                    buff *= Multiplier
                    buff = Math.Round(buff, MidpointRounding.AwayFromZero)
                    buff /= Multiplier
                    writer.WriteElementString("MaxLength", buff.ToString("F", nfi))
                End If

                ' Zero byte fields are left out, and every XML reader defaults them to zero, so
                ' they read back unchanged.
                If PtDataEntriesNew(cRec).type <> 0 Then
                    writer.WriteElementString("Type", PtDataEntriesNew(cRec).type.ToString)
                End If

                If PtDataEntriesNew(cRec).flags <> 0 Then
                    writer.WriteElementString("Flags", PtDataEntriesNew(cRec).flags.ToString)
                End If

                If PtDataEntriesNew(cRec).rootIdx <> 0 Then
                    writer.WriteElementString("RootIdx", PtDataEntriesNew(cRec).rootIdx.ToString)
                End If

                If PtDataEntriesNew(cRec).branchIdx <> 0 Then
                    writer.WriteElementString("BranchIdx", PtDataEntriesNew(cRec).branchIdx.ToString)
                End If
                ' A heading of 360 or more is left out and read back as 360; headings below 360,
                ' negative ones included, are written with three decimals.
                If PtDataEntriesNew(cRec).heading < 360 Then
                    nfi.NumberDecimalDigits = 3
                    Multiplier = Math.Pow(10, nfi.NumberDecimalDigits)
                    buff = PtDataEntriesNew(cRec).heading
                    buff *= Multiplier
                    buff = Math.Round(buff, MidpointRounding.AwayFromZero)
                    buff /= Multiplier
                    writer.WriteElementString("Heading", buff.ToString("F", nfi))
                End If

                ' The three fields are written as a group when any of them is nonzero, so a record
                ' with only runwayNumber 9 also gets TaxiwayLetter 0 and RunwaySide 0 in the file.
                If PtDataEntriesNew(cRec).taxiwayLetter <> 0 Or PtDataEntriesNew(cRec).runwayNumber <> 0 Or PtDataEntriesNew(cRec).runwaySide <> 0 Then
                    writer.WriteElementString("TaxiwayLetter", PtDataEntriesNew(cRec).taxiwayLetter.ToString)
                    writer.WriteElementString("RunwayNumber", PtDataEntriesNew(cRec).runwayNumber.ToString)
                    writer.WriteElementString("RunwaySide", PtDataEntriesNew(cRec).runwaySide.ToString)
                End If
                If PtDataEntriesNew(cRec).parkingPointGroup <> 0 Then
                    writer.WriteElementString("ParkingPointGroup", PtDataEntriesNew(cRec).parkingPointGroup.ToString)
                End If
                ' Only a set flag is written, as "true", which all three XML readers accept; an
                ' unset flag is left out and reads back as unset.
                If PtDataEntriesNew(cRec).isCrossingPoint Then
                    writer.WriteElementString("CrossingPoint", "true")
                End If
                ' branchNbr is not written; the readers rebuild it from Flags and RootIdx in
                ' document order.
                writer.WriteEndElement()

            Next '(cRec)

            writer.WriteEndDocument()
            ' The writer keeps the temporary file open until it is closed, so the trailing line
            ' break can only be appended afterwards.
            writer.Close()
            writer = Nothing
            Using sw As StreamWriter = File.AppendText(TempFile)
                ' Add some text to file    
                sw.WriteLine("")
            End Using
        End If
        ' The target is deleted and replaced only after the temporary file is complete, and the
        ' temporary file is then removed.
        If File.Exists(fName) Then
            File.Delete(fName)
        End If
        File.Copy(TempFile, fName)
        If File.Exists(TempFile) Then
            File.Delete(TempFile)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds one extended table from per-objective files: for each immediate subfolder of
    ''' NewDirPath, it reads an XML file named after the folder and appends that file's records in
    ''' turn. Records inside a file are placed by their Num attribute, offset by the count already
    ''' read. A missing folder gives Nothing; an existing folder with no matching files gives an
    ''' empty array.
    ''' </summary>
    Public Function ReadXmlSeparatePDX(NewDirPath As String) As F4Structs.PtDataTypeExtended()
        Dim PDxs() As F4Structs.PtDataTypeExtended
        Dim element As XmlNode

        If Not Directory.Exists(NewDirPath) Then
            Return Nothing
        End If

        ReDim PDxs(-1)
        Dim PDxNbr As Integer
        Dim currBuff As String
        Dim BranchCount As Integer = 0

        Dim di As New IO.DirectoryInfo(NewDirPath)
        ' Only immediate subdirectories are read, in the order GetDirectories returns them.
        ' ReadXmlPdxItemCount enumerates them the same way, so its start indices match this array
        ' as long as the set of folders does not change between the two calls.
        Dim diFileSet As IO.DirectoryInfo() = di.GetDirectories()
        Dim fiFile As IO.DirectoryInfo
        Dim NewFilename, ObDataFileName As String
        For Each fiFile In diFileSet
            NewFilename = fiFile.Name
            ' The file name comes from the folder name with "OCD" replaced by "PDX", so a folder
            ' named OCD_0012 is expected to contain PDX_0012.xml; a folder without that file adds
            ' no records.
            NewFilename = NewFilename.Replace("OCD", "PDX")
            ObDataFileName = fiFile.FullName & "\" & NewFilename & ".xml"
            If File.Exists(ObDataFileName) Then
                Dim doc As XmlDocument = New XmlDocument()
                doc.XmlResolver = Nothing
                doc.Load(ObDataFileName)
                Dim PDxList As XmlNodeList = doc.SelectNodes("/PDRecords/PD")
                PDxNbr = PDxList.Count
                ' PDxFinalList is the index of the first record from this file, equal to the
                ' number of records read from the folders before it.
                Dim PDxFinalList As Integer = PDxs.Length
                ReDim Preserve PDxs(PDxs.Length + PDxNbr - 1)
                Dim buffNum As Integer
                Dim PDxIdx As Integer
                For Each element In PDxList
                    buffNum = CInt(element.Attributes.GetNamedItem("Num").Value)
                    ' Num counts from 0 within each file, so with 3 records already loaded, a PD
                    ' with Num 1 lands at index 4. Num must lie between 0 and this file's count -
                    ' 1, and a duplicate number leaves one of the file's slots unfilled.
                    PDxIdx = PDxFinalList + buffNum
                    PDxs(PDxIdx).xOffset = 0
                    PDxs(PDxIdx).yOffset = 0
                    PDxs(PDxIdx).zOffset = 0
                    ' These are the same defaults as in ReadXmlPDX_DOM, matching the elements that
                    ' WriteXmlPDX leaves out.
                    PDxs(PDxIdx).maxheight = PT_DEFAULT_SIZE
                    PDxs(PDxIdx).maxwidth = PT_DEFAULT_SIZE
                    PDxs(PDxIdx).maxlength = PT_DEFAULT_SIZE
                    PDxs(PDxIdx).type = 0
                    PDxs(PDxIdx).flags = 0
                    PDxs(PDxIdx).rootIdx = 0
                    PDxs(PDxIdx).branchIdx = 0
                    PDxs(PDxIdx).heading = 360

                    For cpd = 0 To element.ChildNodes.Count - 1
                        If element.ChildNodes(cpd).Name = "OffsetX" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).xOffset = CSng(currBuff)
                            End If
                        End If
                        If element.ChildNodes(cpd).Name = "OffsetY" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).yOffset = CSng(currBuff)
                            End If
                        End If
                        If element.ChildNodes(cpd).Name = "OffsetZ" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).zOffset = CSng(currBuff)
                            End If
                        End If
                        If element.ChildNodes(cpd).Name = "MaxHeight" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).maxheight = CSng(currBuff)
                            End If
                        End If

                        If element.ChildNodes(cpd).Name = "MaxWidth" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).maxwidth = CSng(currBuff)
                            End If
                        End If

                        If element.ChildNodes(cpd).Name = "MaxLength" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).maxlength = CSng(currBuff)
                            End If
                        End If
                        If element.ChildNodes(cpd).Name = "Type" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).type = CByte(currBuff)
                            End If
                        End If

                        If element.ChildNodes(cpd).Name = "Flags" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).flags = CByte(currBuff)
                            End If
                        End If
                        If element.ChildNodes(cpd).Name = "RootIdx" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).rootIdx = CByte(currBuff)
                            End If
                        End If

                        If element.ChildNodes(cpd).Name = "BranchIdx" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).branchIdx = CByte(currBuff)
                            End If
                        End If
                        If element.ChildNodes(cpd).Name = "Heading" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).heading = CSng(currBuff)
                            End If
                        End If
                        ' The same branch counter rule applies here, and BranchCount is not reset
                        ' between objective files, so numbering continues across folders.
                        If element.ChildNodes(cpd).Name = "Flags" AndAlso (PDxs(PDxIdx).flags And 2) <> 0 Then
                            BranchCount = 0
                        End If
                        If element.ChildNodes(cpd).Name = "RootIdx" AndAlso PDxs(PDxIdx).rootIdx <> 0 Then
                            BranchCount += 1
                            PDxs(PDxIdx).branchNbr = BranchCount
                        End If
                        If element.ChildNodes(cpd).Name = "TaxiwayLetter" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).taxiwayLetter = CInt(currBuff)
                            End If
                        End If
                        If element.ChildNodes(cpd).Name = "RunwayNumber" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).runwayNumber = CInt(currBuff)
                            End If
                        End If
                        If element.ChildNodes(cpd).Name = "RunwaySide" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).runwaySide = CInt(currBuff)
                            End If
                        End If
                        If element.ChildNodes(cpd).Name = "ParkingPointGroup" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                PDxs(PDxIdx).parkingPointGroup = CInt(currBuff)
                            End If
                        End If

                        If element.ChildNodes(cpd).Name = "CrossingPoint" Then
                            currBuff = element.ChildNodes.Item(cpd).InnerText
                            If IsNumeric(currBuff) Then
                                If CDbl(currBuff) > 0 Then
                                    ' As in the other readers, a positive number or "true" in any
                                    ' letter case sets the flag, and no value clears it.
                                    PDxs(PDxIdx).isCrossingPoint = True
                                End If
                            ElseIf LCase(currBuff) = "true" Then
                                PDxs(PDxIdx).isCrossingPoint = True
                            End If
                        End If

                    Next '(cpd)
                Next
            End If
        Next
        ' The array holds the records of every matching folder back to back, in folder order.
        Return PDxs
    End Function
    ''' <summary>
    ''' Returns one entry per immediate subfolder, at the same position as the folder in
    ''' GetDirectories. First is the index in ReadXmlSeparatePDX's combined array where that
    ''' folder's records begin, and Count is how many it has. A missing folder gives Nothing.
    ''' </summary>
    Public Function ReadXmlPdxItemCount(NewDirPath As String) As F4Structs.ItemCountVec()
        Dim ItemCount() As F4Structs.ItemCountVec
        Dim ItemCountNum As Integer
        If Not Directory.Exists(NewDirPath) Then
            Return Nothing
        End If

        ReDim ItemCount(-1)
        Dim di As New IO.DirectoryInfo(NewDirPath)
        Dim diFileSet As IO.DirectoryInfo() = di.GetDirectories()
        ' Entries for folders without a matching file are left as ReDim Preserve created them, and
        ' ItemCountNum is not advanced for them, just as ReadXmlSeparatePDX adds no records for
        ' such folders.
        ReDim Preserve ItemCount(diFileSet.Length - 1)
        Dim NewFilename, ObDataFileName As String
        For cDir = 0 To diFileSet.Length - 1
            NewFilename = diFileSet(cDir).Name
            NewFilename = NewFilename.Replace("OCD", "PDX")
            ' The expected file name is built the same way as in ReadXmlSeparatePDX, so both
            ' methods look at the same files.
            ObDataFileName = diFileSet(cDir).FullName & "\" & NewFilename & ".xml"
            If File.Exists(ObDataFileName) Then
                Dim PDxNbr As Integer
                Dim doc As XmlDocument = New XmlDocument()
                doc.XmlResolver = Nothing
                doc.Load(ObDataFileName)
                Dim PDxList As XmlNodeList = doc.SelectNodes("/PDRecords/PD")
                PDxNbr = PDxList.Count
                ' With folders holding 3 records, no file, and 2 records, the entries are (First
                ' 0, Count 3), an unfilled entry, and (First 3, Count 2), which match the indices
                ' ReadXmlSeparatePDX assigns.
                ItemCount(cDir).First = ItemCountNum
                ItemCount(cDir).Count = PDxNbr
                ItemCountNum += PDxNbr
            End If
        Next
        ' The array has one entry per subfolder, including the unfilled ones, so its length can be
        ' greater than the number of files actually read.
        Return ItemCount
    End Function

End Class
