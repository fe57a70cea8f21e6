' Loads and saves a table of sim weapon records, either as a fixed-layout binary file or as XML,
' converting each record to and from F4Structs.SimWeaponDataType. LoadSWD picks a file by trying
' the given path, a binary-named variant of it and the default directory. It hands the chosen path
' to ReadXmlSWD or ReadSimWpnTable and reports through its ByRef flag which format was actually
' read. SaveSWD takes the same flag to choose between WriteXmlSWD and WriteFalconSWD, which joins
' the per-record byte blocks from WriteSWD. The binary layout is a 2-byte record count followed by
' 52 bytes per record, in the same field order for reading and writing.
#Region " Option Statements "

Option Strict Off
Option Explicit On
Option Infer Off

#End Region

#Region " Class DorveTo.SimWeaponTable "

Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Xml

Public Class SimWeaponTable
    ''' <summary>
    ''' Returns Nothing when no candidate file exists. ReadXml is ByRef and is set to False whenever
    ''' a binary file was read in place of XML, so passing the same variable on to SaveSWD writes
    ''' back the format that was loaded.
    ''' </summary>
    Public Function LoadSWD(ByVal DefaultDir As String,
                            ByVal fName As String,
                            ByRef ReadXml As Boolean) As F4Structs.SimWeaponDataType()

#Region " Set culture to en-US to read floats containing a '.' as decimal separator "
        'Change Culture to "en-US"
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        'Tell the culture to use '.' as decimal separator
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
#End Region

        Dim sw As F4Structs.SimWeaponDataType() = Nothing

        ' The culture set above stays on the calling thread after this method returns; the
        ' IsNumeric, CInt and CSng calls in ReadXmlSWD parse with it, so XML values must use '.'
        ' as decimal separator.
        If ReadXml = True Then
            If System.IO.File.Exists(fName) Then
                sw = ReadXmlSWD(fName)
            Else
                ' The whole path is lowercased before the name swap, so the match works whatever
                ' the case of the file name, e.g. "C:\Data\Falcon4_SWD.xml" becomes
                ' "c:\data\falcon4.swd". A name without "falcon4_swd.xml" is left unchanged and
                ' simply checked again.
                fName = LCase(fName)
                fName = fName.Replace("falcon4_swd.xml", "falcon4.swd")
                If System.IO.File.Exists(fName) Then
                    sw = ReadSimWpnTable(fName)
                    ReadXml = False
                Else
                    ' DefaultDir is joined by plain concatenation, so it must already end with a
                    ' path separator.
                    fName = DefaultDir & "falcon4_swd.xml"
                    If System.IO.File.Exists(fName) Then
                        sw = ReadXmlSWD(fName)
                    Else
                        fName = LCase(fName)
                        fName = fName.Replace("falcon4_swd.xml", "falcon4.swd")
                        If System.IO.File.Exists(fName) Then
                            sw = ReadSimWpnTable(fName)
                            ReadXml = False
                        End If
                    End If
                End If
            End If
        Else
            ' In binary mode there is no XML fallback and ReadXml stays False.
            If System.IO.File.Exists(fName) Then
                sw = ReadSimWpnTable(fName)
            Else
                fName = DefaultDir & "falcon4.swd"
                If System.IO.File.Exists(fName) Then
                    sw = ReadSimWpnTable(fName)
                End If
            End If
        End If


        Return sw
    End Function

    ''' <summary>
    ''' Returns False for a Nothing array. Only the binary branch catches exceptions; errors from
    ''' WriteXmlSWD reach the caller.
    ''' </summary>
    Public Function SaveSWD(ByVal SimWeaponDataEntries As F4Structs.SimWeaponDataType(),
                            ByVal fName As String,
                            ByRef ReadXml As Boolean) As Boolean
        Dim Saved As Boolean = False

        If IsNothing(SimWeaponDataEntries) = True Then Return False

        If ReadXml = True Then
            Saved = WriteXmlSWD(SimWeaponDataEntries, fName)
        Else
            ' The whole byte image is built in memory before the file is opened.
            Dim fData() As Byte = WriteFalconSWD(SimWeaponDataEntries)

            Try
                ' FileMode.Create truncates an existing file, so the new image fully replaces it.
                Using fstr As New FileStream(fName, FileMode.Create)
                    fstr.Write(fData, 0, fData.Length)
                    fstr.Close()

                    Saved = True

                End Using
            Catch ex As Exception
                Saved = False
            End Try
        End If

        Return Saved
    End Function

    ''' <summary>
    ''' Copy the sourcedata into a new <see cref="F4Structs.SimWeaponDataType"></see>.
    ''' </summary>
    ''' <param name="src">Source data.</param>
    Public Function CopySimWeaponDataType(ByRef src As F4Structs.SimWeaponDataType) As F4Structs.SimWeaponDataType
        ' Mnemonic is the one field copied into a new array, so changing dst.mnemonic leaves src
        ' untouched; src.mnemonic must not be Nothing because its Count is read.
        Dim dst As New F4Structs.SimWeaponDataType
        dst.area = src.area
        dst.cd = src.cd
        dst.dataIdx = src.dataIdx
        dst.domain = src.domain
        dst.flags = src.flags
        ReDim dst.mnemonic(src.mnemonic.Count - 1)
        Array.Copy(src.mnemonic, dst.mnemonic, src.mnemonic.Length)
        dst.weaponClass = src.weaponClass
        dst.weaponType = src.weaponType
        dst.weight = src.weight
        dst.xEjection = src.xEjection
        dst.yEjection = src.yEjection
        dst.zEjection = src.zEjection
        Return dst
    End Function

    ''' <summary>
    ''' Reads the whole file into memory, then walks it with a running offset. Record i starts at
    ''' byte 2 + 52 * i, so record 0 is at 2 and record 1 at 54. Values are read in the machine's
    ''' byte order by BitConverter.
    ''' </summary>
    Public Function ReadSimWpnTable(ByVal SimWpnTableFilePath As String) As F4Structs.SimWeaponDataType()
        If Not System.IO.File.Exists(SimWpnTableFilePath) Then Return Nothing

        Dim tFS As New FileStream(SimWpnTableFilePath, FileMode.Open, FileAccess.Read)
        ' A VB array bound is an upper index, so the buffer holds Length + 1 bytes and the last
        ' one stays zero.
        Dim fData(CInt(tFS.Length)) As Byte
        tFS.Read(fData, 0, CInt(tFS.Length))
        tFS.Close()

        Dim ofs As Integer = 0

        'Read number of items
        Dim itemCount As Int16 = BitConverter.ToInt16(fData, ofs)
        ofs += 2

        ' A count of zero gives an empty array with upper bound -1, and the loop does not run.
        Dim nSWD(itemCount - 1) As F4Structs.SimWeaponDataType
        For i As Integer = 0 To itemCount - 1
            Dim tSWD As New F4Structs.SimWeaponDataType

            tSWD.flags = BitConverter.ToInt32(fData, ofs) : ofs += 4
            tSWD.cd = BitConverter.ToSingle(fData, ofs) : ofs += 4
            tSWD.weight = BitConverter.ToSingle(fData, ofs) : ofs += 4
            tSWD.area = BitConverter.ToSingle(fData, ofs) : ofs += 4
            tSWD.xEjection = BitConverter.ToSingle(fData, ofs) : ofs += 4
            tSWD.yEjection = BitConverter.ToSingle(fData, ofs) : ofs += 4
            tSWD.zEjection = BitConverter.ToSingle(fData, ofs) : ofs += 4

            ' The assignment on the next line replaces the array with the eight characters decoded
            ' by Encoding.Default. Zero padding bytes come back as Chr(0) characters, which
            ' WriteXmlSWD turns into spaces and trims.
            Array.Resize(tSWD.mnemonic, 8)
            tSWD.mnemonic = Encoding.Default.GetString(fData, ofs, 8) : ofs += 8

            tSWD.weaponClass = BitConverter.ToInt32(fData, ofs) : ofs += 4
            tSWD.domain = BitConverter.ToInt32(fData, ofs) : ofs += 4
            tSWD.weaponType = BitConverter.ToInt32(fData, ofs) : ofs += 4

            tSWD.dataIdx = BitConverter.ToInt32(fData, ofs) : ofs += 4

            nSWD(i) = tSWD
        Next

        Return nSWD
    End Function

    ''' <summary>
    ''' Produces 2 + 52 * n bytes for n records, growing the buffer once per record.
    ''' </summary>
    Public Function WriteFalconSWD(ByVal SWD As F4Structs.SimWeaponDataType()) As Byte()
        Dim SWDData() As Byte = New Byte(0) {}
        Dim iPos As Integer = 0
        Dim b() As Byte = New Byte(2) {}
        Dim nData() As Byte
        ' GetBytes of the Integer length gives four bytes, and only the low two are kept as the
        ' count. For 300 entries the bytes are 2C 01 00 00, and 2C 01 is written.
        b = BitConverter.GetBytes(SWD.Length)
        Array.Resize(SWDData, 2)
        Array.Copy(b, 0, SWDData, iPos, 2)
        iPos += 2
        For i As Integer = 0 To SWD.Length - 1
            nData = WriteSWD(SWD(i))
            Array.Resize(SWDData, (SWDData.Length + nData.Length))
            Array.Copy(nData, 0, SWDData, iPos, nData.Length)
            iPos += nData.Length
        Next
        Return SWDData
    End Function

    ''' <summary>
    ''' Builds the 52-byte block in the exact order ReadSimWpnTable reads it: seven 4-byte values,
    ''' eight mnemonic bytes, then four 4-byte integers.
    ''' </summary>
    Public Function WriteSWD(ByVal SWD As F4Structs.SimWeaponDataType) As Byte()
        Dim SWDData() As Byte = New Byte(0) {}
        Dim iPos As Integer = 0
        Dim b1() As Byte = New Byte(4) {}
        Dim b2() As Byte = New Byte(4) {}
        Dim b3() As Byte = New Byte(4) {}
        Dim b4() As Byte = New Byte(4) {}
        Dim b5() As Byte = New Byte(4) {}
        Dim b6() As Byte = New Byte(4) {}
        Dim b7() As Byte = New Byte(4) {}
        Dim b8() As Byte = New Byte(4) {}
        Dim b9() As Byte = New Byte(4) {}
        Dim b10() As Byte = New Byte(4) {}
        Dim b11() As Byte = New Byte(4) {}
        b1 = BitConverter.GetBytes(SWD.flags)
        Array.Resize(SWDData, 4)
        Array.Copy(b1, 0, SWDData, iPos, 4)
        iPos += 4
        b2 = BitConverter.GetBytes(SWD.cd)
        Array.Resize(SWDData, (SWDData.Length + 4))
        Array.Copy(b2, 0, SWDData, iPos, 4)
        iPos += 4
        b3 = BitConverter.GetBytes(SWD.weight)
        Array.Resize(SWDData, (SWDData.Length + 4))
        Array.Copy(b3, 0, SWDData, iPos, 4)
        iPos += 4
        b4 = BitConverter.GetBytes(SWD.area)
        Array.Resize(SWDData, (SWDData.Length + 4))
        Array.Copy(b4, 0, SWDData, iPos, 4)
        iPos += 4
        b5 = BitConverter.GetBytes(SWD.xEjection)
        Array.Resize(SWDData, (SWDData.Length + 4))
        Array.Copy(b5, 0, SWDData, iPos, 4)
        iPos += 4
        b6 = BitConverter.GetBytes(SWD.yEjection)
        Array.Resize(SWDData, (SWDData.Length + 4))
        Array.Copy(b6, 0, SWDData, iPos, 4)
        iPos += 4
        b7 = BitConverter.GetBytes(SWD.zEjection)
        Array.Resize(SWDData, (SWDData.Length + 4))
        Array.Copy(b7, 0, SWDData, iPos, 4)
        iPos += 4
        ' Pads the mnemonic with Chr(0) up to eight characters or cuts it to eight; a Nothing
        ' mnemonic becomes eight zero characters. Because SWD is received ByVal, the resized array
        ' is only the local copy's.
        Array.Resize(SWD.mnemonic, 8)
        For i2 As Integer = 0 To 7
            Array.Resize(SWDData, (SWDData.Length + 1))
            ' Each character is stored as its own code in one byte, so only codes 0 to 255 can be
            ' written; Convert.ToByte throws for higher codes.
            SWDData(iPos) = Convert.ToByte(SWD.mnemonic(i2))
            iPos += 1
        Next
        b8 = BitConverter.GetBytes(SWD.weaponClass)
        Array.Resize(SWDData, (SWDData.Length + 4))
        Array.Copy(b8, 0, SWDData, iPos, 4)
        iPos += 4
        b9 = BitConverter.GetBytes(SWD.domain)
        Array.Resize(SWDData, (SWDData.Length + 4))
        Array.Copy(b9, 0, SWDData, iPos, 4)
        iPos += 4
        b10 = BitConverter.GetBytes(SWD.weaponType)
        Array.Resize(SWDData, (SWDData.Length + 4))
        Array.Copy(b10, 0, SWDData, iPos, 4)
        iPos += 4
        b11 = BitConverter.GetBytes(SWD.dataIdx)
        Array.Resize(SWDData, (SWDData.Length + 4))
        Array.Copy(b11, 0, SWDData, iPos, 4)
        iPos += 4

        Return SWDData
    End Function

    ''' <summary>
    ''' Each SWD start element adds one record, and the field elements that follow fill the newest
    ''' record, i - 1. A field element must therefore sit inside an SWD element. Unknown elements
    ''' are ignored, and a field whose text is not numeric keeps its default value.
    ''' </summary>
    Function ReadXmlSWD(ByVal SimWpnTableFilePath As String) As F4Structs.SimWeaponDataType()
        If Not System.IO.File.Exists(SimWpnTableFilePath) Then Return Nothing

        Dim tSWDs(-1) As F4Structs.SimWeaponDataType
        Dim i As Integer
        Dim v As String

        Using Reader As XmlReader = XmlReader.Create(SimWpnTableFilePath)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While Reader.NodeType = XmlNodeType.Element OrElse Reader.Read()
                ' SWDRecords is the root container and never becomes a record.
                If Reader.IsStartElement() Then
                    If Not Reader.Name = "SWDRecords" Then
                        If Reader.Name = "SWD" Then
                            i += 1
                            ' Array.Resize keeps the earlier records and appends one
                            ' default-valued slot.
                            Array.Resize(tSWDs, i)
                        End If
                    End If
                End If

                If Reader.NodeType = XmlNodeType.Element Then
                    Dim elname As String = Reader.Name
                    ' Steps onto the element's text node. On an empty element or a container it
                    ' lands on an end tag, whitespace or the next element, which the loop
                    ' condition then takes up.
                    Reader.Read()
                    ' A Nothing or empty value, or one containing Environment.NewLine such as the
                    ' indentation after a container's start tag, counts as empty text.
                    v = If(String.IsNullOrEmpty(Reader.Value), "", If(Reader.Value.Contains(Environment.NewLine), "", Reader.Value))
                    If elname = "Flags" AndAlso IsNumeric(v) Then
                        ' CInt rounds a fractional value to the nearest even integer, so "2.5"
                        ' gives 2.
                        tSWDs(i - 1).flags = CInt(v)
                    End If
                    If elname = "Drag" AndAlso IsNumeric(v) Then
                        tSWDs(i - 1).cd = CSng(v)
                    End If
                    If elname = "Weight" AndAlso IsNumeric(v) Then
                        tSWDs(i - 1).weight = CSng(v)
                    End If
                    If elname = "Area" AndAlso IsNumeric(v) Then
                        tSWDs(i - 1).area = CSng(v)
                    End If
                    If elname = "EjectX" AndAlso IsNumeric(v) Then
                        tSWDs(i - 1).xEjection = CSng(v)
                    End If
                    If elname = "EjectY" AndAlso IsNumeric(v) Then
                        tSWDs(i - 1).yEjection = CSng(v)
                    End If
                    If elname = "EjectZ" AndAlso IsNumeric(v) Then
                        tSWDs(i - 1).zEjection = CSng(v)
                    End If
                    ' The name is taken without a numeric check and cut to its first eight
                    ' characters, e.g. "AIM-120C7X" becomes "AIM-120C". Shorter names stay short
                    ' until WriteSWD pads them.
                    If elname = "WpnName" Then
                        If v.Length <= 8 Then
                            tSWDs(i - 1).mnemonic = v
                        Else
                            tSWDs(i - 1).mnemonic = Mid(v, 1, 8)
                        End If
                    End If
                    If elname = "WpnClass" AndAlso IsNumeric(v) Then
                        tSWDs(i - 1).weaponClass = CInt(v)
                    End If
                    If elname = "Domain" AndAlso IsNumeric(v) Then
                        tSWDs(i - 1).domain = CInt(v)
                    End If
                    If elname = "WpnType" AndAlso IsNumeric(v) Then
                        tSWDs(i - 1).weaponType = CInt(v)
                    End If
                    If elname = "WpnDatIdx" AndAlso IsNumeric(v) Then
                        tSWDs(i - 1).dataIdx = CInt(v)
                    End If
                End If
            End While
        End Using

        ' A file with no SWD elements yields an empty array; only a missing file yields Nothing.
        Return tSWDs
    End Function

    ''' <summary>
    ''' Parses like ReadXmlSWD but into a single record. The SWD counter selects nothing, so when
    ''' the file holds several SWD elements, each field keeps the last value read.
    ''' </summary>
    Function ReadXmlSWD_Single(ByVal SimWpnFilePath As String) As F4Structs.SimWeaponDataType
        If Not System.IO.File.Exists(SimWpnFilePath) Then Return Nothing

        Dim tSWD As New F4Structs.SimWeaponDataType
        Dim i As Integer
        Dim v As String

        Using Reader As XmlReader = XmlReader.Create(SimWpnFilePath)
            ' Where the Read after a start tag already stands on the next element (a file without
            ' whitespace between elements), that element is taken without reading past it.
            While Reader.NodeType = XmlNodeType.Element OrElse Reader.Read()
                If Reader.IsStartElement() Then
                    If Not Reader.Name = "SWDRecords" Then
                        If Reader.Name = "SWD" Then
                            i += 1
                        End If
                    End If
                End If

                If Reader.NodeType = XmlNodeType.Element Then
                    Dim elname As String = Reader.Name
                    Reader.Read()
                    v = If(String.IsNullOrEmpty(Reader.Value), "", If(Reader.Value.Contains(Environment.NewLine), "", Reader.Value))

                    If elname = "Flags" AndAlso IsNumeric(v) Then
                        tSWD.flags = CInt(v)
                    End If
                    If elname = "Drag" AndAlso IsNumeric(v) Then
                        tSWD.cd = CSng(v)
                    End If
                    If elname = "Weight" AndAlso IsNumeric(v) Then
                        tSWD.weight = CSng(v)
                    End If
                    If elname = "Area" AndAlso IsNumeric(v) Then
                        tSWD.area = CSng(v)
                    End If
                    If elname = "EjectX" AndAlso IsNumeric(v) Then
                        tSWD.xEjection = CSng(v)
                    End If
                    If elname = "EjectY" AndAlso IsNumeric(v) Then
                        tSWD.yEjection = CSng(v)
                    End If
                    If elname = "EjectZ" AndAlso IsNumeric(v) Then
                        tSWD.zEjection = CSng(v)
                    End If
                    If elname = "WpnName" Then
                        If v.Length <= 8 Then
                            tSWD.mnemonic = v
                        Else
                            tSWD.mnemonic = Mid(v, 1, 8)
                        End If
                    End If
                    If elname = "WpnClass" AndAlso IsNumeric(v) Then
                        tSWD.weaponClass = CInt(v)
                    End If
                    If elname = "Domain" AndAlso IsNumeric(v) Then
                        tSWD.domain = CInt(v)
                    End If
                    If elname = "WpnType" AndAlso IsNumeric(v) Then
                        tSWD.weaponType = CInt(v)
                    End If
                    If elname = "WpnDatIdx" AndAlso IsNumeric(v) Then
                        tSWD.dataIdx = CInt(v)
                    End If
                End If
            End While
        End Using

        Return tSWD
    End Function

    ''' <summary>
    ''' Writes into a side file named from the target plus "_Temp.xml" in the same folder, e.g.
    ''' "falcon4_swd.xml" gives "falcon4_swd_Temp.xml". It then deletes the target, copies the side
    ''' file over it and deletes the side file.
    ''' </summary>
    Function WriteXmlSWD(ByVal SimWeaponDataEntries() As F4Structs.SimWeaponDataType,
                         ByVal fName As String) As Boolean
        If SimWeaponDataEntries Is Nothing Then
            Return False
        End If

        Dim SWDFilePath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(fName),
                                      System.IO.Path.GetFileNameWithoutExtension(fName) & "_Temp.xml")

        If File.Exists(SWDFilePath) = True Then File.Delete(SWDFilePath)
        If Not System.IO.File.Exists(SWDFilePath) Then
            Dim sWpnMnemonic As String
            Dim xSettings As New XmlWriterSettings()
            xSettings.Indent = True
            xSettings.IndentChars = "    "
            Dim xWriter As XmlWriter = XmlWriter.Create(SWDFilePath, xSettings)

            ' Passing False ignores user overrides of the en-US settings, so '.' stays the decimal
            ' separator whatever the machine is set to.
            Dim instNfo As NumberFormatInfo = New CultureInfo("en-US", False).NumberFormat
            Dim exp, val As Double

            With xWriter
                .WriteStartDocument()
                .WriteStartElement("SWDRecords")
                For i As Integer = 0 To SimWeaponDataEntries.Length - 1
                    ' The character array becomes a string, NUL padding becomes spaces and is
                    ' trimmed. An all-blank name is written as a single space, so WpnName always
                    ' has text.
                    sWpnMnemonic = New String(SimWeaponDataEntries(i).mnemonic)
                    sWpnMnemonic = sWpnMnemonic.Replace("" & Chr(0), " ")
                    sWpnMnemonic = Trim(sWpnMnemonic)
                    If sWpnMnemonic = vbNullString Then sWpnMnemonic = " "

                    .WriteStartElement("SWD")
                    ' Num is the array index; ReadXmlSWD does not read it back.
                    .WriteAttributeString("Num", i)
                    .WriteElementString("Flags", SimWeaponDataEntries(i).flags.ToString)

                    'Info: Set Decimalpoint and round value to 3 decimal places
                    instNfo.NumberDecimalDigits = 3
                    ' Scaling by 10^3, rounding and scaling back rounds midpoints away from zero
                    ' before "F" prints three decimals. A weight of 12.3456 becomes 12345.6, then
                    ' 12346, then 12.346 and prints as "12.346".
                    exp = Math.Pow(10, instNfo.NumberDecimalDigits)

                    val = SimWeaponDataEntries(i).cd
                    val *= exp
                    val = Math.Round(val, MidpointRounding.AwayFromZero)
                    val /= exp
                    .WriteElementString("Drag", val.ToString("F", instNfo))

                    instNfo.NumberDecimalDigits = 3
                    exp = Math.Pow(10, instNfo.NumberDecimalDigits)

                    val = SimWeaponDataEntries(i).weight
                    val *= exp
                    val = Math.Round(val, MidpointRounding.AwayFromZero)
                    val /= exp

                    .WriteElementString("Weight", val.ToString("F", instNfo))

                    instNfo.NumberDecimalDigits = 3
                    exp = Math.Pow(10, instNfo.NumberDecimalDigits)

                    val = SimWeaponDataEntries(i).area
                    val *= exp
                    val = Math.Round(val, MidpointRounding.AwayFromZero)
                    val /= exp
                    .WriteElementString("Area", val.ToString("F", instNfo))

                    instNfo.NumberDecimalDigits = 3
                    exp = Math.Pow(10, instNfo.NumberDecimalDigits)

                    val = SimWeaponDataEntries(i).xEjection
                    val *= exp
                    val = Math.Round(val, MidpointRounding.AwayFromZero)
                    val /= exp
                    .WriteElementString("EjectX", val.ToString("F", instNfo))

                    instNfo.NumberDecimalDigits = 3
                    exp = Math.Pow(10, instNfo.NumberDecimalDigits)

                    val = SimWeaponDataEntries(i).yEjection
                    val *= exp
                    val = Math.Round(val, MidpointRounding.AwayFromZero)
                    val /= exp
                    .WriteElementString("EjectY", val.ToString("F", instNfo))

                    instNfo.NumberDecimalDigits = 3
                    exp = Math.Pow(10, instNfo.NumberDecimalDigits)

                    val = SimWeaponDataEntries(i).zEjection
                    val *= exp
                    val = Math.Round(val, MidpointRounding.AwayFromZero)
                    val /= exp
                    .WriteElementString("EjectZ", val.ToString("F", instNfo))

                    .WriteElementString("WpnName", sWpnMnemonic)
                    .WriteElementString("WpnClass", SimWeaponDataEntries(i).weaponClass.ToString)
                    .WriteElementString("Domain", SimWeaponDataEntries(i).domain.ToString)
                    .WriteElementString("WpnType", SimWeaponDataEntries(i).weaponType.ToString)
                    .WriteElementString("WpnDatIdx", SimWeaponDataEntries(i).dataIdx.ToString)
                    .WriteEndElement()
                Next
                .WriteEndDocument()
                ' Closing the writer flushes the XML to the side file, which must happen before
                ' AppendText opens it again.
                .Close()
            End With

            ' Appends a line break after the closing root tag.
            Using sw As StreamWriter = File.AppendText(SWDFilePath)
                sw.WriteLine("")
            End Using

        End If

        If File.Exists(fName) = True Then
            File.Delete(fName)
        End If

        ' The copy goes to the caller's path; the side file is removed only after the copy has
        ' succeeded.
        File.Copy(SWDFilePath, fName)

        If File.Exists(SWDFilePath) = True Then
            File.Delete(SWDFilePath)
        End If

        ' Returns True once the copy is done; exceptions from writing, deleting or copying are not
        ' caught here.
        Return True
    End Function

End Class

#End Region
