' Loads and saves a table of weapon class records in two formats: a packed binary file of
' fixed-size records and an indented XML file with one WCD element per record. LoadWCD picks the
' file and the format, falling back from XML to binary and from the given path to DefaultDir. Its
' ByRef flag reports which format was actually read, so SaveWCD writes the same one back. The
' binary path runs through ReadWeaponTable and WriteFalconWCD, which calls WriteWCD once per
' 60-byte record; the XML path runs through ReadXmlWCD and WriteXmlWCD, which must use the same
' element names. LoadWCD sets the thread culture before anything is parsed, and the XML numeric
' conversions and Range formatting depend on it.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.IO
Imports System.Globalization
Imports System.Threading

Public Class WeaponTable

    ' Load and Save for Weapon Table Data
    Dim L As New CampLib

#Region "WCD Wrapper functions"

    ''' <summary>
    ''' For XML it tries up to four files in turn: fName as XML, fName renamed to the binary name,
    ''' then falcon4_wcd.xml and falcon4.wcd in DefaultDir. For binary it tries fName, then
    ''' falcon4.wcd in DefaultDir. The first file that exists is read and the rest are not tried.
    ''' </summary>
    Public Function LoadWCD(DefaultDir As String, fName As String, ByRef ReadXml As Boolean) As F4Structs.WeaponClassDataType()
        'sometimes the OS will swap the CultureInfo to something other then en-US.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."

        Dim WCDTable() As F4Structs.WeaponClassDataType = Nothing

        If ReadXml = True Then
            If File.Exists(fName) = True Then
                WCDTable = ReadXmlWCD(fName)
            Else
                ' LCase lowers the whole path so the Replace matches however the XML name was
                ' cased, for example "C:\Data\Falcon4_WCD.xml" becomes "c:\data\falcon4.wcd". Any
                ' other file name passes through unchanged and is simply tested again.
                fName = LCase(fName)
                fName = fName.Replace("falcon4_wcd.xml", "falcon4.wcd")
                If File.Exists(fName) = True Then
                    WCDTable = ReadWeaponTable(fName)
                    ' ReadXml is ByRef, so clearing it tells the caller a binary table was loaded
                    ' and SaveWCD should write binary.
                    ReadXml = False
                Else
                    ' DefaultDir is joined by plain concatenation, so it must end with a path
                    ' separator.
                    fName = DefaultDir + "falcon4_wcd.xml"
                    If File.Exists(fName) = True Then
                        WCDTable = ReadXmlWCD(fName)
                    Else
                        fName = LCase(fName)
                        fName = fName.Replace("falcon4_wcd.xml", "falcon4.wcd")
                        If File.Exists(fName) = True Then
                            WCDTable = ReadWeaponTable(fName)
                            ReadXml = False
                        End If
                    End If
                End If
            End If
        Else
            If File.Exists(fName) = True Then
                WCDTable = ReadWeaponTable(fName)
            Else
                fName = DefaultDir + "falcon4.wcd"
                If File.Exists(fName) = True Then
                    WCDTable = ReadWeaponTable(fName)
                End If
            End If
        End If
        ' Nothing when no candidate file exists; otherwise each reader returns an array, empty for
        ' a table with no records.
        Return WCDTable
    End Function

    ''' <summary>
    ''' Writes in the format named by ReadXml, normally the flag LoadWCD left set; Minor and Build
    ''' only change how XML writes Range. Returns False for a Nothing table or a failed binary file
    ''' write.
    ''' </summary>
    Public Function SaveWCD(WeaponDataEntries() As F4Structs.WeaponClassDataType, _
                            fName As String, ByRef ReadXml As Boolean, _
                            Minor As Integer, Build As Integer) As Boolean

        Dim ret As Boolean = False

        If IsNothing(WeaponDataEntries) = True Then
            Return False
        End If

        If ReadXml = True Then
            ret = WriteXmlWCD(WeaponDataEntries, fName, Minor, Build)
        Else
            ' The bytes are built before the Try, so an exception while packing a record, such as
            ' a field too large for one byte, is not caught here and reaches the caller.
            Dim temp() As Byte = WriteFalconWCD(WeaponDataEntries)
            Try
                ' FileMode.Create truncates an existing file, so a shorter table leaves no stale
                ' records at its end.
                Using fs As New FileStream(fName, FileMode.Create)
                    fs.Write(temp, 0, temp.Length)
                    fs.Close()
                    ret = True
                End Using
            Catch ex As Exception
                ret = False
            End Try
        End If
        Return ret
    End Function

    ''' <summary>
    ''' The Array.Resize calls in the XML readers only work on a value type, so a plain assignment
    ''' of this structure would leave the copy sharing the HitChance and Name arrays with src.
    ''' Rebuilding those two arrays gives the copy its own, so editing one record's name or hit
    ''' chances cannot change the other. Both arrays must be non-Nothing in src, since their Count
    ''' is read.
    ''' </summary>
    Public Function CopyWeaponClassDataType(ByRef src As F4Structs.WeaponClassDataType) As F4Structs.WeaponClassDataType
        Dim dst As New F4Structs.WeaponClassDataType

        dst.BlastRadius = src.BlastRadius
        dst.BulletBits = src.BulletBits
        dst.BulletDispersion = src.BulletDispersion
        dst.BulletRoundsPerSec = src.BulletRoundsPerSec
        dst.BulletTTL = src.BulletTTL
        dst.BulletVelocity = src.BulletVelocity
        dst.Collective = src.Collective
        dst.DamageType = src.DamageType
        dst.DragIndex = src.DragIndex
        dst.EcmStrength = src.EcmStrength
        dst.FireRate = src.FireRate
        dst.Flags = src.Flags
        dst.FuelCapacity = src.FuelCapacity
        dst.GuidanceFlags = src.GuidanceFlags
        ReDim dst.HitChance(src.HitChance.Count - 1)
        Array.Copy(src.HitChance, dst.HitChance, src.HitChance.Length)
        dst.Index = src.Index
        dst.MaxAlt = src.MaxAlt
        dst.MinAlt = src.MinAlt
        ReDim dst.Name(src.Name.Count - 1)
        Array.Copy(src.Name, dst.Name, src.Name.Length)
        dst.NumChaffs = src.NumChaffs
        dst.numFlares = src.numFlares
        dst.Rackgroup = src.Rackgroup
        dst.RadarType = src.RadarType
        dst.Range = src.Range
        dst.Rariety = src.Rariety
        dst.SimDataIdx = src.SimDataIdx
        dst.Strength = src.Strength
        dst.Weight = src.Weight

        Return dst
    End Function

#End Region

#Region "WCD binary routines"

    ''' <summary>
    ''' Reads a 16-bit record count followed by that many fixed 60-byte records, so n records take 2
    ''' + 60n bytes, for example 182 bytes for three. Returns Nothing for a missing file. A file
    ''' shorter than its count says makes BitConverter or Buffer.GetByte throw, and bytes past the
    ''' last record are ignored.
    ''' </summary>
    Public Function ReadWeaponTable(ByVal WeaponTableFilePath As String) As F4Structs.WeaponClassDataType()

        If File.Exists(WeaponTableFilePath) = False Then
            Return Nothing
        End If
        Dim FS As New FileStream(WeaponTableFilePath, FileMode.Open, FileAccess.Read)
        ' A VB upper bound of Length makes the buffer one byte longer than the file; that last
        ' byte is never read.
        Dim Data(CInt(FS.Length)) As Byte
        FS.Read(Data, 0, CInt(FS.Length))
        FS.Close()

        Dim idx As Integer = 0
        ' A count of zero gives an empty array on the next line and skips the loop.
        Dim NumEntries As Short = BitConverter.ToInt16(Data, idx) : idx += 2

        Dim WCDEntry(NumEntries - 1) As F4Structs.WeaponClassDataType

        For n As Integer = 0 To NumEntries - 1

            Dim TempWCD As New F4Structs.WeaponClassDataType

            TempWCD.Index = BitConverter.ToInt16(Data, idx) : idx += 2
            ' One stored 16-bit value fills four fields. WriteWCD writes back only Strength, so a
            ' change made only to FuelCapacity, NumChaffs or EcmStrength is not kept in binary
            ' form.
            TempWCD.Strength = BitConverter.ToUInt16(Data, idx) : TempWCD.FuelCapacity = TempWCD.Strength : TempWCD.NumChaffs = TempWCD.Strength : TempWCD.EcmStrength = TempWCD.Strength : idx += 2
            TempWCD.DamageType = BitConverter.ToUInt16(Data, idx) : idx += 2
            ' Two bytes with no field; WriteWCD writes zeros in their place.
            idx += 2 'pad
            TempWCD.Range = BitConverter.ToInt16(Data, idx) : idx += 2
            TempWCD.Flags = BitConverter.ToUInt16(Data, idx) : idx += 2
            ReDim Preserve TempWCD.Name(17)
            ' The 18 bytes are decoded with the system default encoding and assigned over the
            ' array sized above, so the name keeps any trailing nul characters; WriteXmlWCD turns
            ' those into spaces and trims them.
            TempWCD.Name = Text.Encoding.Default.GetString(Data, idx, 18) : idx += 18
            TempWCD.MinAlt = Buffer.GetByte(Data, idx) : idx += 1
            TempWCD.BulletDispersion = Buffer.GetByte(Data, idx) : idx += 1
            ReDim Preserve TempWCD.HitChance(7)
            For x As Integer = 0 To 7
                TempWCD.HitChance(x) = Buffer.GetByte(Data, idx) : idx += 1
            Next x
            TempWCD.FireRate = Buffer.GetByte(Data, idx) : idx += 1
            TempWCD.Rariety = Buffer.GetByte(Data, idx) : idx += 1
            TempWCD.GuidanceFlags = BitConverter.ToUInt16(Data, idx) : idx += 2
            TempWCD.Collective = Buffer.GetByte(Data, idx) : idx += 1
            TempWCD.BulletBits = Buffer.GetByte(Data, idx) : idx += 1

            ' BulletBits packs two values, TTL in bits 0 to 2 and velocity above. Example: 45 gives
            ' BulletTTL 45 And 7 = 5 and BulletVelocity 45 >> 3 = 5; WriteWCD rebuilds 5 << 3 Or 5 = 45.
            TempWCD.BulletTTL = CByte(TempWCD.BulletBits And 7)
            TempWCD.BulletVelocity = TempWCD.BulletBits >> 3

            TempWCD.Rackgroup = BitConverter.ToInt16(Data, idx) : idx += 2
            TempWCD.Weight = BitConverter.ToUInt16(Data, idx) : idx += 2
            TempWCD.DragIndex = BitConverter.ToInt16(Data, idx) : idx += 2
            ' numFlares mirrors BlastRadius in the same way Strength is shared above, and only
            ' BlastRadius is written back.
            TempWCD.BlastRadius = BitConverter.ToUInt16(Data, idx) : TempWCD.numFlares = TempWCD.BlastRadius : idx += 2
            TempWCD.RadarType = BitConverter.ToInt16(Data, idx) : idx += 2
            TempWCD.SimDataIdx = BitConverter.ToInt16(Data, idx) : idx += 2
            TempWCD.MaxAlt = Buffer.GetByte(Data, idx) : idx += 1
            TempWCD.BulletRoundsPerSec = Buffer.GetByte(Data, idx) : idx += 1

            WCDEntry(n) = TempWCD
        Next n

        Return WCDEntry

    End Function

    ''' <summary>
    ''' Builds the whole binary table: a two-byte count, then each record from WriteWCD appended in
    ''' array order, the layout ReadWeaponTable reads. WCD must not be Nothing, since its Length is
    ''' read.
    ''' </summary>
    Public Function WriteFalconWCD(WCD() As F4Structs.WeaponClassDataType) As Byte()

        Dim byteArray As Byte() = New Byte(0) {}

        Dim idx As Integer = 0

        '---------- Add Master Header

        Dim Temp As Byte() = BitConverter.GetBytes(WCD.Length) 'number of entries
        ' Only the first two bytes of the Int32 count are kept, which are its low bytes on a
        ' little-endian machine; counts up to 32767 return intact through the Int16 the reader
        ' uses.
        Array.Resize(byteArray, 2)
        Array.Copy(Temp, 0, byteArray, idx, 2) : idx = idx + 2

        For pass As Integer = 0 To WCD.Length - 1
            ' Every record is 60 bytes, so after record k the index is 2 + 60(k + 1), equal to the
            ' array length.
            Dim WCDRecord As Byte() = WriteWCD(WCD(pass))
            Array.Resize(byteArray, byteArray.Length + WCDRecord.Length)
            Array.Copy(WCDRecord, 0, byteArray, idx, WCDRecord.Length)

            idx = idx + WCDRecord.Length
        Next

        Return byteArray
    End Function

    ''' <summary>
    ''' Packs one record into the 60-byte layout ReadWeaponTable expects, field for field in the
    ''' same order. Each two-byte field copies the first two bytes of its BitConverter result, and
    ''' each one-byte field goes through Convert.ToByte. The array grows by exactly the bytes
    ''' written, so idx always equals its length. WCD is a structure passed by value, so the changes
    ''' made here to its Name and BulletBits stay in this copy.
    ''' </summary>
    Public Function WriteWCD(WCD As F4Structs.WeaponClassDataType) As Byte()
        Dim byteArray As Byte() = New Byte(0) {}
        Dim idx As Integer = 0

        ' The one-byte starting array is resized to two, so its first byte is overwritten by Index
        ' rather than left as an extra byte.
        Dim TempArray1 As Byte() = BitConverter.GetBytes(WCD.Index) : Array.Resize(byteArray, 2)
        Array.Copy(TempArray1, 0, byteArray, idx, 2) : idx += 2

        Dim TempArray2 As Byte() = BitConverter.GetBytes(WCD.Strength) : Array.Resize(byteArray, byteArray.Length + 2)
        Array.Copy(TempArray2, 0, byteArray, idx, 2) : idx += 2

        Dim TempArray4 As Byte() = BitConverter.GetBytes(WCD.DamageType) : Array.Resize(byteArray, byteArray.Length + 2)
        Array.Copy(TempArray4, 0, byteArray, idx, 2) : idx += 2

        ' Array.Resize fills new slots with zero, so moving idx past them gives the two zero pad
        ' bytes the reader skips.
        Array.Resize(byteArray, byteArray.Length + 2) : idx += 2 'add 2 for unsigned short that is always zero

        Dim TempArray10 As Byte() = BitConverter.GetBytes(WCD.Range)
        Array.Resize(byteArray, byteArray.Length + 2)
        Array.Copy(TempArray10, 0, byteArray, idx, 2) : idx += 2

        Dim TempArray11 As Byte() = BitConverter.GetBytes(WCD.Flags)
        Array.Resize(byteArray, byteArray.Length + 2)
        Array.Copy(TempArray11, 0, byteArray, idx, 2) : idx += 2

        ' Cuts a longer name to 18 characters or pads a shorter one with Chr(0), so the name
        ' always takes exactly 18 bytes; a Nothing Name becomes 18 nul characters.
        Array.Resize(WCD.Name, 18)
        For x As Integer = 0 To WCD.Name.Length - 1
            Array.Resize(byteArray, byteArray.Length + 1)
            Try
                ' Convert.ToByte throws for a character above code 255. The catch writes 0
                ' instead, so such a character becomes a nul byte and the save goes on.
                byteArray(idx) = Convert.ToByte(WCD.Name(x))
            Catch ex As Exception
                byteArray(idx) = 0
            End Try
            idx += 1
        Next

        Array.Resize(byteArray, byteArray.Length + 1)
        byteArray(idx) = Convert.ToByte(WCD.MinAlt) : idx += 1

        Array.Resize(byteArray, byteArray.Length + 1)
        byteArray(idx) = Convert.ToByte(WCD.BulletDispersion) : idx += 1

        ' Indexes 0 to 7 are read directly, so a HitChance with fewer than eight entries throws
        ' IndexOutOfRangeException.
        For x As Integer = 0 To 7
            Array.Resize(byteArray, byteArray.Length + 1)
            byteArray(idx) = Convert.ToByte(WCD.HitChance(x)) : idx += 1
        Next

        Array.Resize(byteArray, byteArray.Length + 1)
        byteArray(idx) = Convert.ToByte(WCD.FireRate) : idx += 1

        Array.Resize(byteArray, byteArray.Length + 1)
        byteArray(idx) = Convert.ToByte(WCD.Rariety) : idx += 1

        Dim TempArray12 As Byte() = BitConverter.GetBytes(WCD.GuidanceFlags)
        Array.Resize(byteArray, byteArray.Length + 2)
        Array.Copy(TempArray12, 0, byteArray, idx, 2) : idx += 2

        Array.Resize(byteArray, byteArray.Length + 1)
        byteArray(idx) = Convert.ToByte(WCD.Collective) : idx += 1

        ' The packed result must stay within 0 to 255 for Convert.ToByte below: velocity 31 with
        ' TTL 7 gives 255, while velocity 32 gives 256 and throws.
        WCD.BulletBits = CShort(WCD.BulletVelocity << 3)
        ' TTL is ORed in without masking, so a TTL above 7 spills into the velocity bits: velocity
        ' 1 with TTL 9 gives 8 Or 9 = 9, which reads back as velocity 1 and TTL 1.
        WCD.BulletBits = WCD.BulletBits Or WCD.BulletTTL

        Array.Resize(byteArray, byteArray.Length + 1)
        byteArray(idx) = Convert.ToByte(WCD.BulletBits) : idx += 1

        Dim TempArray13 As Byte() = BitConverter.GetBytes(WCD.Rackgroup)
        Array.Resize(byteArray, byteArray.Length + 2)
        Array.Copy(TempArray13, 0, byteArray, idx, 2) : idx += 2


        Dim TempArray14 As Byte() = BitConverter.GetBytes(WCD.Weight)
        Array.Resize(byteArray, byteArray.Length + 2)
        Array.Copy(TempArray14, 0, byteArray, idx, 2) : idx += 2

        Dim TempArray15 As Byte() = BitConverter.GetBytes(WCD.DragIndex)
        Array.Resize(byteArray, byteArray.Length + 2)
        Array.Copy(TempArray15, 0, byteArray, idx, 2) : idx += 2

        Dim TempArray16 As Byte() = BitConverter.GetBytes(WCD.BlastRadius)
        Array.Resize(byteArray, byteArray.Length + 2)
        Array.Copy(TempArray16, 0, byteArray, idx, 2) : idx += 2

        Dim TempArray17 As Byte() = BitConverter.GetBytes(WCD.RadarType)
        Array.Resize(byteArray, byteArray.Length + 2)
        Array.Copy(TempArray17, 0, byteArray, idx, 2) : idx += 2

        Dim TempArray18 As Byte() = BitConverter.GetBytes(WCD.SimDataIdx)
        Array.Resize(byteArray, byteArray.Length + 2)
        Array.Copy(TempArray18, 0, byteArray, idx, 2) : idx += 2


        Array.Resize(byteArray, byteArray.Length + 1)
        byteArray(idx) = Convert.ToByte(WCD.MaxAlt) : idx += 1

        Array.Resize(byteArray, byteArray.Length + 1)
        byteArray(idx) = Convert.ToByte(WCD.BulletRoundsPerSec) : idx += 1

        Return byteArray

    End Function

#End Region

#Region "WCD XML Routines"

    ''' <summary>
    ''' Reads every WCD element into an array in document order, one record per element; the Num
    ''' attribute is not read. Child elements are matched by name, so their order inside a record is
    ''' free, unknown elements are ignored and a repeated element keeps its last value. Returns
    ''' Nothing for a missing file and an empty array when no WCD element is found.
    ''' </summary>
    Public Function ReadXmlWCD(ByVal WeaponTableFilePath As String) As F4Structs.WeaponClassDataType()
        Dim c As Integer
        Dim key, value, temp As String

        'check to see if the file ecists
        If File.Exists(WeaponTableFilePath) = False Then
            Return Nothing
        End If

        ' Starts empty; each WCD start tag grows it by one, and c - 1 is always the record being
        ' filled.
        Dim WCD(-1) As F4Structs.WeaponClassDataType

        Dim xReader As XmlReader = XmlReader.Create(WeaponTableFilePath)
        Using (xReader)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While xReader.NodeType = XmlNodeType.Element OrElse xReader.Read()
                'loop while we are not at the end of the document
                If xReader.IsStartElement() = True Then
                    If xReader.Name = "WCDRecords" Then
                        'do nothing
                    ElseIf xReader.Name = "WCD" Then
                        c += 1
                        'now resize the array to hold the correct ammount of records
                        Array.Resize(WCD, c)
                        ' A new record starts with every field at its default and HitChance as
                        ' Nothing, so HitChance is sized to eight before any Hit_ element writes
                        ' into it.
                        Array.Resize(WCD(c - 1).HitChance, 8)
                    Else
                        'do nothing
                    End If
                End If

                ' IsStartElement skips the whitespace between elements, as the indented output of
                ' WriteXmlWCD has, to reach the next element, and the Read below then moves onto
                ' that element's text. Without whitespace, the Read after a WCD element lands on
                ' its first child, which the loop then takes as it is.
                If xReader.NodeType = XmlNodeType.Element Then
                    'check to make sure we are at an element before doing work
                    key = xReader.Name
                    xReader.Read()
                    ' The value is that of the node after the start tag. It is emptied when empty
                    ' or holding a line break, as indentation after a WCD tag can be. An emptied
                    ' or non-numeric value fails IsNumeric below, and the field keeps its previous
                    ' value, which is zero for a new record.
                    value = If(String.IsNullOrEmpty(xReader.Value) = True OrElse xReader.Value.Contains(Environment.NewLine), "", xReader.Value)

                    ' Each field key indexes WCD(c - 1), so a field element placed before the
                    ' first WCD element gives index -1 and throws. A numeric value outside the
                    ' target type, such as 300 for a byte field, makes the conversion throw an
                    ' OverflowException that ends the whole read.
                    If key = "CtIdx" Then
                        If IsNumeric(value) = True Then WCD(c - 1).Index = CShort(value)
                    End If
                    If key = "Strength" Then
                        If IsNumeric(value) = True Then WCD(c - 1).Strength = CUShort(value)
                    End If
                    If key = "DamageType" Then
                        If IsNumeric(value) = True Then WCD(c - 1).DamageType = CUShort(value)
                    End If
                    If key = "Range" Then
                        If IsNumeric(value) = True Then WCD(c - 1).Range = CSng(value)
                    End If
                    If key = "Flags" Then
                        If IsNumeric(value) = True Then WCD(c - 1).Flags = CUShort(value)
                    End If
                    If key = "Name" Then
                        ' Trimmed and cut to at most 18 characters, the width of the binary name
                        ' field, so a 20-character name keeps its first 18. Under Option Strict
                        ' Off the string is converted into the character array Name.
                        temp = Trim(value)
                        If temp.Length <= 18 Then
                            WCD(c - 1).Name = temp
                        Else
                            WCD(c - 1).Name = Mid(temp, 1, 18)
                        End If
                    End If
                    ' Slot i is matched by "Hit_" plus L.MoveTypeToString(i), the same name
                    ' WriteXmlWCD writes for slot i, so each of the eight values returns to its
                    ' own position.
                    For i = 0 To 7
                        If key = ("Hit_" + L.MoveTypeToString(i)) Then
                            If IsNumeric(value) = True Then WCD(c - 1).HitChance(i) = CByte(value)
                        End If
                    Next
                    If key = "FireRate" Then
                        If IsNumeric(value) = True Then WCD(c - 1).FireRate = CByte(value)
                    End If
                    If key = "Rariety" Then
                        If IsNumeric(value) = True Then WCD(c - 1).Rariety = CByte(value)
                    End If
                    If key = "Guidance" Then
                        If IsNumeric(value) = True Then WCD(c - 1).GuidanceFlags = CUShort(value)
                    End If
                    If key = "Collective" Then
                        If IsNumeric(value) = True Then WCD(c - 1).Collective = CByte(value)
                    End If
                    If key = "Rackgroup" Then
                        If IsNumeric(value) = True Then WCD(c - 1).Rackgroup = CShort(value)
                    End If
                    If key = "Weight" Then
                        If IsNumeric(value) = True Then WCD(c - 1).Weight = CUShort(value)
                    End If
                    If key = "Drag" Then
                        If IsNumeric(value) = True Then WCD(c - 1).DragIndex = CShort(value)
                    End If
                    If key = "BlastRadius" Then
                        If IsNumeric(value) = True Then WCD(c - 1).BlastRadius = CUShort(value)
                    End If
                    If key = "RadarIdx" Then
                        If IsNumeric(value) = True Then WCD(c - 1).RadarType = CShort(value)
                    End If
                    If key = "SimWeaponDataIdx" Then
                        If IsNumeric(value) = True Then WCD(c - 1).SimDataIdx = CShort(value)
                    End If
                    If key = "MaxAlt" Then
                        If IsNumeric(value) = True Then WCD(c - 1).MaxAlt = CByte(value)
                    End If
                    If key = "MinAlt" Then
                        If IsNumeric(value) = True Then WCD(c - 1).MinAlt = CByte(value)
                    End If
                    If key = "BulletTTL" Then
                        If IsNumeric(value) = True Then
                            WCD(c - 1).BulletTTL = CByte(value)
                        End If
                    End If
                    If key = "BulletVelocity" Then
                        If IsNumeric(value) = True Then
                            WCD(c - 1).BulletVelocity = CShort(value)
                        End If
                    End If
                    If key = "BulletDispersion" Then
                        If IsNumeric(value) = True Then
                            WCD(c - 1).BulletDispersion = CByte(value)
                        End If
                    End If
                    If key = "BulletRoundsPerSec" Then
                        If IsNumeric(value) = True Then
                            WCD(c - 1).BulletRoundsPerSec = CByte(value)
                        End If
                    End If
                    ' BulletBits is rebuilt after every element from the current BulletVelocity
                    ' and BulletTTL, so it holds the final packing once the record ends. For
                    ' example, velocity 5 and TTL 5 give 5 << 3 Or 5 = 45.
                    If c > 0 Then
                        WCD(c - 1).BulletBits = CShort(WCD(c - 1).BulletVelocity << 3)
                        WCD(c - 1).BulletBits = WCD(c - 1).BulletBits Or WCD(c - 1).BulletTTL
                    End If
                End If
            End While
        End Using

        Return WCD
    End Function

    ''' <summary>
    ''' Uses the same element matching as ReadXmlWCD but fills one structure. If the file holds
    ''' several WCD elements, they all land in it: later values overwrite earlier ones, and fields a
    ''' later record lacks keep the earlier value. A missing file returns Nothing, which for this
    ''' structure is a record with every field at its default.
    ''' </summary>
    Public Function ReadXmlWCD_Single(ByVal WeaponFilePath As String) As F4Structs.WeaponClassDataType
        Dim c As Integer
        Dim key, value, temp As String
        'check to see if the file ecists
        If File.Exists(WeaponFilePath) = False Then
            Return Nothing
        End If
        Dim WCD As New F4Structs.WeaponClassDataType
        ' HitChance is sized at the first WCD tag, so a Hit_ element before any WCD tag indexes
        ' Nothing and throws.
        WCD.HitChance = Nothing

        Dim xReader As XmlReader = XmlReader.Create(WeaponFilePath)
        Using (xReader)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While xReader.NodeType = XmlNodeType.Element OrElse xReader.Read()
                'loop while we are not at the end of the document
                If xReader.IsStartElement() = True Then
                    If xReader.Name = "WCDRecords" Then
                        'do nothing
                    ElseIf xReader.Name = "WCD" Then
                        c += 1
                        ' Resizing an array that already has eight entries keeps its values, so a
                        ' second WCD tag does not clear the earlier hit chances.
                        Array.Resize(WCD.HitChance, 8)
                    Else
                        'do nothing
                    End If
                End If

                If xReader.NodeType = XmlNodeType.Element Then
                    'check to make sure we are at an element before doing work
                    key = xReader.Name
                    xReader.Read()
                    value = If(String.IsNullOrEmpty(xReader.Value) = True OrElse xReader.Value.Contains(Environment.NewLine), "", xReader.Value)

                    If key = "CtIdx" Then
                        If IsNumeric(value) = True Then WCD.Index = CShort(value)
                    End If
                    If key = "Strength" Then
                        If IsNumeric(value) = True Then WCD.Strength = CUShort(value)
                    End If
                    If key = "DamageType" Then
                        If IsNumeric(value) = True Then WCD.DamageType = CUShort(value)
                    End If
                    If key = "Range" Then
                        If IsNumeric(value) = True Then WCD.Range = CSng(value)
                    End If
                    If key = "Flags" Then
                        If IsNumeric(value) = True Then WCD.Flags = CUShort(value)
                    End If
                    If key = "Name" Then
                        temp = Trim(value)
                        If temp.Length <= 18 Then
                            WCD.Name = temp
                        Else
                            WCD.Name = Mid(temp, 1, 18)
                        End If
                    End If
                    For i = 0 To 7
                        If key = ("Hit_" + L.MoveTypeToString(i)) Then
                            If IsNumeric(value) = True Then WCD.HitChance(i) = CByte(value)
                        End If
                    Next
                    If key = "FireRate" Then
                        If IsNumeric(value) = True Then WCD.FireRate = CByte(value)
                    End If
                    If key = "Rariety" Then
                        If IsNumeric(value) = True Then WCD.Rariety = CByte(value)
                    End If
                    If key = "Guidance" Then
                        If IsNumeric(value) = True Then WCD.GuidanceFlags = CUShort(value)
                    End If
                    If key = "Collective" Then
                        If IsNumeric(value) = True Then WCD.Collective = CByte(value)
                    End If
                    If key = "Rackgroup" Then
                        If IsNumeric(value) = True Then WCD.Rackgroup = CShort(value)
                    End If
                    If key = "Weight" Then
                        If IsNumeric(value) = True Then WCD.Weight = CUShort(value)
                    End If
                    If key = "Drag" Then
                        If IsNumeric(value) = True Then WCD.DragIndex = CShort(value)
                    End If
                    If key = "BlastRadius" Then
                        If IsNumeric(value) = True Then WCD.BlastRadius = CUShort(value)
                    End If
                    If key = "RadarIdx" Then
                        If IsNumeric(value) = True Then WCD.RadarType = CShort(value)
                    End If
                    If key = "SimWeaponDataIdx" Then
                        If IsNumeric(value) = True Then WCD.SimDataIdx = CShort(value)
                    End If
                    If key = "MaxAlt" Then
                        If IsNumeric(value) = True Then WCD.MaxAlt = CByte(value)
                    End If
                    If key = "MinAlt" Then
                        If IsNumeric(value) = True Then WCD.MinAlt = CByte(value)
                    End If
                    If key = "BulletTTL" Then
                        If IsNumeric(value) = True Then
                            WCD.BulletTTL = CByte(value)
                        End If
                    End If
                    If key = "BulletVelocity" Then
                        If IsNumeric(value) = True Then
                            WCD.BulletVelocity = CShort(value)
                        End If
                    End If
                    If key = "BulletDispersion" Then
                        If IsNumeric(value) = True Then
                            WCD.BulletDispersion = CByte(value)
                        End If
                    End If
                    If key = "BulletRoundsPerSec" Then
                        If IsNumeric(value) = True Then
                            WCD.BulletRoundsPerSec = CByte(value)
                        End If
                    End If
                    ' Here c only shows that a WCD tag has been seen and is not used as an index.
                    ' The packing is the same as in ReadXmlWCD: velocity 5 and TTL 5 give 45.
                    If c > 0 Then
                        WCD.BulletBits = CShort(WCD.BulletVelocity << 3)
                        WCD.BulletBits = WCD.BulletBits Or WCD.BulletTTL
                    End If
                End If
            End While
        End Using

        Return WCD
    End Function

    ''' <summary>
    ''' Writes indented XML to a _Temp.xml file beside fName, deletes fName, copies the temporary
    ''' file over it, then deletes the temporary file. The element names here must match the keys
    ''' ReadXmlWCD tests. Returns False only for a Nothing table; I/O errors throw to the caller.
    ''' </summary>
    Public Function WriteXmlWCD(WeaponDataEntries() As F4Structs.WeaponClassDataType, _
                                fName As String, Minor As Integer, Build As Integer) As Boolean
        If WeaponDataEntries Is Nothing Then
            Return False
        End If
        ' For "C:\Data\falcon4_wcd.xml" the temporary file is "C:\Data\falcon4_wcd_Temp.xml"; a
        ' leftover from an earlier run is deleted first.
        Dim XmlTempFile As String = Path.Combine(Path.GetDirectoryName(fName), _
                                    Path.GetFileNameWithoutExtension(fName) & "_Temp.xml")
        Dim WCDName, value As String
        Dim Range As Single
        If File.Exists(XmlTempFile) = True Then File.Delete(XmlTempFile)
        If File.Exists(XmlTempFile) = False Then
            Dim xmlWriterSettings As XmlWriterSettings = New XmlWriterSettings With {
                .Indent = True,
                .IndentChars = "    "
            }
            Dim writer As XmlWriter = XmlWriter.Create(XmlTempFile, xmlWriterSettings)
            writer.WriteStartDocument()
            writer.WriteStartElement("WCDRecords")

            For i As Integer = 0 To WeaponDataEntries.Length - 1
                ' A binary read can leave trailing nul characters in Name, so they become spaces
                ' and are trimmed away; New String on a Nothing Name gives an empty string.
                WCDName = New String(WeaponDataEntries(i).Name)
                WCDName = WCDName.Replace(Chr(0), Chr(32))
                WCDName = Trim(WCDName)
                ' In VB a string compared with Nothing is equal when it is "", so an empty name is
                ' written as one space, which ReadXmlWCD trims back to "".
                If WCDName = Nothing Then WCDName = " "
                writer.WriteStartElement("WCD")
                ' Num is only the array position; neither reader reads it.
                writer.WriteAttributeString("Num", CStr(i))
                writer.WriteElementString("CtIdx", WeaponDataEntries(i).Index.ToString)
                writer.WriteElementString("Strength", WeaponDataEntries(i).Strength.ToString)
                writer.WriteElementString("DamageType", WeaponDataEntries(i).DamageType.ToString)
                Range = WeaponDataEntries(i).Range
                ' With Minor 36 or higher and Build 21419 or higher, Range keeps one decimal, for
                ' example 12.34 as "12.3"; otherwise it is rounded to a whole number, for example
                ' 12.6 as "13". Format follows the thread culture that LoadWCD sets.
                If Minor >= 36 And Build >= 21419 Then
                    value = Format(Range, "#0.0")
                Else
                    value = Format(Range, "#0")
                End If
                writer.WriteElementString("Range", value)
                writer.WriteElementString("Flags", WeaponDataEntries(i).Flags.ToString)
                writer.WriteElementString("Name", WCDName)
                For x As Integer = 0 To 7
                    writer.WriteElementString("Hit_" + L.MoveTypeToString(x), WeaponDataEntries(i).HitChance(x).ToString)
                Next
                writer.WriteElementString("FireRate", WeaponDataEntries(i).FireRate.ToString)
                writer.WriteElementString("Rariety", WeaponDataEntries(i).Rariety.ToString)
                writer.WriteElementString("Guidance", WeaponDataEntries(i).GuidanceFlags.ToString)
                writer.WriteElementString("Collective", WeaponDataEntries(i).Collective.ToString)
                writer.WriteElementString("Rackgroup", WeaponDataEntries(i).Rackgroup.ToString)
                writer.WriteElementString("Weight", WeaponDataEntries(i).Weight.ToString)
                writer.WriteElementString("Drag", WeaponDataEntries(i).DragIndex.ToString)
                writer.WriteElementString("BlastRadius", WeaponDataEntries(i).BlastRadius.ToString)
                writer.WriteElementString("RadarIdx", WeaponDataEntries(i).RadarType.ToString)
                writer.WriteElementString("SimWeaponDataIdx", WeaponDataEntries(i).SimDataIdx.ToString)
                writer.WriteElementString("MaxAlt", WeaponDataEntries(i).MaxAlt.ToString)
                writer.WriteElementString("MinAlt", WeaponDataEntries(i).MinAlt.ToString)
                ' BulletBits itself is not written; both XML readers rebuild it from BulletTTL and
                ' BulletVelocity.
                writer.WriteElementString("BulletTTL", WeaponDataEntries(i).BulletTTL.ToString)
                writer.WriteElementString("BulletVelocity", WeaponDataEntries(i).BulletVelocity.ToString)
                writer.WriteElementString("BulletDispersion", WeaponDataEntries(i).BulletDispersion.ToString)
                writer.WriteElementString("BulletRoundsPerSec", WeaponDataEntries(i).BulletRoundsPerSec.ToString)
                writer.WriteEndElement()  ' <-- Closing WCD
            Next
            writer.WriteEndDocument() ' <-- Closing Root
            writer.Close()
            writer = Nothing
            ' Runs after the writer is closed, so the appended line break comes after the closing
            ' root tag, where a reader treats it as trailing whitespace.
            Using sw As StreamWriter = File.AppendText(XmlTempFile)
                sw.WriteLine("")
            End Using
        End If
        'if the file all ready exists remove it and copy the new one there
        If File.Exists(fName) = True Then File.Delete(fName)
        File.Copy(XmlTempFile, fName)
        'finally delete the temporary file
        If File.Exists(XmlTempFile) = True Then File.Delete(XmlTempFile)
        Return True
    End Function
#End Region

End Class
