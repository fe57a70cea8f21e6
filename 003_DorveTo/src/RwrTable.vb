' Loads and saves a table of entries, each holding a name, a nominal range, four angular limits
' (top, bottom, left, right) and a flag, either as a packed binary file or as XML. LoadRWD chooses
' the file and format, falling back from the XML name to the binary name and from the given path
' to DefaultDir. It reports through its ByRef flag which format it read, and SaveRWD uses that
' flag to choose the output format. Angles are held in radians in memory and in the binary file,
' but appear in degrees, rounded to one decimal, in XML, so ReadXmlRWD and WriteXmlRWD convert in
' opposite directions. Names exist only in the XML form, because the binary records carry none.
Imports System.Threading
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports System.Text

Public Class RwrTable

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' It is better to operate only on one type of file to avoid confusion
    Public Function LoadRWD(DefaultDir As String, ByVal fName As String, ByRef ReadXml As Boolean) As F4Structs.RwrDataType()
        ' The culture change affects the whole calling thread and persists after return. The
        ' implicit string-to-number conversions in ReadXmlRWD rely on it reading "." as the
        ' decimal separator.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        Dim RwrDataTable As F4Structs.RwrDataType() = Nothing

        'look if we need to read xml or not
        If (ReadXml = True) Then
            ' user selected read xml
            If (System.IO.File.Exists(fName)) Then
                'we are reading the xml so get the table
                RwrDataTable = ReadXmlRWD(fName)
            Else
                ' Lowercasing lets the case-sensitive Replace match the name in any case. A path
                ' not containing falcon4_rwd.xml is left unchanged and simply fails the next check
                ' again.
                fName = LCase(fName)
                fName = fName.Replace("falcon4_rwd.xml", "falcon4.rwd")
                If (System.IO.File.Exists(fName)) Then
                    RwrDataTable = ReadRwrTable(fName)
                    ' Reports binary to the caller, so SaveRWD given this flag writes binary back.
                    ' Entries loaded this way have no Name values.
                    ReadXml = False
                Else
                    'we didn't find a rwd file
                    'Try to load one in the GameData directory
                    fName = DefaultDir & "falcon4_rwd.xml"
                    ' DefaultDir is concatenated directly and so must end with a separator. If
                    ' neither DefaultDir file exists, Nothing is returned and ReadXml stays True.
                    If (System.IO.File.Exists(fName)) Then
                        RwrDataTable = ReadXmlRWD(fName)
                    Else
                        fName = LCase(fName)
                        fName = fName.Replace("falcon4_rwd.xml", "falcon4.rwd")
                        If (System.IO.File.Exists(fName)) Then
                            RwrDataTable = ReadRwrTable(fName)
                            ReadXml = False
                        End If
                    End If
                End If
            End If
        Else
            ' User choosed to work with rwd file
            If (System.IO.File.Exists(fName)) Then
                ' Binary mode tries only fName and then DefaultDir & falcon4.rwd, and XML is never
                ' consulted.
                RwrDataTable = ReadRwrTable(fName)
            Else
                'Try to load one in the GameData directory
                fName = DefaultDir & "falcon4.rwd"
                If (System.IO.File.Exists(fName)) Then
                    RwrDataTable = ReadRwrTable(fName)
                End If
            End If
        End If

        Return RwrDataTable
    End Function

    ''' <summary>
    ''' ReadXml only selects the format here and is not changed. A Nothing table returns False
    ''' without writing.
    ''' </summary>
    Public Function SaveRWD(ByVal RwrDataTable As F4Structs.RwrDataType(), ByVal fName As String, ByRef ReadXml As Boolean) As Boolean
        Dim ReturnValue As Boolean = False
        If (IsNothing(RwrDataTable)) Then Return False
        If (ReadXml = True) Then
            ReturnValue = WriteXmlRWD(RwrDataTable, fName)
        Else
            ' Write the custom file
            Dim RWDData As Byte() = WriteFalconRWD(RwrDataTable)
            ' Now write the file
            Try
                ' FileMode.Create truncates an existing file. Exceptions in this branch become
                ' False, whereas exceptions from WriteXmlRWD are not caught and reach the caller.
                Using outfile As New FileStream(fName, FileMode.Create)
                    outfile.Write(RWDData, 0, RWDData.Length)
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
    ''' Copies all seven fields into a new value; src is not written despite being ByRef.
    ''' </summary>
    Public Function CopyRwrDataType(ByRef src As F4Structs.RwrDataType) As F4Structs.RwrDataType
        Dim dst As F4Structs.RwrDataType
        dst.bottom = src.bottom
        dst.flag = src.flag
        dst.left = src.left
        dst.Name = src.Name
        dst.nominalRange = src.nominalRange
        dst.right = src.right
        dst.top = src.top
        Return dst
    End Function

    ''' <summary>
    ''' Binary layout: a two-byte count, then 22-byte records made of five four-byte Singles
    ''' (nominalRange, top, bottom, left, right) and a two-byte flag. Example: a count of 3 means 2
    ''' + 3*22 = 68 bytes, with the second record starting at offset 24. Name is not stored, so it
    ''' stays unset here. A missing file returns Nothing.
    ''' </summary>
    Public Function ReadRwrTable(ByVal RwrTableFilePath As String) As F4Structs.RwrDataType()
        '*******************************************
        ' Read the RWD file table
        ' Start by opening a stream
        '*******************************************
        If Not System.IO.File.Exists(RwrTableFilePath) Then Return Nothing
        Dim rwdfilestream As New FileStream(RwrTableFilePath, FileMode.Open, FileAccess.Read)
        ' VB array bounds are inclusive, so the buffer is one byte longer than the file.
        Dim rwddata(CType(rwdfilestream.Length, Integer)) As Byte
        rwdfilestream.Read(rwddata, 0, CType(rwdfilestream.Length, Integer))
        rwdfilestream.Close()
        Dim arrayp As Integer = 0
        Dim RWD_entries As Short = BitConverter.ToInt16(rwddata, arrayp)
        arrayp += 2
        ' A count of zero gives an empty array, and the loop does not run.
        Dim RwrDataTable(RWD_entries - 1) As F4Structs.RwrDataType
        For count As Integer = 0 To RWD_entries - 1
            Dim RWD As New F4Structs.RwrDataType
            RWD.nominalRange = BitConverter.ToSingle(rwddata, arrayp)
            arrayp += 4
            RWD.top = BitConverter.ToSingle(rwddata, arrayp)
            arrayp += 4
            RWD.bottom = BitConverter.ToSingle(rwddata, arrayp)
            arrayp += 4
            RWD.left = BitConverter.ToSingle(rwddata, arrayp)
            arrayp += 4
            RWD.right = BitConverter.ToSingle(rwddata, arrayp)
            arrayp += 4
            RWD.flag = BitConverter.ToInt16(rwddata, arrayp)
            arrayp += 2
            RwrDataTable(count) = RWD
        Next count
        Return RwrDataTable
    End Function

    '###################################################
    ' Save Tyhe Rwrtable in FALCON4.RWD format
    '###################################################
    Public Function WriteFalconRWD(ByVal RWD As F4Structs.RwrDataType()) As Byte()
        Dim RWDdata As Byte() = New Byte(0) {}
        Dim arrayp As Integer = 0
        Dim templength As Byte()
        Dim temp As Byte()
        ' Only the first two of the Integer length's four bytes are copied. On a little-endian
        ' machine these are its low 16 bits, the Int16 that ReadRwrTable expects.
        templength = BitConverter.GetBytes(RWD.Length)
        Array.Resize(RWDdata, 2)
        Array.Copy(templength, 0, RWDdata, arrayp, 2)
        arrayp += 2
        ' Records are appended in array order, and each grows the buffer by 22 bytes. Name is
        ' dropped because WriteRWD does not write it.
        For count As Integer = 0 To RWD.Length - 1
            temp = WriteRWD(RWD(count))
            Array.Resize(RWDdata, RWDdata.Length + temp.Length)
            Array.Copy(temp, 0, RWDdata, arrayp, temp.Length)
            arrayp += temp.Length
        Next
        Return RWDdata
    End Function

    '###################################################
    ' Save The RwrEntry FALCON4.RWD Format
    '###################################################
    Public Function WriteRWD(ByVal RWD As F4Structs.RwrDataType) As Byte()
        Dim RWDdata As Byte() = New Byte(0) {}
        Dim arrayp As Integer = 0
        Dim temp As Byte()
        ' Field order and sizes mirror ReadRwrTable: five four-byte values, then the two-byte
        ' flag.
        temp = BitConverter.GetBytes(RWD.nominalRange)
        Array.Resize(RWDdata, 4)
        Array.Copy(temp, 0, RWDdata, arrayp, 4)
        arrayp += 4
        temp = BitConverter.GetBytes(RWD.top)
        Array.Resize(RWDdata, RWDdata.Length + 4)
        Array.Copy(temp, 0, RWDdata, arrayp, 4)
        arrayp += 4
        temp = BitConverter.GetBytes(RWD.bottom)
        Array.Resize(RWDdata, RWDdata.Length + 4)
        Array.Copy(temp, 0, RWDdata, arrayp, 4)
        arrayp += 4
        temp = BitConverter.GetBytes(RWD.left)
        Array.Resize(RWDdata, RWDdata.Length + 4)
        Array.Copy(temp, 0, RWDdata, arrayp, 4)
        arrayp += 4
        temp = BitConverter.GetBytes(RWD.right)
        Array.Resize(RWDdata, RWDdata.Length + 4)
        Array.Copy(temp, 0, RWDdata, arrayp, 4)
        arrayp += 4
        temp = BitConverter.GetBytes(RWD.flag)
        Array.Resize(RWDdata, RWDdata.Length + 2)
        Array.Copy(temp, 0, RWDdata, arrayp, 2)
        arrayp += 2
        Return RWDdata
    End Function

    '###################################################
    ' Read the Rwrtable from xml format
    '###################################################
    Public Function ReadXmlRWD(ByVal RwrTableFilePath As String) As F4Structs.RwrDataType()
        If Not System.IO.File.Exists(RwrTableFilePath) Then Return Nothing
        Dim RwrDataTable(-1) As F4Structs.RwrDataType
        Dim RwrDataTableEntryNumber As Integer
        Dim fieldValue As String
        ' Degrees-to-radians factor: the XML holds degrees while the table holds radians.
        Dim d2r As Single = System.Math.PI / 180.0
        Using xmlReader As XmlReader = XmlReader.Create(RwrTableFilePath)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While xmlReader.NodeType = XmlNodeType.Element OrElse xmlReader.Read()
                If xmlReader.IsStartElement Then
                    If (xmlReader.Name = "RWDRecords") Then
                    ElseIf xmlReader.Name = "RWD" Then
                        ' Entries are numbered by document order; the Num attribute is not used
                        ' to place them. The default name keeps the zero-based position, so the
                        ' third RWD becomes "RWR 2" unless a Name element follows.
                        RwrDataTableEntryNumber += 1
                        ReDim Preserve RwrDataTable(RwrDataTableEntryNumber - 1)
                        ' A Name element later in the same RWD overwrites this default.
                        RwrDataTable(RwrDataTableEntryNumber - 1).Name = "RWR " & RwrDataTableEntryNumber - 1
                    End If
                End If
                ' The node after an element's start tag gives its value, and values read for
                ' RWDRecords or RWD are discarded. Field elements update the last appended entry,
                ' so each must follow an RWD start tag.
                If (xmlReader.NodeType = XmlNodeType.Element) Then
                    Dim fieldName = xmlReader.Name
                    xmlReader.Read()
                    ' Empty text, or text containing a line break, is treated as no value.
                    fieldValue = If(String.IsNullOrEmpty(xmlReader.Value) OrElse xmlReader.Value.Contains(Environment.NewLine), "", xmlReader.Value)

                    ' Name takes any text without a numeric check, so an empty value replaces the
                    ' default name with "".
                    If (fieldName = "Name") Then
                        RwrDataTable(RwrDataTableEntryNumber - 1).Name = fieldValue
                    End If
                    ' Non-numeric text is skipped, keeping the field's earlier value.
                    ' DetectionRange is stored as written, with no unit change.
                    If fieldName = "DetectionRange" AndAlso IsNumeric(fieldValue) Then
                        RwrDataTable(RwrDataTableEntryNumber - 1).nominalRange = fieldValue
                    End If
                    If fieldName = "ScanAngleTop" AndAlso IsNumeric(fieldValue) Then
                        ' Example: a ScanAngleTop of 45.0 gives 45 * 0.0174533, about 0.7854
                        ' radians.
                        RwrDataTable(RwrDataTableEntryNumber - 1).top = fieldValue * d2r
                    End If
                    If fieldName = "ScanAngleBottom" AndAlso IsNumeric(fieldValue) Then
                        RwrDataTable(RwrDataTableEntryNumber - 1).bottom = fieldValue * d2r
                    End If
                    If fieldName = "ScanAngleLeft" AndAlso IsNumeric(fieldValue) Then
                        RwrDataTable(RwrDataTableEntryNumber - 1).left = fieldValue * d2r
                    End If
                    If fieldName = "ScanAngleRight" AndAlso IsNumeric(fieldValue) Then
                        RwrDataTable(RwrDataTableEntryNumber - 1).right = fieldValue * d2r
                    End If
                    If fieldName = "Flags" AndAlso IsNumeric(fieldValue) Then
                        RwrDataTable(RwrDataTableEntryNumber - 1).flag = fieldValue
                    End If
                End If
            End While
        End Using
        Return RwrDataTable
    End Function

    ''' <summary>
    ''' Writes &lt;name&gt;_Temp.xml beside fName, then replaces fName with a copy of it and removes
    ''' the temporary file. Returns True once it finishes; I/O failures surface as exceptions.
    ''' </summary>
    Public Function WriteXmlRWD(ByVal RwrDataTable As F4Structs.RwrDataType(), ByVal fName As String) As Boolean
        If RwrDataTable Is Nothing Then Return False
        Dim tempFile As String
        tempFile = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(fName), Path.GetFileNameWithoutExtension(fName) & "_Temp.xml")
        ' Inverse of the d2r factor in ReadXmlRWD, turning stored radians back into degrees for
        ' output.
        Dim rad2deg As Single = (180 / System.Math.PI)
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
            writer.WriteStartElement("RWDRecords")
            '************************************************************
            ' Write the elements
            '************************************************************
            Dim f4Culture As New CultureInfo("en-US", False)
            Dim nfi As NumberFormatInfo = f4Culture.NumberFormat
            For i As Integer = 0 To RwrDataTable.Length - 1
                writer.WriteStartElement("RWD")
                ' Num is only the array index; ReadXmlRWD ignores it and numbers entries by
                ' document order.
                writer.WriteAttributeString("Num", i)
                writer.WriteElementString("Name", RwrDataTable(i).Name)


                Dim multiplier As Double
                Dim value As Double

                ' Each value is rounded to one decimal with halves away from zero, then printed
                ' with one decimal. For example, 12.25 becomes 122.5, rounds to 123 and is written
                ' as "12.3".
                nfi.NumberDecimalDigits = 1
                multiplier = Math.Pow(10, nfi.NumberDecimalDigits)
                value = RwrDataTable(i).nominalRange
                value = value * multiplier
                value = Math.Round(value, MidpointRounding.AwayFromZero)
                value = value / multiplier
                writer.WriteElementString("DetectionRange", value.ToString("F", nfi))

                nfi.NumberDecimalDigits = 1
                multiplier = Math.Pow(10, nfi.NumberDecimalDigits)
                value = RwrDataTable(i).top
                ' Angles go out in degrees: 0.7854 rad becomes 45.0002, then 450.002, rounds to
                ' 450 and is written as "45.0". Because of this rounding, saving and reloading
                ' need not restore the exact radian value.
                value = value * rad2deg
                value = value * multiplier
                value = Math.Round(value, MidpointRounding.AwayFromZero)
                value = value / multiplier
                writer.WriteElementString("ScanAngleTop", value.ToString("F", nfi))

                nfi.NumberDecimalDigits = 1
                multiplier = Math.Pow(10, nfi.NumberDecimalDigits)
                value = RwrDataTable(i).bottom
                value = value * rad2deg
                value = value * multiplier
                value = Math.Round(value, MidpointRounding.AwayFromZero)
                value = value / multiplier
                writer.WriteElementString("ScanAngleBottom", value.ToString("F", nfi))

                nfi.NumberDecimalDigits = 1
                multiplier = Math.Pow(10, nfi.NumberDecimalDigits)
                value = RwrDataTable(i).left
                value = value * rad2deg
                value = value * multiplier
                value = Math.Round(value, MidpointRounding.AwayFromZero)
                value = value / multiplier
                writer.WriteElementString("ScanAngleLeft", value.ToString("F", nfi))

                nfi.NumberDecimalDigits = 1
                multiplier = Math.Pow(10, nfi.NumberDecimalDigits)
                value = RwrDataTable(i).right
                value = value * rad2deg
                value = value * multiplier
                value = Math.Round(value, MidpointRounding.AwayFromZero)
                value = value / multiplier
                writer.WriteElementString("ScanAngleRight", value.ToString("F", nfi))
                ' Flags is written with plain ToString, without rounding or culture handling.
                writer.WriteElementString("Flags", RwrDataTable(i).flag.ToString)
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
        ' fName is deleted before the copy, so if Copy fails only the temporary file still holds
        ' the data.
        System.IO.File.Copy(tempFile, fName)
        If System.IO.File.Exists(tempFile) Then System.IO.File.Delete(tempFile)
        Return True
    End Function

End Class
