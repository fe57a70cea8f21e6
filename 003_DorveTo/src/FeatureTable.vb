' Loads, saves and copies arrays of feature class records, each kept in either a packed binary
' form or an indented XML form. LoadFCD picks the format by which files exist, falling back from
' the XML name to a binary name and then to both names under a default directory. It reports the
' format it used through its ByRef flag, which SaveFCD then follows to write back in that same
' format. The binary form is a 16-bit record count followed by 60-byte records, written by
' WriteFalconFCD and WriteFCD and parsed by ReadFalconFCD. ReadXmlFCD and WriteXmlFCD build the
' detection and damage tag names with the same helper calls, so the two stay in step.
Imports System.Xml
Imports System.Text
Imports System.Threading

Public Class FeatureTable
    ''' <summary>
    ''' Supplies the Det_ and Dam_ tag-name strings to both ReadXmlFCD and WriteXmlFCD, so the
    ''' reader matches exactly the tags the writer produced.
    ''' </summary>
    Dim L As New CampLib

    ''' <summary>
    ''' Returns Nothing when no candidate file exists. On return, ReadXml is False if a binary file
    ''' was read, so a later SaveFCD writes the same format back.
    ''' </summary>
    Public Function LoadFCD(ByVal DefaultDir As String, ByVal fName As String, ByRef ReadXml As Boolean) As F4Structs.FeatureClassDataType()
        ' IsNumeric, CShort and CSng in ReadXmlFCD parse with the thread culture, so fixing it
        ' here makes "12.5" read as a decimal whatever the machine's locale. The change stays on
        ' the thread after this call returns.
        Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        Dim FDT As F4Structs.FeatureClassDataType() = Nothing

        If (ReadXml) Then
            If (System.IO.File.Exists(fName)) Then
                FDT = ReadXmlFCD(fName)
            Else
                ' LCase lowers the whole path, so the replace matches the XML name in any casing;
                ' the binary path that results is lower-case throughout.
                fName = LCase(fName).Replace("falcon4_fcd.xml", "falcon4.fcd")
                If (System.IO.File.Exists(fName)) Then
                    FDT = ReadFalconFCD(fName)
                    ReadXml = False
                Else
                    fName = DefaultDir & "falcon4_fcd.xml"
                    If (System.IO.File.Exists(fName)) Then
                        FDT = ReadXmlFCD(fName)
                    Else
                        fName = LCase(fName).Replace("falcon4_fcd.xml", "falcon4.fcd")
                        If (System.IO.File.Exists(fName)) Then
                            FDT = ReadFalconFCD(fName)
                            ReadXml = False
                        End If
                    End If
                End If
            End If
        Else
            ' Only a read of the caller's own binary file is wrapped, so an unreadable file there
            ' yields Nothing. The default-directory read below lets its exceptions reach the
            ' caller.
            If (IO.File.Exists(fName)) Then
                Try
                    FDT = ReadFalconFCD(fName)
                Catch ex As Exception
                End Try
            Else
                fName = DefaultDir & "falcon4.fcd"
                If (System.IO.File.Exists(fName)) Then
                    FDT = ReadFalconFCD(fName)
                End If
            End If
        End If

        Return FDT
    End Function


    ''' <summary>
    ''' ReadXml picks the format: True writes XML through WriteXmlFCD, False writes the binary
    ''' image. Returns False for a Nothing array or a failed binary write; exceptions from the XML
    ''' path reach the caller.
    ''' </summary>
    Public Function SaveFCD(ByVal FeatureDataEntries As F4Structs.FeatureClassDataType(), ByVal fName As String, ByRef ReadXml As Boolean) As Boolean
        Dim ret As Boolean = False
        If IsNothing(FeatureDataEntries) Then Return False

        If (ReadXml) Then
            ret = WriteXmlFCD(FeatureDataEntries, fName)
        Else
            Dim FCDData As Byte() = WriteFalconFCD(FeatureDataEntries)
            Try
                ' FileMode.Create truncates an existing file, so a shorter record set leaves no
                ' stale bytes behind.
                Using FCDFS As New System.IO.FileStream(fName, IO.FileMode.Create)
                    FCDFS.Write(FCDData, 0, FCDData.Length)
                    FCDFS.Close()
                    ret = True
                End Using
            Catch ex As Exception
                ret = False
            End Try
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Makes a deep copy: the three arrays get new storage, so editing the copy's Name, Detection
    ''' or DamageMod leaves the source unchanged. All three arrays must be set on src, or the Count
    ''' calls throw.
    ''' </summary>
    Public Function CopyFeatureClassDataType(ByRef src As F4Structs.FeatureClassDataType) As F4Structs.FeatureClassDataType
        Dim s As New F4Structs.FeatureClassDataType
        s.Angle = src.Angle
        s.DamageMod = New Byte(src.DamageMod.Count - 1) {}
        Array.Copy(src.DamageMod, s.DamageMod, src.DamageMod.Length)
        s.Detection = New Byte(src.Detection.Count - 1) {}
        Array.Copy(src.Detection, s.Detection, src.Detection.Length)
        s.Flags = src.Flags
        s.Height = src.Height
        s.HitPoints = src.HitPoints
        s.Index = src.Index
        s.Name = New Char(src.Name.Count - 1) {}
        Array.Copy(src.Name, s.Name, src.Name.Length)
        s.Priority = src.Priority
        s.RadarType = src.RadarType
        s.RepairTime = src.RepairTime
        Return s
    End Function

    ''' <summary>
    ''' Returns Nothing if the file is missing. Record i starts at byte 2 + 60 × i, and every field
    ''' is read little-endian at a fixed offset. A file shorter than the count implies makes a
    ''' BitConverter call throw.
    ''' </summary>
    Public Function ReadFalconFCD(ByVal FeatureDataFilePath As String) As F4Structs.FeatureClassDataType()
        If Not System.IO.File.Exists(FeatureDataFilePath) Then Return Nothing

        Dim FCDFS As New System.IO.FileStream(FeatureDataFilePath, IO.FileMode.Open, IO.FileAccess.Read)
        ' VB array bounds are upper bounds, so this buffer is one byte longer than the file; that
        ' extra byte stays zero.
        Dim FCDData(CType(FCDFS.Length, Int32)) As Byte
        FCDFS.Read(FCDData, 0, CType(FCDFS.Length, Int32))
        FCDFS.Close()

        Dim ptr As Integer = 0

        Dim FeatureDataCount As Short = System.BitConverter.ToInt16(FCDData, ptr)
        ptr = ptr + 2

        ' A count of zero gives an empty array, not Nothing.
        Dim retFeatureDataEntries As F4Structs.FeatureClassDataType() = New F4Structs.FeatureClassDataType(FeatureDataCount - 1) {}
        For i As Integer = 0 To FeatureDataCount - 1
            Dim FeatureDataEntry As New F4Structs.FeatureClassDataType

            FeatureDataEntry.Index = System.BitConverter.ToInt16(FCDData, ptr)
            ptr = ptr + 2
            FeatureDataEntry.RepairTime = System.BitConverter.ToInt16(FCDData, ptr)
            ptr = ptr + 2
            FeatureDataEntry.Priority = System.Buffer.GetByte(FCDData, ptr)
            ' Priority is one byte but occupies two in the record, so the pointer skips the pad
            ' byte.
            ptr = ptr + 2
            FeatureDataEntry.Flags = System.BitConverter.ToUInt16(FCDData, ptr)
            ptr = ptr + 2
            ReDim Preserve FeatureDataEntry.Name(19)
            ' The 20 name bytes are decoded with the system ANSI code page, and the string then
            ' replaces the array made by the ReDim above.
            FeatureDataEntry.Name = System.Text.Encoding.Default.GetString(FCDData, ptr, 20)
            ptr = ptr + 20
            FeatureDataEntry.HitPoints = System.BitConverter.ToInt16(FCDData, ptr)
            ptr = ptr + 2
            FeatureDataEntry.Height = System.BitConverter.ToInt16(FCDData, ptr)
            ptr = ptr + 2
            FeatureDataEntry.Angle = System.BitConverter.ToSingle(FCDData, ptr)
            ptr = ptr + 4
            FeatureDataEntry.RadarType = System.BitConverter.ToInt16(FCDData, ptr)
            ptr = ptr + 2
            ReDim Preserve FeatureDataEntry.Detection(7)
            For ctr As Integer = 0 To 7
                FeatureDataEntry.Detection(ctr) = System.Buffer.GetByte(FCDData, ptr)
                ptr = ptr + 1
            Next ctr
            ReDim Preserve FeatureDataEntry.DamageMod(10)
            For ctr As Integer = 0 To 10
                FeatureDataEntry.DamageMod(ctr) = System.Buffer.GetByte(FCDData, ptr)
                ptr = ptr + 1
            Next ctr

            ' Three trailing pad bytes close each record: 2+2+2+2+20+2+2+4+2+8+11+3 = 60 bytes.
            ptr = ptr + 3
            retFeatureDataEntries(i) = FeatureDataEntry
        Next


        Return retFeatureDataEntries
    End Function

    ''' <summary>
    ''' Builds the whole binary image as a 2-byte count plus each record from WriteFCD appended in
    ''' order. For 3 records that is 2 + 3 × 60 = 182 bytes.
    ''' </summary>
    Public Function WriteFalconFCD(ByVal FCD As F4Structs.FeatureClassDataType()) As Byte()
        Dim FCDRecord() As Byte
        Dim FCDData As Byte() = {0}
        Dim rPtr As Integer = 0

        Dim FeatureDataCount As Byte() = System.BitConverter.GetBytes(FCD.Length)
        ReDim Preserve FCDData(1)
        ' Only the low two bytes of the 32-bit length are kept, matching the 16-bit count that
        ' ReadFalconFCD reads.
        Array.Copy(FeatureDataCount, 0, FCDData, rPtr, 2)
        rPtr = rPtr + 2

        For i As Integer = 0 To FCD.Length - 1
            FCDRecord = WriteFCD(FCD(i))
            ReDim Preserve FCDData(FCDData.Length + FCDRecord.Length - 1)
            Array.Copy(FCDRecord, 0, FCDData, rPtr, FCDRecord.Length)
            rPtr = rPtr + FCDRecord.Length
        Next i

        Return FCDData
    End Function

    ''' <summary>
    ''' Appends each field in ReadFalconFCD's order. Each ReDim Preserve to Length + 1 grows the
    ''' buffer by two bytes, because VB takes the upper bound. The record is 60 bytes only when
    ''' Detection has 8 entries and DamageMod has 11; other lengths shift every later record when
    ''' read back.
    ''' </summary>
    Public Function WriteFCD(ByVal FCD As F4Structs.FeatureClassDataType) As Byte()
        Dim FCDData As Byte() = {0}
        Dim rPtr As Integer = 0

        Dim ctidx As Byte() = BitConverter.GetBytes(FCD.Index)
        ReDim Preserve FCDData(1)
        Array.Copy(ctidx, 0, FCDData, rPtr, 2)
        rPtr = rPtr + 2

        Dim repairt As Byte() = BitConverter.GetBytes(FCD.RepairTime)
        ReDim Preserve FCDData(FCDData.Length + 1)
        Array.Copy(repairt, 0, FCDData, rPtr, 2)
        rPtr = rPtr + 2

        Dim priority As Byte() = BitConverter.GetBytes(FCD.Priority)
        ReDim Preserve FCDData(FCDData.Length + 1)
        ' Two bytes are written for Priority, filling the one-byte value plus the pad byte that
        ' ReadFalconFCD skips.
        Array.Copy(priority, 0, FCDData, rPtr, 2)
        rPtr = rPtr + 2

        Dim flags As Byte() = BitConverter.GetBytes(FCD.Flags)
        ReDim Preserve FCDData(FCDData.Length + 1)
        Array.Copy(flags, 0, FCDData, rPtr, 2)
        rPtr = rPtr + 2

        ' Pads or cuts Name to 20 characters so indexes 0 to 18 exist; padding characters become
        ' zero bytes.
        ReDim Preserve FCD.Name(19)
        For ctr As Integer = 0 To 19
            ReDim Preserve FCDData(FCDData.Length)
            ' The last byte is always zero, so at most 19 name characters are kept. A 20-character
            ' name from ReadXmlFCD loses its last character here.
            If ctr = 19 Then
                FCDData(rPtr) = Convert.ToByte(Chr(0))
            Else
                ' Convert.ToByte throws OverflowException for a character above code 255.
                FCDData(rPtr) = Convert.ToByte(FCD.Name(ctr))
            End If
            rPtr = rPtr + 1
        Next

        Dim curHP As Byte() = BitConverter.GetBytes(FCD.HitPoints)
        ReDim Preserve FCDData(FCDData.Length + 1)
        Array.Copy(curHP, 0, FCDData, rPtr, 2)
        rPtr = rPtr + 2

        Dim rampheight As Byte() = BitConverter.GetBytes(FCD.Height)
        ReDim Preserve FCDData(FCDData.Length + 1)
        Array.Copy(rampheight, 0, FCDData, rPtr, 2)
        rPtr = rPtr + 2

        Dim rampangle As Byte() = BitConverter.GetBytes(FCD.Angle)
        ReDim Preserve FCDData(FCDData.Length + 3)
        Array.Copy(rampangle, 0, FCDData, rPtr, 4)
        rPtr = rPtr + 4

        Dim radaridx As Byte() = BitConverter.GetBytes(FCD.RadarType)
        ReDim Preserve FCDData(FCDData.Length + 1)
        Array.Copy(radaridx, 0, FCDData, rPtr, 2)
        rPtr = rPtr + 2


        For i As Integer = 0 To FCD.Detection.Length - 1
            ' Each ReDim to the current Length grows the buffer by exactly one byte.
            ReDim Preserve FCDData(FCDData.Length)
            FCDData(rPtr) = FCD.Detection(i)
            rPtr = rPtr + 1
        Next i
        For i As Integer = 0 To FCD.DamageMod.Length - 1
            ReDim Preserve FCDData(FCDData.Length)
            FCDData(rPtr) = FCD.DamageMod(i)
            rPtr = rPtr + 1
        Next i

        ' Adds the three zero pad bytes that ReadFalconFCD skips at the end of each record.
        ReDim Preserve FCDData(FCDData.Length + 2)
        rPtr = rPtr + 3

        Return FCDData
    End Function
    ''' <summary>
    ''' Returns Nothing if the file is missing, and an empty array if it holds no FCD elements.
    ''' Numeric parsing uses the thread culture, which only LoadFCD sets.
    ''' </summary>
    Public Function ReadXmlFCD(ByVal FeatureDataFilePath As String) As F4Structs.FeatureClassDataType()
        If Not System.IO.File.Exists(FeatureDataFilePath) Then Return Nothing

        Dim retFeatureDataEntries As F4Structs.FeatureClassDataType() = {}
        Dim NodeName As String
        Dim rval As String
        Dim id As Integer
        Using reader = XmlReader.Create(FeatureDataFilePath)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While reader.NodeType = XmlNodeType.Element OrElse reader.Read()
                If reader.IsStartElement() Then
                    'get element name
                    If (reader.Name = "FCDRecords") Then
                        'skip the collection
                    ElseIf (reader.Name = "FCD") Then
                        ' Each FCD start tag adds a record, and later child values go into the
                        ' newest one. The arrays are sized to 8 and 11 so the Det_ and Dam_
                        ' indexes below are in range.
                        id += 1
                        ReDim Preserve retFeatureDataEntries(id - 1)
                        ReDim Preserve retFeatureDataEntries(id - 1).Detection(7)
                        ReDim Preserve retFeatureDataEntries(id - 1).DamageMod(10)
                    End If
                End If
                ' Every element, FCD and FCDRecords included, moves the reader to its next node.
                ' Text gives the value; indentation whitespace, which holds a newline, gives "".
                If (reader.NodeType = XmlNodeType.Element) Then
                    NodeName = reader.Name
                    reader.Read()
                    If (String.IsNullOrEmpty(reader.Value) OrElse reader.Value.Contains(Environment.NewLine)) Then
                        rval = ""
                    Else
                        rval = reader.Value
                    End If

                    If (NodeName = "CtIdx") Then
                        ' IsNumeric screens out text, but an in-range check is not made, so a
                        ' value such as 40000 makes CShort throw OverflowException.
                        If (IsNumeric(rval)) Then
                            retFeatureDataEntries(id - 1).Index = CShort(rval)
                        End If
                    End If

                    If (NodeName = "RepairTime") Then
                        If (IsNumeric(rval)) Then
                            retFeatureDataEntries(id - 1).RepairTime = CShort(rval)
                        End If
                    End If

                    If (NodeName = "DisplayPriority") Then
                        If (IsNumeric(rval)) Then
                            retFeatureDataEntries(id - 1).Priority = CByte(rval)
                        End If
                    End If

                    If (NodeName = "Flags") Then
                        If (IsNumeric(rval)) Then
                            retFeatureDataEntries(id - 1).Flags = CUShort(rval)
                        End If
                    End If

                    If (NodeName = "Name") Then
                        Dim temp As String = Trim(rval)
                        ' Names longer than 20 characters are cut to 20 so they fit the binary
                        ' field. For example, a 25-character name keeps its first 20.
                        If (temp.Length <= 20) Then
                            retFeatureDataEntries(id - 1).Name = temp
                        Else
                            retFeatureDataEntries(id - 1).Name = Mid(temp, 1, 20)
                        End If
                    End If

                    If (NodeName = "HitPoints") Then
                        If (IsNumeric(rval)) Then
                            retFeatureDataEntries(id - 1).HitPoints = CShort(rval)
                        End If
                    End If

                    If (NodeName = "RampHeight") Then
                        If (IsNumeric(rval)) Then
                            retFeatureDataEntries(id - 1).Height = CShort(rval)
                        End If
                    End If

                    If (NodeName = "RampAngle") Then
                        If (IsNumeric(rval)) Then
                            retFeatureDataEntries(id - 1).Angle = CSng(rval)
                        End If
                    End If

                    If (NodeName = "RadarIdx") Then
                        If (IsNumeric(rval)) Then
                            retFeatureDataEntries(id - 1).RadarType = CShort(rval)
                        End If
                    End If

                    For iCtr As Integer = 0 To 7
                        If (NodeName = "Det_" & L.MoveTypeToString(iCtr)) Then
                            If (IsNumeric(rval)) Then
                                retFeatureDataEntries(id - 1).Detection(iCtr) = CByte(rval)
                            End If
                        End If
                    Next iCtr

                    ' Index 0 uses the tag Dam_None, and the other indexes use the helper's name
                    ' with "Dam" removed, mirroring WriteXmlFCD.
                    For iCtr As Integer = 0 To 10
                        Dim tempDStr As String
                        If iCtr = 0 Then
                            tempDStr = "None"
                        Else
                            tempDStr = L.DamageDataTypeToString(iCtr).Replace("Dam", "")
                        End If
                        If (NodeName = "Dam_" & tempDStr) Then
                            If (IsNumeric(rval)) Then
                                retFeatureDataEntries(id - 1).DamageMod(iCtr) = CByte(rval)
                            End If
                        End If
                    Next iCtr

                End If
            End While
        End Using

        Return retFeatureDataEntries
    End Function

    ''' <summary>
    ''' Writes a sibling file, name_Temp.xml, then replaces fName with it and deletes the temporary
    ''' file. It returns True, and I/O errors reach the caller.
    ''' </summary>
    Public Function WriteXmlFCD(ByVal FeatureDataEntries As F4Structs.FeatureClassDataType(), ByVal fName As String) As Boolean
        If (FeatureDataEntries Is Nothing) Then Return False

        Dim NewFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(fName), System.IO.Path.GetFileNameWithoutExtension(fName) & "_Temp" & ".xml")


        ' A leftover temporary file is deleted first, so the check that follows always passes and
        ' the file is written fresh.
        If (System.IO.File.Exists(NewFile)) Then System.IO.File.Delete(NewFile)
        If Not System.IO.File.Exists(NewFile) Then

            Dim Name As String = ""
            Dim tempM As Double
            Dim tempD As Double
            Dim settings As New XmlWriterSettings()
            settings.Indent = True
            settings.IndentChars = ("    ")
            Dim writer As XmlWriter = XmlWriter.Create(NewFile, settings)
            writer.WriteStartDocument()
            writer.WriteStartElement("FCDRecords")

            Dim usCI As System.Globalization.NumberFormatInfo _
                   = New System.Globalization.CultureInfo("en-US", False).NumberFormat

            For ctr As Integer = 0 To FeatureDataEntries.Length - 1
                Name = New String(FeatureDataEntries(ctr).Name)
                ' NUL and character 5 become spaces before trimming, so padding from the binary
                ' field does not appear in the XML.
                Name = Name.Replace(Char.MinValue, Chr(32))
                Name = Name.Replace(Chr(5), Chr(32))
                Name = Trim(Name)
                ' Nothing equals "" in a VB string comparison, so an empty name is written as a
                ' single space.
                If Name = Nothing Then Name = " "
                writer.WriteStartElement("FCD")
                ' Num is only the record's position in the array; ReadXmlFCD does not read it.
                writer.WriteAttributeString("Num", ctr)
                writer.WriteElementString("CtIdx", FeatureDataEntries(ctr).Index.ToString)
                writer.WriteElementString("RepairTime", FeatureDataEntries(ctr).RepairTime.ToString)
                writer.WriteElementString("DisplayPriority", FeatureDataEntries(ctr).Priority.ToString)
                writer.WriteElementString("Flags", FeatureDataEntries(ctr).Flags.ToString)
                writer.WriteElementString("Name", Name)
                writer.WriteElementString("HitPoints", FeatureDataEntries(ctr).HitPoints.ToString)
                writer.WriteElementString("RampHeight", FeatureDataEntries(ctr).Height.ToString)
                ' The angle is rounded to 3 places, away from zero, then printed with 3 decimals
                ' in the en-US format. For example, 12.34567 → 12345.67 → 12346 → 12.346 →
                ' "12.346", and 0.5 is printed as "0.500".
                usCI.NumberDecimalDigits = 3
                tempM = 10 ^ (usCI.NumberDecimalDigits)
                tempD = FeatureDataEntries(ctr).Angle
                tempD = tempD * tempM
                tempD = Math.Round(tempD, MidpointRounding.AwayFromZero)
                tempD = tempD / tempM
                writer.WriteElementString("RampAngle", tempD.ToString("F", usCI))
                writer.WriteElementString("RadarIdx", FeatureDataEntries(ctr).RadarType.ToString)

                ' Detection must have at least 8 entries and DamageMod at least 11, or these
                ' indexes throw.
                For iCtr As Integer = 0 To 7
                    writer.WriteElementString("Det_" & L.MoveTypeToString(iCtr), FeatureDataEntries(ctr).Detection(iCtr).ToString)
                Next iCtr

                For iCtr As Integer = 0 To 10
                    Dim tempDStr As String
                    If iCtr = 0 Then
                        tempDStr = "None"
                    Else
                        tempDStr = L.DamageDataTypeToString(iCtr).Replace("Dam", "")
                    End If
                    writer.WriteElementString("Dam_" & tempDStr, FeatureDataEntries(ctr).DamageMod(iCtr).ToString)
                Next iCtr

                writer.WriteEndElement()
            Next

            writer.WriteEndDocument()
            writer.Close()
            writer = Nothing

            ' Adds a line break after the closing tag so the file ends with a newline.
            Using sw As IO.StreamWriter = IO.File.AppendText(NewFile)
                sw.WriteLine("")
            End Using

        End If

        ' Ensure that the target does not exist.
        If (System.IO.File.Exists(fName)) Then
            System.IO.File.Delete(fName)
        End If
        ' The temporary file is copied over the target only after it has been fully written and
        ' closed.
        System.IO.File.Copy(NewFile, fName)

        If (System.IO.File.Exists(NewFile)) Then
            System.IO.File.Delete(NewFile)
        End If

        Return True

    End Function

End Class
