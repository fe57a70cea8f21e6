' Loads, saves and converts a table of visual sensor records, each holding a detection range and
' four scan angles (top, bottom, left, right), between a packed binary file, an XML file and
' in-memory arrays. LoadVSD picks the format and the fallback path, then hands off to
' ReadVisualTable for binary or ReadXmlVSD for XML. SaveVSD writes through WriteXmlVSD for XML, or
' through WriteFalconVSD and WriteVSD for binary. The binary file stores range in feet and angles
' in radians. The XML file stores range in nautical miles and angles in degrees, so every XML read
' or write converts units.
Imports System.IO
Imports System.Math
Imports System.Globalization

Public Class VisualDataTable


    ''' <summary>
    ''' Returns the loaded array, or Nothing if none of the candidate files exists. ReadXml is
    ''' ByRef: it is cleared whenever the binary file is used in place of a requested XML file, so
    ''' the caller saves back in the format that was actually read.
    ''' </summary>
    Public Function LoadVSD(ByVal DefaultDir As String, ByVal fName As String, ByRef ReadXml As Boolean) As F4Structs.VisualDataType()
        ' The en-US culture with "." as decimal separator is set on the calling thread before any
        ' parsing. IsNumeric and CDbl in ReadXmlVSD then accept values such as "5.5" whatever the
        ' machine's regional settings. The change stays in effect on that thread after this method
        ' returns.
        Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        Dim tmpVisualDataTable() As F4Structs.VisualDataType = Nothing
        If ReadXml Then
            If IO.File.Exists(fName) Then
                tmpVisualDataTable = ReadXmlVSD(fName)
            Else
                ' Falls back to the binary file beside the requested XML path. For example,
                ' "C:\Data\FALCON4_VSD.xml" becomes "c:\data\falcon4.vsd". If the name does not
                ' contain falcon4_vsd.xml, the replace changes nothing and the same path is tested
                ' again.
                fName = LCase(fName)
                fName = fName.Replace("falcon4_vsd.xml", "falcon4.vsd")
                If IO.File.Exists(fName) Then
                    tmpVisualDataTable = ReadVisualTable(fName)
                    ReadXml = False
                Else
                    ' Neither the given path nor its binary twin exists, so the same
                    ' XML-then-binary order is tried in DefaultDir. DefaultDir is concatenated
                    ' directly and must already end with a path separator.
                    fName = DefaultDir & "falcon4_vsd.xml"
                    If IO.File.Exists(fName) Then
                        tmpVisualDataTable = ReadXmlVSD(fName)
                    Else
                        fName = LCase(fName)
                        fName = fName.Replace("falcon4_vsd.xml", "falcon4.vsd")
                        If IO.File.Exists(fName) Then
                            tmpVisualDataTable = ReadVisualTable(fName)
                            ReadXml = False
                        End If
                    End If
                End If
            End If
        Else
            If IO.File.Exists(fName) Then
                tmpVisualDataTable = ReadVisualTable(fName)
            Else
                ' The binary-only path has a single fallback: the default file in DefaultDir.
                fName = DefaultDir & "falcon4.vsd"
                If IO.File.Exists(fName) Then
                    tmpVisualDataTable = ReadVisualTable(fName)
                End If
            End If
        End If
        Return tmpVisualDataTable
    End Function

    '<falcon4_vsd.xml cmdLine="-vsd">
    'File sets the based detection ranges and scan angles for certain sensors.

    Public Function SaveVSD(ByVal VisualDataTable() As F4Structs.VisualDataType, ByVal fName As String, ByRef ReadXml As Boolean) As Boolean
        ' ReadXml is passed ByRef for symmetry with LoadVSD but is only read here. True selects
        ' XML, False selects the packed binary layout.
        Dim IsSaved As Boolean = False
        If IsNothing(VisualDataTable) Then
            Return False
        Else
            If ReadXml Then
                IsSaved = WriteXmlVSD(VisualDataTable, fName)
            Else
                ' The whole binary image is built in memory first. FileMode.Create then truncates
                ' any existing file. An exception while opening or writing yields False instead of
                ' propagating.
                Dim OutputData() As Byte = WriteFalconVSD(VisualDataTable)
                Try
                    Using fOut As New FileStream(fName, FileMode.Create)
                        fOut.Write(OutputData, 0, OutputData.Length)
                        fOut.Close()
                        IsSaved = True
                    End Using
                Catch ex As Exception
                    IsSaved = False
                End Try
            End If
            Return IsSaved
        End If
    End Function

    ''' <summary>
    ''' Builds a new record by assigning each of the six fields one by one. ByRef is not used to
    ''' modify src.
    ''' </summary>
    Public Function CopyVisualDataType(ByRef src As F4Structs.VisualDataType) As F4Structs.VisualDataType
        Dim tmpVisualDataType As New F4Structs.VisualDataType
        tmpVisualDataType.bottom = src.bottom
        tmpVisualDataType.left = src.left
        tmpVisualDataType.Name = src.Name
        tmpVisualDataType.nominalRange = src.nominalRange
        tmpVisualDataType.right = src.right
        tmpVisualDataType.top = src.top
        Return tmpVisualDataType
    End Function

    ''' <summary>
    ''' Reads the whole file into memory. The layout is a little-endian Int16 record count, followed
    ''' by 20 bytes per record: five Singles in the order nominalRange, top, bottom, left, right. A
    ''' count of 3, for example, spans 2 + 3 × 20 = 62 bytes. The binary layout has no name field,
    ''' so Name is left unset on every record.
    ''' </summary>
    Public Function ReadVisualTable(ByVal VisualTableFilePath As String) As F4Structs.VisualDataType()
        If Not File.Exists(VisualTableFilePath) Then
            Return Nothing
        End If
        Dim VisualDatFile As FileStream = New FileStream(VisualTableFilePath, FileMode.Open, FileAccess.Read)
        Dim VisualDatByteBuff(CInt(VisualDatFile.Length)) As Byte
        VisualDatFile.Read(VisualDatByteBuff, 0, CInt(VisualDatFile.Length))
        VisualDatFile.Close()
        Dim offset As Integer = 0
        Dim NumOfVisual As Short = BitConverter.ToInt16(VisualDatByteBuff, offset)
        offset += 2
        ' The array size comes only from the count in the header. The reads that follow assume the
        ' file holds that many full records.
        Dim tmpVSD(NumOfVisual - 1) As F4Structs.VisualDataType
        For i As Integer = 0 To NumOfVisual - 1
            Dim tmpVisualType As New F4Structs.VisualDataType
            tmpVisualType.nominalRange = BitConverter.ToSingle(VisualDatByteBuff, offset)
            offset += 4
            tmpVisualType.top = BitConverter.ToSingle(VisualDatByteBuff, offset)
            offset += 4
            tmpVisualType.bottom = BitConverter.ToSingle(VisualDatByteBuff, offset)
            offset += 4
            tmpVisualType.left = BitConverter.ToSingle(VisualDatByteBuff, offset)
            offset += 4
            tmpVisualType.right = BitConverter.ToSingle(VisualDatByteBuff, offset)
            offset += 4
            tmpVSD(i) = tmpVisualType
        Next
        Return tmpVSD
    End Function

    ''' <summary>
    ''' Mirrors ReadVisualTable. The Int32 length is converted to bytes and only its first two are
    ''' copied, forming the Int16 count. Each record's 20 bytes from WriteVSD are then appended,
    ''' with the array grown to fit each time. Names are not written.
    ''' </summary>
    Public Function WriteFalconVSD(ByVal VSD() As F4Structs.VisualDataType) As Byte()
        Dim OutputData() As Byte = New Byte() {0}
        Dim offset As Integer = 0
        Dim tmpData() As Byte = BitConverter.GetBytes(VSD.Length)
        Array.Resize(OutputData, 2)
        Array.Copy(tmpData, 0, OutputData, offset, 2)
        offset += 2
        For i As Integer = 0 To VSD.Length - 1
            tmpData = WriteVSD(VSD(i))
            Array.Resize(OutputData, OutputData.Length + tmpData.Length)
            Array.Copy(tmpData, 0, OutputData, offset, tmpData.Length)
            offset += tmpData.Length
        Next
        Return OutputData
    End Function

    ''' <summary>
    ''' Produces exactly 20 bytes for one record. The field order must match the reads in
    ''' ReadVisualTable, or values would land in the wrong fields on reload.
    ''' </summary>
    Private Function WriteVSD(ByVal VSD As F4Structs.VisualDataType) As Byte()
        Dim OutputData() As Byte = New Byte() {0}
        Dim offset As Integer = 0
        Dim tmpData() As Byte = BitConverter.GetBytes(VSD.nominalRange)
        Array.Resize(OutputData, 4)
        Array.Copy(tmpData, 0, OutputData, offset, 4)
        offset += 4
        tmpData = BitConverter.GetBytes(VSD.top)
        Array.Resize(OutputData, OutputData.Length + 4)
        Array.Copy(tmpData, 0, OutputData, offset, 4)
        offset += 4
        tmpData = BitConverter.GetBytes(VSD.bottom)
        Array.Resize(OutputData, OutputData.Length + 4)
        Array.Copy(tmpData, 0, OutputData, offset, 4)
        offset += 4
        tmpData = BitConverter.GetBytes(VSD.left)
        Array.Resize(OutputData, OutputData.Length + 4)
        Array.Copy(tmpData, 0, OutputData, offset, 4)
        offset += 4
        tmpData = BitConverter.GetBytes(VSD.right)
        Array.Resize(OutputData, OutputData.Length + 4)
        Array.Copy(tmpData, 0, OutputData, offset, 4)
        offset += 4
        Return OutputData
    End Function

    '---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------

    Public Function ReadXmlVSD(ByVal VisualTableFilePath As String) As F4Structs.VisualDataType()
        ' Builds one record per VSD element, growing the array by one each time. Child elements
        ' then fill the most recent record.
        If Not File.Exists(VisualTableFilePath) Then
            Return Nothing
        End If
        Dim tmpVSD(-1) As F4Structs.VisualDataType
        Dim Index As Integer
        Dim sValue As String
        ' Both factors convert on read. For example, DetectionRange 5 becomes 5 × 6076.211 =
        ' 30381.055 feet. ScanAngleTop 30 becomes 30 × 0.01745329 ≈ 0.5236 radians.
        Dim DegreesToRadians As Single = 0.01745329F
        Dim NauticalMilesToFeet As Single = 6076.211F
        Using xmlReader As Xml.XmlReader = Xml.XmlReader.Create(VisualTableFilePath)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While xmlReader.NodeType = Xml.XmlNodeType.Element OrElse xmlReader.Read
                If xmlReader.IsStartElement Then

                    'Return only when you have START tag  
                    Select Case xmlReader.Name
                        Case "VSDRecords"
                        Case "VSD"
                            ' Index counts VSD elements, so Index - 1 is always the slot of the
                            ' current record. The default name "Visual n" uses that zero-based
                            ' slot and stays unless a Name child follows.
                            Index += 1
                            Array.Resize(tmpVSD, Index)
                            tmpVSD(Index - 1).Name = "Visual " & Index - 1
                    End Select
                End If
                If xmlReader.NodeType = Xml.XmlNodeType.Element Then
                    Dim AvionicPropName As String = xmlReader.Name
                    ' Moves to the element's content. For a leaf element this is the text node.
                    ' For a container such as VSD it is usually whitespace, which contains a
                    ' newline and is turned into "".
                    xmlReader.Read()
                    ' Blank or newline-bearing values become "". The IsNumeric checks below then
                    ' skip them, so a missing or empty numeric element leaves that field at its
                    ' prior value.
                    sValue = If(String.IsNullOrEmpty(xmlReader.Value) OrElse (xmlReader.Value.Contains(Environment.NewLine)), "", xmlReader.Value)
                    If AvionicPropName = "Name" Then
                        tmpVSD(Index - 1).Name = sValue
                    End If
                    If AvionicPropName = "DetectionRange" AndAlso IsNumeric(sValue) Then
                        tmpVSD(Index - 1).nominalRange = CSng(CDbl(sValue) * NauticalMilesToFeet)
                    End If

                    If AvionicPropName = "ScanAngleTop" AndAlso IsNumeric(sValue) Then
                        tmpVSD(Index - 1).top = CSng(CDbl(sValue) * DegreesToRadians)
                    End If
                    If AvionicPropName = "ScanAngleBottom" AndAlso IsNumeric(sValue) Then
                        tmpVSD(Index - 1).bottom = CSng(CDbl(sValue) * DegreesToRadians)
                    End If
                    If AvionicPropName = "ScanAngleLeft" AndAlso IsNumeric(sValue) Then
                        tmpVSD(Index - 1).left = CSng(CDbl(sValue) * DegreesToRadians)
                    End If
                    If AvionicPropName = "ScanAngleRight" AndAlso IsNumeric(sValue) Then
                        tmpVSD(Index - 1).right = CSng(CDbl(sValue) * DegreesToRadians)
                    End If
                End If
            End While
        End Using
        Return tmpVSD
    End Function

    ''' <summary>
    ''' Reads an XML file holding one record into a single value, with all fields first reset to
    ''' zero or "". The loop is the same as in ReadXmlVSD. Because every child writes into the same
    ''' variable, a file with several VSD elements ends up holding the last value seen for each
    ''' field.
    ''' </summary>
    Public Function ReadXmlVSD_Single(ByVal VisualFilePath As String) As F4Structs.VisualDataType
        If Not File.Exists(VisualFilePath) Then
            Return Nothing
        End If
        Dim tmpVSD As New F4Structs.VisualDataType
        Dim Index As Integer
        Dim sValue As String
        Dim DegreesToRadians As Single = 0.01745329F
        Dim NauticalMilesToFeet As Single = 6076.211F
        tmpVSD.Name = ""
        tmpVSD.nominalRange = 0
        tmpVSD.bottom = 0
        tmpVSD.top = 0
        tmpVSD.left = 0
        tmpVSD.right = 0
        Using xmlReader As Xml.XmlReader = Xml.XmlReader.Create(VisualFilePath)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While xmlReader.NodeType = Xml.XmlNodeType.Element OrElse xmlReader.Read
                If xmlReader.IsStartElement Then

                    'Return only when you have START tag  
                    Select Case xmlReader.Name
                        Case "VSDRecords"
                        Case "VSD"
                            ' Index is counted here but never used to select a target; all values
                            ' go into tmpVSD.
                            Index += 1
                    End Select
                End If
                If xmlReader.NodeType = Xml.XmlNodeType.Element Then

                    Dim AvionicPropName As String = xmlReader.Name
                    xmlReader.Read()
                    sValue = If(String.IsNullOrEmpty(xmlReader.Value) OrElse (xmlReader.Value.Contains(Environment.NewLine)), "", xmlReader.Value)
                    If AvionicPropName = "Name" Then
                        tmpVSD.Name = sValue
                    End If
                    If AvionicPropName = "DetectionRange" AndAlso IsNumeric(sValue) Then
                        tmpVSD.nominalRange = CSng(CDbl(sValue) * NauticalMilesToFeet)
                    End If

                    If AvionicPropName = "ScanAngleTop" AndAlso IsNumeric(sValue) Then
                        tmpVSD.top = CSng(CDbl(sValue) * DegreesToRadians)
                    End If
                    If AvionicPropName = "ScanAngleBottom" AndAlso IsNumeric(sValue) Then
                        tmpVSD.bottom = CSng(CDbl(sValue) * DegreesToRadians)
                    End If
                    If AvionicPropName = "ScanAngleLeft" AndAlso IsNumeric(sValue) Then
                        tmpVSD.left = CSng(CDbl(sValue) * DegreesToRadians)
                    End If
                    If AvionicPropName = "ScanAngleRight" AndAlso IsNumeric(sValue) Then
                        tmpVSD.right = CSng(CDbl(sValue) * DegreesToRadians)
                    End If

                End If
            End While
        End Using
        Return tmpVSD
    End Function

    ''' <summary>
    ''' Any existing file is deleted first, so the output is always written fresh. It has a
    ''' VSDRecords root, and each record is a VSD element with a zero-based Num attribute and five
    ''' child elements. Units are converted back to nautical miles and degrees, the inverse of
    ''' ReadXmlVSD.
    ''' </summary>
    Public Function WriteXmlVSD(ByVal VisualDataTable() As F4Structs.VisualDataType, ByVal fName As String) As Boolean
        If VisualDataTable Is Nothing Then
            Return False
        Else
            If File.Exists(fName) Then File.Delete(fName)
            Dim RadiansToDegrees As Single = 57.29578F
            ' This is roughly 1 / 6076.211. A stored 30381.055 feet gives 30381.055 × 0.0001646 ≈
            ' 5.0007, which is written as "5.0" after the rounding below.
            Dim FeetToNauticalMiles As Single = 0.0001646F
            If Not File.Exists(fName) Then
                Dim settings As New Xml.XmlWriterSettings()
                settings.Indent = True
                settings.IndentChars = "    "
                Dim xmlWriter As Xml.XmlWriter = Xml.XmlWriter.Create(fName, settings)
                ' The number format is created from en-US with user overrides disabled, so output
                ' always uses "." regardless of the thread or machine culture. Its
                ' NumberDecimalDigits controls how many decimals the "F" format prints.
                Dim nfi As Globalization.NumberFormatInfo = New Globalization.CultureInfo("en-US", False).NumberFormat

                Dim Pow As Double
                Dim OutValue As Double

                With xmlWriter
                    .WriteStartDocument()
                    .WriteStartElement("VSDRecords")
                    For i As Integer = 0 To VisualDataTable.Length - 1
                        .WriteStartElement("VSD")
                        .WriteAttributeString("Num", i)
                        .WriteElementString("Name", VisualDataTable(i).Name)
                        'feet to NauticalMile
                        '--------------------------------------------------------------------------------
                        nfi.NumberDecimalDigits = 1
                        ' Rounds to one decimal, with halves away from zero. The value is scaled
                        ' by 10, rounded to a whole number, then scaled back. For example, 5.0007
                        ' gives 50.007, then 50, then 5.0.
                        Pow = Math.Pow(10, nfi.NumberDecimalDigits)
                        OutValue = VisualDataTable(i).nominalRange
                        OutValue *= FeetToNauticalMiles
                        OutValue *= Pow
                        OutValue = Math.Round(OutValue, MidpointRounding.AwayFromZero)
                        OutValue /= Pow
                        .WriteElementString("DetectionRange", OutValue.ToString("F", nfi))
                        '--------------------------------------------------------------------------------
                        'END feet to NauticalMile
                        'Conversion from Rad to Deg
                        '--------------------------------------------------------------------------------
                        nfi.NumberDecimalDigits = 1
                        Pow = Math.Pow(10, nfi.NumberDecimalDigits)
                        OutValue = VisualDataTable(i).top
                        ' Converts radians back to degrees before rounding. For example, 0.5235987
                        ' × 57.29578 ≈ 29.99999, which rounds to 30.0 and restores the value
                        ' originally read in degrees.
                        OutValue *= RadiansToDegrees
                        OutValue *= Pow
                        OutValue = Math.Round(OutValue, MidpointRounding.AwayFromZero)
                        OutValue /= Pow
                        .WriteElementString("ScanAngleTop", OutValue.ToString("F", nfi))
                        ' END conversion from Rad to Deg
                        '--------------------------------------------------------------------------------
                        'Conversion from Rad to Deg
                        '--------------------------------------------------------------------------------
                        nfi.NumberDecimalDigits = 1
                        ' Same one-decimal degree conversion as ScanAngleTop, here for the bottom
                        ' angle.
                        Pow = Math.Pow(10, nfi.NumberDecimalDigits)
                        OutValue = VisualDataTable(i).bottom
                        OutValue *= RadiansToDegrees
                        OutValue *= Pow
                        OutValue = Math.Round(OutValue, MidpointRounding.AwayFromZero)
                        OutValue /= Pow
                        .WriteElementString("ScanAngleBottom", OutValue.ToString("F", nfi))
                        ' END conversion from Rad to Deg
                        '--------------------------------------------------------------------------------
                        'Conversion from Rad to Deg
                        '--------------------------------------------------------------------------------
                        nfi.NumberDecimalDigits = 1
                        ' Same one-decimal degree conversion, here for the left angle.
                        Pow = Math.Pow(10, nfi.NumberDecimalDigits)
                        OutValue = VisualDataTable(i).left
                        OutValue *= RadiansToDegrees
                        OutValue *= Pow
                        OutValue = Math.Round(OutValue, MidpointRounding.AwayFromZero)
                        OutValue /= Pow
                        .WriteElementString("ScanAngleLeft", OutValue.ToString("F", nfi))
                        ' END conversion from Rad to Deg
                        '--------------------------------------------------------------------------------
                        'Conversion from Rad to Deg
                        '--------------------------------------------------------------------------------
                        nfi.NumberDecimalDigits = 1
                        ' Same one-decimal degree conversion, here for the right angle.
                        Pow = Math.Pow(10, nfi.NumberDecimalDigits)
                        OutValue = VisualDataTable(i).right
                        OutValue *= RadiansToDegrees
                        OutValue *= Pow
                        OutValue = Math.Round(OutValue, MidpointRounding.AwayFromZero)
                        OutValue /= Pow
                        .WriteElementString("ScanAngleRight", OutValue.ToString("F", nfi))
                        ' END conversion from Rad to Deg
                        '--------------------------------------------------------------------------------
                        .WriteEndElement()
                    Next i
                    ' WriteEndDocument closes every open element, including the VSDRecords root.
                    ' Close then flushes and releases the file so it can be reopened for
                    ' appending.
                    .WriteEndDocument()
                    .Close()
                End With
                ' Appends one line break after the closing root tag, so the file ends with a
                ' newline.
                Using sw As StreamWriter = File.AppendText(fName)
                    sw.WriteLine("")
                End Using


            End If

            ' True is returned once writing finishes. An exception from the writer propagates to
            ' the caller instead of being turned into False.
            Return True
        End If
    End Function


End Class
