' Loads and saves a table of radar records in one of two forms: a packed binary .rcd file or an
' indented XML file. LoadRCD picks the file and the format. It falls back from XML to binary and
' from the given path to DefaultDir, and sets its ByRef flag to the format it actually read.
' SaveRCD uses the same flag to choose a writer, so passing one variable to both keeps the file in
' the format it came from. ReadRadarTable and WriteFalconRCD/WriteRCD must agree on field order
' and sizes. ReadXmlRCD converts XML units into the stored ones, and WriteXmlRCD converts them
' back with rounding.
Imports System.IO
Imports System.Xml
Imports System.Math

''' <summary>
''' Has no fields, so every method works only on its arguments and the files they name.
''' </summary>
Public Class RadarTable

    ''' <summary>
    ''' Returns Nothing when no file is found. With ReadXml set, four paths are tried in order:
    ''' fName as XML, fName with "falcon4_rcd.xml" swapped for "falcon4.rcd" as binary, DefaultDir's
    ''' XML, then DefaultDir's binary. ReadXml is set to False only when a binary file was used.
    ''' </summary>
    Public Function LoadRCD(ByVal DefaultDir As String, ByVal fName As String, ByRef ReadXml As Boolean) As F4Structs.RadarDataType()
        ' The culture change stays on the calling thread after return. ReadXmlRCD relies on it,
        ' because its IsNumeric, CDbl and CSng calls parse with the current culture, so "12.5" is
        ' read as twelve and a half.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."

        Dim RadarDataTable As F4Structs.RadarDataType() = Nothing

        If ReadXml Then
            If File.Exists(fName) Then
                RadarDataTable = ReadXmlRCD(fName)
            Else
                ' The whole path is lower-cased before the swap, so the replacement matches
                ' regardless of the case of the name. If the name does not contain
                ' "falcon4_rcd.xml", the path stays the same and the existence check fails again.
                fName = LCase(fName)
                fName = fName.Replace("falcon4_rcd.xml", "falcon4.rcd") ' try replacing .xml file with .rcd
                If File.Exists(fName) Then
                    RadarDataTable = ReadRadarTable(fName)
                    ReadXml = False
                Else
                    ' DefaultDir is joined without a separator, so it has to end in one for the
                    ' file to be looked for inside that directory.
                    fName = DefaultDir & "falcon4_rcd.xml" ' try Falcon directory
                    If File.Exists(fName) Then
                        RadarDataTable = ReadXmlRCD(fName)
                    Else
                        fName = LCase(fName)
                        fName = fName.Replace("falcon4_rcd.xml", "falcon4.rcd") ' try replacing .xml file with .rcd
                        If File.Exists(fName) Then
                            RadarDataTable = ReadRadarTable(fName)
                            ReadXml = False
                        End If
                    End If
                End If
            End If
        Else
            ' In binary mode no XML file is ever tried, and ReadXml stays False.
            If File.Exists(fName) Then
                RadarDataTable = ReadRadarTable(fName)
            Else
                fName = DefaultDir & "falcon4.rcd" ' try Falcon directory
                If File.Exists(fName) Then
                    RadarDataTable = ReadRadarTable(fName)
                End If
            End If
        End If

        Return RadarDataTable
    End Function

    ''' <summary>
    ''' Returns False for a Nothing table. ReadXml is only read here, never changed. Exceptions from
    ''' WriteXmlRCD are not caught and reach the caller, while failures in the binary write are
    ''' turned into False.
    ''' </summary>
    Public Function SaveRCD(ByVal RadarDataTable() As F4Structs.RadarDataType, ByVal fName As String, ByRef ReadXml As Boolean) As Boolean
        Dim Written As Boolean = False

        If IsNothing(RadarDataTable) Then
            Return False
        End If

        If ReadXml Then
            Written = WriteXmlRCD(RadarDataTable, fName)
        Else
            ' The whole file image is built in memory first, so the target is opened only once all
            ' records have been serialized.
            Dim RCDfile() As Byte = WriteFalconRCD(RadarDataTable)
            ' Write the new .rcd file
            Try

                ' FileMode.Create replaces any existing file of that name.
                Using RCDstream As FileStream = New FileStream(fName, FileMode.Create)
                    RCDstream.Write(RCDfile, 0, RCDfile.Length)
                    RCDstream.Close()
                    Written = True
                End Using
            Catch ex As Exception
                Written = False
            End Try
        End If

        Return Written
    End Function

    ''' <summary>
    ''' Copies field by field. Lethality is an array, so the copy holds the same array as src, and
    ''' changing an element through one is seen through the other. src is passed ByRef but is not
    ''' changed.
    ''' </summary>
    Public Function CopyRadarDataType(ByRef src As F4Structs.RadarDataType) As F4Structs.RadarDataType
        Dim dest As F4Structs.RadarDataType

        dest.BeamHalfAngle = src.BeamHalfAngle
        dest.ChaffChance = src.ChaffChance
        dest.CoastTime = src.CoastTime
        dest.flag = src.flag
        dest.JammingPenalty = src.JammingPenalty
        dest.Lethality = src.Lethality
        dest.LookDownPenalty = src.LookDownPenalty
        dest.Name = src.Name
        dest.NominalRange = src.NominalRange
        dest.NotchPenalty = src.NotchPenalty
        dest.NotchSpeed = src.NotchSpeed
        dest.RDRDataInd = src.RDRDataInd
        dest.RWRsound = src.RWRsound
        dest.RWRsymbol = src.RWRsymbol
        dest.ScanHalfAngle = src.ScanHalfAngle
        dest.SweepRate = src.SweepRate

        Return dest
    End Function

    ''' <summary>
    ''' Returns Nothing if the file is missing. The layout is a two-byte record count followed by
    ''' fixed 58-byte records, so a file with 3 records is 2 + 3 × 58 = 176 bytes long. A file
    ''' shorter than its count implies makes a BitConverter call throw.
    ''' </summary>
    Public Function ReadRadarTable(ByVal RadarTableFilePath As String) As F4Structs.RadarDataType()
        If Not File.Exists(RadarTableFilePath) Then
            Return Nothing
        End If

        Dim RadarTable As F4Structs.RadarDataType()

        'Open an input stream for the binary file.
        Dim RCDstream As New FileStream(RadarTableFilePath, FileMode.Open, FileAccess.Read)
        ' Load the file into memory
        Dim RCDfile(CInt(RCDstream.Length)) As Byte
        ' The whole file is read in one call, and every field below is decoded from this buffer by
        ' moving ptr forward.
        RCDstream.Read(RCDfile, 0, CInt(RCDstream.Length))
        RCDstream.Close()

        'First element of the file is a short that defines number of parts
        Dim ptr As Integer = 0
        ' The count is read as a signed 16-bit value; a count of 0 gives an empty array from the
        ' ReDim below.
        Dim count As Short = BitConverter.ToInt16(RCDfile, ptr)
        ptr += 2

        ReDim RadarTable(count - 1)

        ' Each pass consumes exactly 58 bytes, and ptr carries the position from one record to the
        ' next.
        For idx As Integer = 0 To count - 1
            Dim RDR As New F4Structs.RadarDataType

            RDR.RWRsound = BitConverter.ToInt32(RCDfile, ptr)
            ptr += 4
            RDR.RWRsymbol = BitConverter.ToInt16(RCDfile, ptr)
            ptr += 2
            RDR.RDRDataInd = BitConverter.ToInt16(RCDfile, ptr)
            ptr += 2
            ' Lethality gets a new two-element array for each record, index 0 and index 1, in the
            ' order they lie in the file.
            Array.Resize(RDR.Lethality, 2)
            For iLethality As Integer = 0 To 1
                RDR.Lethality(iLethality) = BitConverter.ToSingle(RCDfile, ptr)
                ptr += 4
            Next
            RDR.NominalRange = BitConverter.ToSingle(RCDfile, ptr)
            ptr += 4
            RDR.BeamHalfAngle = BitConverter.ToSingle(RCDfile, ptr)
            ptr += 4
            RDR.ScanHalfAngle = BitConverter.ToSingle(RCDfile, ptr)
            ptr += 4
            RDR.SweepRate = BitConverter.ToSingle(RCDfile, ptr)
            ptr += 4
            ' CoastTime is the only unsigned field in the record.
            RDR.CoastTime = BitConverter.ToUInt32(RCDfile, ptr)
            ptr += 4
            RDR.LookDownPenalty = BitConverter.ToSingle(RCDfile, ptr)
            ptr += 4
            RDR.JammingPenalty = BitConverter.ToSingle(RCDfile, ptr)
            ptr += 4
            RDR.NotchPenalty = BitConverter.ToSingle(RCDfile, ptr)
            ptr += 4
            RDR.NotchSpeed = BitConverter.ToSingle(RCDfile, ptr)
            ptr += 4
            RDR.ChaffChance = BitConverter.ToSingle(RCDfile, ptr)
            ptr += 4
            RDR.flag = BitConverter.ToInt16(RCDfile, ptr)
            ptr += 2
            ' The record is a value type, so storing it copies its fields, though Lethality is
            ' still a reference to the array made above.
            RadarTable(idx) = RDR
        Next

        Return RadarTable
    End Function

    ''' <summary>
    ''' Produces the byte image that ReadRadarTable decodes: a two-byte count followed by each
    ''' record from WriteRCD, appended in array order.
    ''' </summary>
    Public Function WriteFalconRCD(ByVal RCD As F4Structs.RadarDataType()) As Byte()

        Dim TempArray As Byte() = New Byte(0) {}
        Dim RCDStructure As Byte()
        Dim ptr As Integer = 0

        ' Count
        RCDStructure = BitConverter.GetBytes(RCD.Length)
        ' Only the first two bytes of the four-byte Int32 length are kept. With BitConverter's
        ' platform byte order this is the low half that ReadRadarTable reads back as an Int16.
        Array.Resize(TempArray, 2)
        Array.Copy(RCDStructure, 0, TempArray, ptr, 2)
        ptr = ptr + 2

        ' The buffer is resized for every record, and ptr always equals the number of bytes filled
        ' so far.
        For iRecord As Integer = 0 To RCD.Length - 1
            RCDStructure = WriteRCD(RCD(iRecord))
            Array.Resize(TempArray, TempArray.Length + RCDStructure.Length)
            Array.Copy(RCDStructure, 0, TempArray, ptr, RCDStructure.Length)
            ptr = ptr + RCDStructure.Length
        Next

        Return TempArray
    End Function

    ''' <summary>
    ''' Serializes one record in exactly the order and sizes ReadRadarTable reads them, 58 bytes in
    ''' all. Reordering or resizing any step here breaks reading files back. Lethality must hold two
    ''' elements, or indexing it throws.
    ''' </summary>
    Public Function WriteRCD(ByVal RCD As F4Structs.RadarDataType) As Byte()
        Dim TempArray As Byte() = New Byte(0) {}
        Dim ptr As Integer = 0

        ' These preset sizes are replaced by the arrays BitConverter.GetBytes returns; only the
        ' byte counts passed to Array.Copy decide what goes into the record.
        Dim RwrSoundData(4) As Byte
        Dim RdrCoastTime(2) As Byte
        Dim RdrDataIndex(2) As Byte
        Dim RdrLethlHighAlt(4) As Byte
        Dim RdrLethlLowAlt(4) As Byte
        Dim RdrMaxRange(4) As Byte
        Dim RdrSweepRate(4) As Byte
        Dim RwrSpecChar(4) As Byte
        Dim RdrScanArc(4) As Byte
        Dim RdrBeamWidth(4) As Byte
        Dim RdrNotchSpeed(4) As Byte
        Dim RdrLDownDegr(4) As Byte
        Dim RdrJammDegr(4) As Byte
        Dim RdrNotchDegr(4) As Byte
        Dim RdrChaffChance(4) As Byte
        Dim RdrFlags(2) As Byte

        ' The buffer starts as one byte and is set to 4 here, then grows by each field's width, so
        ' its length always equals ptr after each step.
        RwrSoundData = BitConverter.GetBytes(RCD.RWRsound)
        Array.Resize(TempArray, 4)
        Array.Copy(RwrSoundData, 0, TempArray, ptr, 4)
        ptr = ptr + 4

        RwrSpecChar = BitConverter.GetBytes(RCD.RWRsymbol)
        Array.Resize(TempArray, TempArray.Length + 2)
        Array.Copy(RwrSpecChar, 0, TempArray, ptr, 2)
        ptr = ptr + 2

        RdrDataIndex = BitConverter.GetBytes(RCD.RDRDataInd)
        Array.Resize(TempArray, TempArray.Length + 2)
        Array.Copy(RdrDataIndex, 0, TempArray, ptr, 2)
        ptr = ptr + 2

        RdrLethlHighAlt = BitConverter.GetBytes(RCD.Lethality(0))
        Array.Resize(TempArray, TempArray.Length + 4)
        Array.Copy(RdrLethlHighAlt, 0, TempArray, ptr, 4)
        ptr = ptr + 4

        RdrLethlLowAlt = BitConverter.GetBytes(RCD.Lethality(1))
        Array.Resize(TempArray, TempArray.Length + 4)
        Array.Copy(RdrLethlLowAlt, 0, TempArray, ptr, 4)
        ptr = ptr + 4

        RdrMaxRange = BitConverter.GetBytes(RCD.NominalRange)
        Array.Resize(TempArray, TempArray.Length + 4)
        Array.Copy(RdrMaxRange, 0, TempArray, ptr, 4)
        ptr = ptr + 4

        RdrBeamWidth = BitConverter.GetBytes(RCD.BeamHalfAngle)
        Array.Resize(TempArray, TempArray.Length + 4)
        Array.Copy(RdrBeamWidth, 0, TempArray, ptr, 4)
        ptr = ptr + 4

        RdrScanArc = BitConverter.GetBytes(RCD.ScanHalfAngle)
        Array.Resize(TempArray, TempArray.Length + 4)
        Array.Copy(RdrScanArc, 0, TempArray, ptr, 4)
        ptr = ptr + 4

        RdrSweepRate = BitConverter.GetBytes(RCD.SweepRate)
        Array.Resize(TempArray, TempArray.Length + 4)
        Array.Copy(RdrSweepRate, 0, TempArray, ptr, 4)
        ptr = ptr + 4

        ' Four bytes are written, matching the UInt32 read in ReadRadarTable.
        RdrCoastTime = BitConverter.GetBytes(RCD.CoastTime)
        Array.Resize(TempArray, TempArray.Length + 4)
        Array.Copy(RdrCoastTime, 0, TempArray, ptr, 4)
        ptr = ptr + 4

        RdrLDownDegr = BitConverter.GetBytes(RCD.LookDownPenalty)
        Array.Resize(TempArray, TempArray.Length + 4)
        Array.Copy(RdrLDownDegr, 0, TempArray, ptr, 4)
        ptr = ptr + 4

        RdrJammDegr = BitConverter.GetBytes(RCD.JammingPenalty)
        Array.Resize(TempArray, TempArray.Length + 4)
        Array.Copy(RdrJammDegr, 0, TempArray, ptr, 4)
        ptr = ptr + 4

        RdrNotchDegr = BitConverter.GetBytes(RCD.NotchPenalty)
        Array.Resize(TempArray, TempArray.Length + 4)
        Array.Copy(RdrNotchDegr, 0, TempArray, ptr, 4)
        ptr = ptr + 4

        RdrNotchSpeed = BitConverter.GetBytes(RCD.NotchSpeed)
        Array.Resize(TempArray, TempArray.Length + 4)
        Array.Copy(RdrNotchSpeed, 0, TempArray, ptr, 4)
        ptr = ptr + 4

        RdrChaffChance = BitConverter.GetBytes(RCD.ChaffChance)
        Array.Resize(TempArray, TempArray.Length + 4)
        Array.Copy(RdrChaffChance, 0, TempArray, ptr, 4)
        ptr = ptr + 4

        ' The two-byte flag closes the record, so the next record in WriteFalconRCD starts right
        ' after it.
        RdrFlags = BitConverter.GetBytes(RCD.flag)
        Array.Resize(TempArray, TempArray.Length + 2)
        Array.Copy(RdrFlags, 0, TempArray, ptr, 2)
        ptr = ptr + 2

        Return TempArray
    End Function

    ''' <summary>
    ''' Returns Nothing if the file is missing and an empty array if it has no RCD elements. Each
    ''' RCD start tag appends a record, and each following field element fills that last record. A
    ''' field element before the first RCD would index record -1 and throw. Attributes such as Num
    ''' are never read, so records take their position from document order.
    ''' </summary>
    Public Function ReadXmlRCD(ByVal RadarTableFilePath As String) As F4Structs.RadarDataType()
        Dim count As Integer

        If Not File.Exists(RadarTableFilePath) Then
            Return Nothing
        End If

        Dim RCD As F4Structs.RadarDataType()
        ' The array starts empty so the first RCD element resizes it to one record.
        ReDim RCD(-1)

        ' These factors turn XML units into stored ones: degrees to radians, knots to feet per
        ' second (by division) and nautical miles to feet.
        Dim _deg2rad As Single = 0.01745329F      ' radians per degree
        Dim _fps2kts As Single = 0.592474F
        Dim _nm2feet As Single = 6076.211F        ' feet per nautical mile

        Dim nodeName As String
        Dim nodeValue As String
        Dim reader As XmlReader = XmlReader.Create(RadarTableFilePath)

        Try
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While reader.NodeType = XmlNodeType.Element OrElse reader.Read
                If reader.IsStartElement Then
                    ' A new record gets its two-element Lethality array and a placeholder name
                    ' such as "Radar 0", which a later Name element replaces.
                    If reader.Name <> "RCDRecords" AndAlso reader.Name = "RCD" Then
                        count += 1
                        Array.Resize(RCD, count)
                        Array.Resize(RCD(count - 1).Lethality, 2)
                        RCD(count - 1).Name = "Radar " & count - 1
                    End If
                End If
                If reader.NodeType = XmlNodeType.Element Then
                    nodeName = reader.Name
                    ' This advances to the element's content. For container elements that content
                    ' is indented whitespace holding a newline, or the first child, either taken
                    ' as no value.
                    reader.Read()
                    ' A field with no text, or with text holding a line break, gets an empty
                    ' value. IsNumeric then fails, and that field keeps its default.
                    If String.IsNullOrEmpty(reader.Value) Then
                        nodeValue = "" 'no value data
                    ElseIf reader.Value.Contains(Environment.NewLine) Then
                        nodeValue = "" 'no value data
                    Else
                        nodeValue = reader.Value 'value data
                    End If

                    ' Name is taken without a check, so an element with no text sets the name to
                    ' an empty string.
                    If nodeName = "Name" Then
                        RCD(count - 1).Name = nodeValue
                    End If
                    If nodeName = "RwrSound" Then
                        If IsNumeric(nodeValue) Then
                            RCD(count - 1).RWRsound = CInt(nodeValue)
                        End If
                    End If
                    If nodeName = "RwrSymbol" Then
                        If IsNumeric(nodeValue) Then
                            RCD(count - 1).RWRsymbol = CShort(nodeValue)
                        End If
                    End If
                    If nodeName = "RadarDatIdx" Then
                        If IsNumeric(nodeValue) Then
                            RCD(count - 1).RDRDataInd = CShort(nodeValue)
                        End If
                    End If
                    If nodeName = "HighAltLethality" Then
                        If IsNumeric(nodeValue) Then
                            RCD(count - 1).Lethality(0) = CSng(nodeValue)
                        End If
                    End If
                    If nodeName = "LowAltLethality" Then
                        If IsNumeric(nodeValue) Then
                            RCD(count - 1).Lethality(1) = CSng(nodeValue)
                        End If
                    End If
                    If nodeName = "DetectionRange" Then
                        If IsNumeric(nodeValue) Then
                            ' Nautical miles become feet; for example, 10 becomes 10 × 6076.211 =
                            ' 60762.11.
                            nodeValue = CStr(CDbl(nodeValue) * _nm2feet)
                            RCD(count - 1).NominalRange = CSng(nodeValue)
                        End If
                    End If
                    If nodeName = "BeamWidth" Then
                        If IsNumeric(nodeValue) Then
                            ' A full width in degrees is stored as a half angle in radians; for
                            ' example, 30 becomes 15 × 0.01745329 ≈ 0.2617994.
                            RCD(count - 1).BeamHalfAngle = CSng(CDbl(nodeValue) / 2.0F * _deg2rad)
                        End If
                    End If
                    If nodeName = "ScanWidth" Then
                        If IsNumeric(nodeValue) Then
                            RCD(count - 1).ScanHalfAngle = CSng(CDbl(nodeValue) / 2.0F * _deg2rad)
                        End If
                    End If
                    If nodeName = "SweepRate" Then
                        If IsNumeric(nodeValue) Then
                            RCD(count - 1).SweepRate = CSng(nodeValue)
                        End If
                    End If
                    If nodeName = "CoastTime" Then
                        If IsNumeric(nodeValue) Then
                            ' Seconds are scaled by 1000 before storing; for example, 2.5 becomes
                            ' 2500.
                            nodeValue = CStr(CDbl(nodeValue) * 1000.0F)
                            RCD(count - 1).CoastTime = CUInt(nodeValue)
                        End If
                    End If
                    If nodeName = "LookDownPenalty" Then
                        If IsNumeric(nodeValue) Then
                            RCD(count - 1).LookDownPenalty = CSng(nodeValue)
                        End If
                    End If
                    If nodeName = "JammingPenalty" Then
                        If IsNumeric(nodeValue) Then
                            RCD(count - 1).JammingPenalty = CSng(nodeValue)
                        End If
                    End If
                    If nodeName = "NotchPenalty" Then
                        If IsNumeric(nodeValue) Then
                            RCD(count - 1).NotchPenalty = CSng(nodeValue)
                        End If
                    End If
                    If nodeName = "NotchSpeed" Then
                        If IsNumeric(nodeValue) Then
                            ' Knots are divided by the factor; for example, 100 becomes 100 /
                            ' 0.592474 ≈ 168.78.
                            RCD(count - 1).NotchSpeed = CSng(CDbl(nodeValue) / _fps2kts)
                        End If
                    End If
                    If nodeName = "ChaffChance" Then
                        If IsNumeric(nodeValue) Then
                            ' A percentage becomes a fraction; for example, 25 becomes 0.25.
                            RCD(count - 1).ChaffChance = CSng(CDbl(nodeValue) / 100.0F)
                        End If
                    End If
                    If nodeName = "Flags" Then
                        If IsNumeric(nodeValue) Then
                            RCD(count - 1).flag = CShort(nodeValue)
                        End If
                    End If
                End If
            End While
        Finally
            ' The reader is released even when a conversion throws, and the exception still
            ' reaches the caller.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try


        Return RCD
    End Function

    ''' <summary>
    ''' Returns False for a Nothing table and True otherwise; any failure throws. The XML is written
    ''' in full to a "_Temp.xml" file beside fName first, so an existing fName is deleted only after
    ''' the new content exists.
    ''' </summary>
    Public Function WriteXmlRCD(ByVal RadarDataTable As F4Structs.RadarDataType(), ByVal fName As String) As Boolean

        If RadarDataTable Is Nothing Then
            Return False
        End If

        ' For "C:\data\falcon4_rcd.xml" this gives "C:\data\falcon4_rcd_Temp.xml".
        Dim tempFileName = Path.Combine(Path.GetDirectoryName(fName), Path.GetFileNameWithoutExtension(fName) & "_Temp.xml")

        Dim _rad2deg As Single = 57.29578F        ' degrees per radian
        ' This is close to, but not exactly, the inverse of the loader's 6076.211. The one-decimal
        ' rounding below absorbs the gap: 60762.11 × 0.0001646 ≈ 10.0014, which is written as
        ' 10.0.
        Dim _feet2NM As Single = 0.0001646F       ' nautical miles per foot
        Dim _fps2kts As Single = 0.592474F

        ' A leftover temp file from an earlier run is removed so XmlWriter starts from an empty
        ' file.
        If IO.File.Exists(tempFileName) Then IO.File.Delete(tempFileName)
        If Not IO.File.Exists(tempFileName) Then
            Dim settings As XmlWriterSettings = New XmlWriterSettings
            settings.Indent = True
            settings.IndentChars = ("    ")
            Dim writer As XmlWriter = XmlWriter.Create(tempFileName, settings)

            writer.WriteStartDocument()
            writer.WriteStartElement("RCDRecords")

            ' A fresh en-US format, not tied to user settings, so decimals are always written with
            ' "." whatever the thread culture. It is writable, which lets NumberDecimalDigits be
            ' changed per field.
            Dim nfi As System.Globalization.NumberFormatInfo = New System.Globalization.CultureInfo("en-US", False).NumberFormat

            For ipart As Integer = 0 To RadarDataTable.Length - 1
                writer.WriteStartElement("RCD")
                ' The Integer is converted to a string implicitly. ReadXmlRCD ignores this
                ' attribute.
                writer.WriteAttributeString("Num", ipart)

                writer.WriteElementString("Name", RadarDataTable(ipart).Name)
                writer.WriteElementString("RwrSound", RadarDataTable(ipart).RWRsound.ToString)
                writer.WriteElementString("RwrSymbol", RadarDataTable(ipart).RWRsymbol.ToString)
                writer.WriteElementString("RadarDatIdx", RadarDataTable(ipart).RDRDataInd.ToString)

                ' Each field sets the digit count before formatting, because the "F" format reads
                ' NumberDecimalDigits from nfi. The value is scaled, rounded away from zero and
                ' scaled back: 0.125 × 100 = 12.5, which rounds to 13 and is written as "0.13".
                nfi.NumberDecimalDigits = 2
                Dim mult As Double = 10 ^ nfi.NumberDecimalDigits
                Dim tempval As Double = RadarDataTable(ipart).Lethality(0)
                tempval = tempval * mult
                tempval = Round(tempval, MidpointRounding.AwayFromZero)
                tempval = tempval / mult
                writer.WriteElementString("HighAltLethality", tempval.ToString("F", nfi))

                nfi.NumberDecimalDigits = 2
                mult = 10 ^ nfi.NumberDecimalDigits
                tempval = RadarDataTable(ipart).Lethality(1)
                tempval = tempval * mult
                tempval = Round(tempval, MidpointRounding.AwayFromZero)
                tempval = tempval / mult
                writer.WriteElementString("LowAltLethality", tempval.ToString("F", nfi))

                nfi.NumberDecimalDigits = 1
                mult = 10 ^ nfi.NumberDecimalDigits
                ' Feet back to nautical miles, rounded to one decimal.
                tempval = RadarDataTable(ipart).NominalRange
                tempval = tempval * _feet2NM
                tempval = tempval * mult
                tempval = Round(tempval, MidpointRounding.AwayFromZero)
                tempval = tempval / mult
                writer.WriteElementString("DetectionRange", tempval.ToString("F", nfi))

                nfi.NumberDecimalDigits = 1
                mult = 10 ^ nfi.NumberDecimalDigits
                tempval = RadarDataTable(ipart).BeamHalfAngle
                ' The stored half angle in radians is doubled and turned back into degrees:
                ' 0.2617994 × 114.59156 ≈ 30.0.
                tempval = tempval * (_rad2deg * 2.0)
                tempval = tempval * mult
                tempval = Round(tempval, MidpointRounding.AwayFromZero)
                tempval = tempval / mult
                writer.WriteElementString("BeamWidth", tempval.ToString("F", nfi))

                nfi.NumberDecimalDigits = 1
                mult = 10 ^ nfi.NumberDecimalDigits
                tempval = RadarDataTable(ipart).ScanHalfAngle
                tempval = tempval * (_rad2deg * 2.0)
                tempval = tempval * mult
                tempval = Round(tempval, MidpointRounding.AwayFromZero)
                tempval = tempval / mult
                writer.WriteElementString("ScanWidth", tempval.ToString("F", nfi))

                nfi.NumberDecimalDigits = 1
                mult = 10 ^ nfi.NumberDecimalDigits
                tempval = RadarDataTable(ipart).SweepRate
                tempval = tempval * mult
                tempval = Round(tempval, MidpointRounding.AwayFromZero)
                tempval = tempval / mult
                writer.WriteElementString("SweepRate", tempval.ToString("F", nfi))

                nfi.NumberDecimalDigits = 1
                mult = 10 ^ nfi.NumberDecimalDigits
                ' The stored value is scaled by 0.001, reversing the loader's factor of 1000: 2500
                ' is written as "2.5".
                tempval = RadarDataTable(ipart).CoastTime
                tempval = tempval * 0.001
                tempval = tempval * mult
                tempval = Round(tempval, MidpointRounding.AwayFromZero)
                tempval = tempval / mult
                writer.WriteElementString("CoastTime", tempval.ToString("F", nfi))

                nfi.NumberDecimalDigits = 3
                mult = 10 ^ nfi.NumberDecimalDigits
                tempval = RadarDataTable(ipart).LookDownPenalty
                tempval = tempval * mult
                tempval = Round(tempval, MidpointRounding.AwayFromZero)
                tempval = tempval / mult
                writer.WriteElementString("LookDownPenalty", tempval.ToString("F", nfi))

                nfi.NumberDecimalDigits = 3
                mult = 10 ^ nfi.NumberDecimalDigits
                tempval = RadarDataTable(ipart).JammingPenalty
                tempval = tempval * mult
                tempval = Round(tempval, MidpointRounding.AwayFromZero)
                tempval = tempval / mult
                writer.WriteElementString("JammingPenalty", tempval.ToString("F", nfi))

                nfi.NumberDecimalDigits = 3
                mult = 10 ^ nfi.NumberDecimalDigits
                tempval = RadarDataTable(ipart).NotchPenalty
                tempval = tempval * mult
                tempval = Round(tempval, MidpointRounding.AwayFromZero)
                tempval = tempval / mult
                writer.WriteElementString("NotchPenalty", tempval.ToString("F", nfi))

                nfi.NumberDecimalDigits = 1
                mult = 10 ^ nfi.NumberDecimalDigits
                tempval = RadarDataTable(ipart).NotchSpeed
                ' Feet per second back to knots: 168.78 × 0.592474 ≈ 100.0.
                tempval = tempval * _fps2kts
                tempval = tempval * mult
                tempval = Round(tempval, MidpointRounding.AwayFromZero)
                tempval = tempval / mult
                writer.WriteElementString("NotchSpeed", tempval.ToString("F", nfi))

                nfi.NumberDecimalDigits = 1
                mult = 10 ^ nfi.NumberDecimalDigits
                tempval = RadarDataTable(ipart).ChaffChance
                ' A fraction back to a percentage: 0.25 is written as "25.0".
                tempval = tempval * 100.0
                tempval = tempval * mult
                tempval = Round(tempval, MidpointRounding.AwayFromZero)
                tempval = tempval / mult
                writer.WriteElementString("ChaffChance", tempval.ToString("F", nfi))

                writer.WriteElementString("Flags", RadarDataTable(ipart).flag.ToString)

                writer.WriteEndElement()
            Next

            writer.WriteEndDocument()
            writer.Close()
            writer = Nothing

            ' The writer is closed before this, so the extra line is added after the finished
            ' document.
            Using sw As IO.StreamWriter = IO.File.AppendText(tempFileName)
                sw.WriteLine("") ' add blank line at end
            End Using
        End If

        ' File.Copy does not overwrite, so any existing target is removed first and the temp file
        ' is then copied into its place.
        If IO.File.Exists(fName) Then
            IO.File.Delete(fName)
        End If
        IO.File.Copy(tempFileName, fName)
        If IO.File.Exists(tempFileName) Then
            IO.File.Delete(tempFileName)
        End If

        Return True
    End Function

End Class
