' Loads and saves a table of IR sensor records in two formats. The binary .icd format is an Int16
' count followed by five Singles per record, with no names. The XML format holds names and values
' in display units: nautical miles, full angles in degrees and percent. LoadICD chooses the file
' and format, falling back from the given path to the binary name and then to files under
' DefaultDir. It reports through ReadXml which format it actually loaded, and SaveICD uses that
' flag to write the same format back.
Imports System.Globalization
Imports System.Xml
Imports System.IO

Public Class IRSTTable

    Public Function LoadICD(ByVal DefaultDir As String, ByVal fName As String, ByRef ReadXml As Boolean) As F4Structs.IRDataType()
        ' Set Culture info to US English for decimal numbers
        ' ReadXmlIRST parses with CDbl and IsNumeric, which follow the thread culture, so this
        ' forces "." as the decimal separator. The thread keeps this setting after return.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        ' If no candidate file exists, the result stays Nothing and ReadXml keeps the caller's
        ' value.
        LoadICD = Nothing

        If ReadXml Then
            If System.IO.File.Exists(fName) Then
                LoadICD = ReadXmlIRST(fName)
            Else
                ' The whole path is lowercased so the Replace matches any casing of the XML name;
                ' for example "C:\Data\Falcon4_ICD.xml" becomes "c:\data\falcon4.icd".
                fName = LCase(fName)
                fName = fName.Replace("falcon4_icd.xml", "falcon4.icd")
                If System.IO.File.Exists(fName) Then
                    LoadICD = ReadIRSTTable(fName)
                    ' Clearing the flag tells the caller that binary data was loaded, so a later
                    ' SaveICD writes binary and not XML.
                    ReadXml = False
                Else
                    ' DefaultDir is joined by plain concatenation, so it must already end with a
                    ' path separator.
                    fName = DefaultDir & "falcon4_icd.xml"
                    If System.IO.File.Exists(fName) Then
                        LoadICD = ReadXmlIRST(fName)
                    Else
                        fName = LCase(fName)
                        fName = fName.Replace("falcon4_icd.xml", "falcon4.icd")
                        If System.IO.File.Exists(fName) Then
                            LoadICD = ReadIRSTTable(fName)
                            ReadXml = False
                        End If
                    End If
                End If
            End If
        Else
            If System.IO.File.Exists(fName) Then
                LoadICD = ReadIRSTTable(fName)
            Else
                fName = DefaultDir & "falcon4.icd"
                If System.IO.File.Exists(fName) Then LoadICD = ReadIRSTTable(fName)
            End If
        End If
    End Function

    Public Function SaveICD(ByVal IRSTDataTable() As F4Structs.IRDataType, ByVal fName As String, ByRef ReadXml As Boolean) As Boolean
        Dim Written As Boolean = False
        ' A Nothing table returns False and leaves any existing file untouched.
        If IsNothing(IRSTDataTable) Then Return False
        If ReadXml Then
            Written = WriteXmlICD(IRSTDataTable, fName)
        Else
            Dim myTable() As Byte = WriteFalconICD(IRSTDataTable)
            Try
                ' FileMode.Create truncates an existing file, and any I/O exception in this block
                ' turns into a False result.
                Using fs As New System.IO.FileStream(fName, FileMode.Create)
                    fs.Write(myTable, 0, myTable.Length)
                    fs.Close()
                    Written = True
                End Using
            Catch ex As Exception
                Written = False
            End Try
        End If
        Return Written
    End Function

    ''' <summary>
    ''' IRDataType is a value type here, since its fields are set on an un-New'd local, so the
    ''' result is an independent copy of the six fields.
    ''' </summary>
    Public Function CopyIRDataType(ByRef src As F4Structs.IRDataType) As F4Structs.IRDataType
        Dim dst As F4Structs.IRDataType
        dst.FlareChance = src.FlareChance
        dst.FOVHalfAngle = src.FOVHalfAngle
        dst.GimbalLimitHalfAngle = src.GimbalLimitHalfAngle
        dst.GroundFactor = src.GroundFactor
        dst.Name = src.Name
        dst.NominalRange = src.NominalRange
        Return dst
    End Function

    Public Function ReadIRSTTable(ByVal IRSTTableFilePath As String) As F4Structs.IRDataType()
        ReadIRSTTable = Nothing
        If Not System.IO.File.Exists(IRSTTableFilePath) Then Exit Function
        Dim reader As New System.IO.FileStream(IRSTTableFilePath, FileMode.Open, FileAccess.Read)
        ' VB array bounds are inclusive, so the buffer is one byte longer than the file; only the
        ' first Length bytes are filled.
        Dim strBuffer(CInt(reader.Length)) As Byte
        reader.Read(strBuffer, 0, CInt(reader.Length))
        reader.Close()
        Dim offset As Integer = 0
        ' Layout is an Int16 count followed by count records of 20 bytes each, so three records
        ' make a 62-byte file. A count of 0 yields an empty array.
        Dim numIRSTs As Short = BitConverter.ToInt16(strBuffer, offset)
        offset += 2
        Dim myICDs(numIRSTs - 1) As F4Structs.IRDataType
        Dim MyIRST As F4Structs.IRDataType
        For i As Integer = 0 To numIRSTs - 1
            ' The binary format carries no name, so Name stays unset for records read here.
            MyIRST = New F4Structs.IRDataType
            MyIRST.NominalRange = BitConverter.ToSingle(strBuffer, offset)
            offset += 4
            MyIRST.FOVHalfAngle = BitConverter.ToSingle(strBuffer, offset)
            offset += 4
            MyIRST.GimbalLimitHalfAngle = BitConverter.ToSingle(strBuffer, offset)
            offset += 4
            MyIRST.GroundFactor = BitConverter.ToSingle(strBuffer, offset)
            offset += 4
            MyIRST.FlareChance = BitConverter.ToSingle(strBuffer, offset)
            offset += 4
            myICDs(i) = MyIRST
        Next
        ReadIRSTTable = myICDs
    End Function

    Public Function WriteFalconICD(ByVal ICD() As F4Structs.IRDataType) As Byte()
        Dim out(0) As Byte
        Dim offset As Integer = 0
        Dim tmp(2) As Byte
        Dim tmpICD() As Byte
        ' GetBytes of an Integer gives four bytes, and only the first two are copied. On a
        ' little-endian machine these are the low 16 bits, matching the Int16 count that
        ' ReadIRSTTable reads; counts above 32767 would not read back the same.
        tmp = BitConverter.GetBytes(ICD.Length)
        ' out starts with one placeholder byte and is resized to exactly the two count bytes
        ' before any record is appended.
        Array.Resize(out, 2)
        Array.Copy(tmp, 0, out, offset, 2)
        offset += 2
        For i As Integer = 0 To ICD.Length - 1
            tmpICD = WriteICD(ICD(i))
            ' Each record grows the buffer by its 20 bytes and is copied at the running offset, so
            ' three records end at 62 bytes.
            Array.Resize(out, out.Length + tmpICD.Length)
            Array.Copy(tmpICD, 0, out, offset, tmpICD.Length)
            offset += tmpICD.Length
        Next
        Return out
    End Function

    Public Function WriteICD(ByVal ICD As F4Structs.IRDataType) As Byte()
        Dim out(0) As Byte
        Dim offset As Integer = 0
        Dim tmp(4) As Byte

        ' Fields are written in the same order ReadIRSTTable reads them, each as a four-byte
        ' Single, giving a 20-byte record.
        tmp = BitConverter.GetBytes(ICD.NominalRange)
        Array.Resize(out, 4)
        Array.Copy(tmp, 0, out, offset, 4)
        offset += 4
        tmp = BitConverter.GetBytes(ICD.FOVHalfAngle)
        Array.Resize(out, out.Length + 4)
        Array.Copy(tmp, 0, out, offset, 4)
        offset += 4
        tmp = BitConverter.GetBytes(ICD.GimbalLimitHalfAngle)
        Array.Resize(out, out.Length + 4)
        Array.Copy(tmp, 0, out, offset, 4)
        offset += 4
        tmp = BitConverter.GetBytes(ICD.GroundFactor)
        Array.Resize(out, out.Length + 4)
        Array.Copy(tmp, 0, out, offset, 4)
        offset += 4
        tmp = BitConverter.GetBytes(ICD.FlareChance)
        Array.Resize(out, out.Length + 4)
        Array.Copy(tmp, 0, out, offset, 4)
        offset += 4
        Return out
    End Function

    Public Function ReadXmlIRST(ByVal IRSTTableFilePath As String) As F4Structs.IRDataType()
        If Not System.IO.File.Exists(IRSTTableFilePath) Then Return Nothing
        ' Starts empty, so a file with no ICD elements returns a zero-length array rather than
        ' Nothing.
        Dim irstData() As F4Structs.IRDataType = New F4Structs.IRDataType() {}
        Dim c As Integer
        Dim elementName As String
        Dim sTmp As String
        ' Feet per nautical mile and radians per degree convert the XML's display units into the
        ' stored units.
        Dim nm2ft As Single = 6076.211F
        Dim deg2rad As Single = CSng(Math.PI) / 180.0F

        Using xmlFile As XmlReader = XmlReader.Create(IRSTTableFilePath)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            Do While xmlFile.NodeType = XmlNodeType.Element OrElse xmlFile.Read
                If xmlFile.IsStartElement Then
                    If xmlFile.Name <> "ICDRecords" Then
                        If xmlFile.Name = "ICD" Then
                            ' Each ICD start tag appends a record with a default name "IRST n",
                            ' with n zero-based. Later child elements fill the newest record until
                            ' the next ICD.
                            c += 1
                            ReDim Preserve irstData(c - 1)
                            irstData(c - 1).Name = "IRST " & CStr(c - 1)
                        End If
                    End If
                End If
                If xmlFile.NodeType = XmlNodeType.Element Then
                    elementName = xmlFile.Name
                    ' Moving onto the element's content makes Value the element's text.
                    xmlFile.Read()
                    ' Text that is empty or spans lines becomes empty. Elements not named in the
                    ' Select, such as ICD itself, change nothing.
                    If String.IsNullOrEmpty(xmlFile.Value) OrElse xmlFile.Value.Contains(Environment.NewLine) Then
                        sTmp = ""
                    Else
                        sTmp = xmlFile.Value
                    End If
                    Select Case elementName
                        Case "Name"
                            irstData(c - 1).Name = sTmp
                        Case "DetectionRange"
                            ' XML holds full values in display units. For example, DetectionRange
                            ' 10 becomes 60762.11 feet, FOV 60 becomes a 30 degree half angle of
                            ' about 0.5236 radians, and FlareChance 25 becomes 0.25. Non-numeric
                            ' text leaves the field at its previous value.
                            If IsNumeric(sTmp) Then irstData(c - 1).NominalRange = CDbl(sTmp) * nm2ft
                        Case "FOV"
                            If IsNumeric(sTmp) Then irstData(c - 1).FOVHalfAngle = CDbl(sTmp) / 2 * deg2rad
                        Case "GimbalLimit"
                            If IsNumeric(sTmp) Then irstData(c - 1).GimbalLimitHalfAngle = CDbl(sTmp) / 2 * deg2rad
                        Case "GroundFactor"
                            If IsNumeric(sTmp) Then irstData(c - 1).GroundFactor = CSng(sTmp)
                        Case "FlareChance"
                            If IsNumeric(sTmp) Then irstData(c - 1).FlareChance = CDbl(sTmp) / 100
                    End Select
                End If
            Loop
        End Using
        Return irstData
    End Function

    Public Function WriteXmlICD(ByVal IRSTDataTable() As F4Structs.IRDataType, ByVal fName As String) As Boolean
        If IRSTDataTable Is Nothing Then Return False
        ' Writing goes to a sibling temp file, for example C:\x\falcon4_icd.xml becomes
        ' C:\x\falcon4_icd_Temp.xml, and only afterwards replaces the target.
        Dim sFileName As String = Path.Combine(Path.GetDirectoryName(fName), Path.GetFileNameWithoutExtension(fName) & "_Temp.xml")
        Dim rad2deg As Single = 180.0F / CSng(Math.PI)
        Dim ft2nm As Single = 0.0001646F
        If File.Exists(sFileName) Then File.Delete(sFileName)
        If Not File.Exists(sFileName) Then
            ' create an XmlWriterSettings object with the correct options
            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Indent = True
            settings.IndentChars = ("    ")
            ' create the XmlWriter object and write some content
            Dim writer As XmlWriter = XmlWriter.Create(sFileName, settings)
            writer.WriteStartDocument()
            writer.WriteStartElement("ICDRecords")

            For i As Integer = 0 To IRSTDataTable.Length - 1
                writer.WriteStartElement("ICD")
                ' Num is the zero-based index; ReadXmlIRST ignores it and numbers records by their
                ' order.
                writer.WriteAttributeString("Num", CStr(i))
                writer.WriteElementString("Name", IRSTDataTable(i).Name)

                ' A fresh en-US format per record keeps "." as the separator whatever the thread
                ' culture is. NumberDecimalDigits sets both the rounding multiplier and the digits
                ' printed by "F".
                Dim ni As NumberFormatInfo = New CultureInfo("en-US", False).NumberFormat
                ni.NumberDecimalDigits = 1
                Dim multiplier As Single = CSng(Math.Pow(10, ni.NumberDecimalDigits))
                ' Feet become nautical miles rounded to one decimal: 60762.11 × 0.0001646 ≈
                ' 10.0014, times 10 rounds to 100, which gives "10.0".
                writer.WriteElementString("DetectionRange", (Math.Round(IRSTDataTable(i).NominalRange * ft2nm * multiplier) / multiplier).ToString("F", ni))

                ni.NumberDecimalDigits = 1
                multiplier = CSng(Math.Pow(10, ni.NumberDecimalDigits))
                ' The stored half angle is doubled back to a full angle in degrees: 0.5236 ×
                ' 57.2958 × 2 gives "60.0".
                writer.WriteElementString("FOV", (Math.Round(IRSTDataTable(i).FOVHalfAngle * rad2deg * 2 * multiplier) / multiplier).ToString("F", ni))

                ni.NumberDecimalDigits = 1
                multiplier = CSng(Math.Pow(10, ni.NumberDecimalDigits))
                writer.WriteElementString("GimbalLimit", (Math.Round(IRSTDataTable(i).GimbalLimitHalfAngle * rad2deg * 2 * multiplier) / multiplier).ToString("F", ni))

                ni.NumberDecimalDigits = 3
                multiplier = CSng(Math.Pow(10, ni.NumberDecimalDigits))
                ' GroundFactor is written as stored, at three decimals, so 0.75 becomes "0.750".
                writer.WriteElementString("GroundFactor", (Math.Round(IRSTDataTable(i).GroundFactor * multiplier) / multiplier).ToString("F", ni))

                ni.NumberDecimalDigits = 1
                multiplier = CSng(Math.Pow(10, ni.NumberDecimalDigits))
                ' The fraction becomes a percentage, so 0.25 is written as "25.0".
                writer.WriteElementString("FlareChance", (Math.Round(IRSTDataTable(i).FlareChance * 100 * multiplier) / multiplier).ToString("F", ni))

                writer.WriteEndElement()
            Next

            writer.WriteEndDocument()
            writer.Close()
            writer = Nothing
            ' Appends a trailing newline after the writer has closed the document.
            Using w As StreamWriter = File.AppendText(sFileName)
                w.WriteLine("")
            End Using

        End If
        ' The target is deleted and replaced by the temp copy, then the temp file is removed.
        ' Reaching here always returns True; exceptions are not caught in this method.
        If File.Exists(fName) Then File.Delete(fName)
        File.Copy(sFileName, fName)
        If File.Exists(sFileName) Then File.Delete(sFileName)
        Return True
    End Function

End Class
