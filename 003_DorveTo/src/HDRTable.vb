' Builds an HDR structure either from one binary HDR table file or from a folder tree of
' per-parent text files. ReadHDRTable walks the binary file with a single running offset through
' fixed sections in order: version, colors, skipped palettes, textures, LODs, parent headers, then
' per-parent slot, dynamic and LOD data. CheckCount guards each counted section before its array
' is sized. CreateHDRTableNewStyle fills only the Parents array, calling GetParentData once per
' numbered subfolder to parse its parent.dat.
Imports System.IO
Imports System.Threading
Imports System.Globalization
Imports System.Math

Public Class HDRTable

    ''' <summary>
    ''' entrySize is the byte size assumed per element, so the count may not exceed the bytes left
    ''' after offset o divided by it; for example, 100 bytes left with entrySize 16 allows at most 6
    ''' elements.
    ''' </summary>
    Private Shared Sub CheckCount(ByVal count As Integer, ByVal entrySize As Integer, ByVal b() As Byte, ByVal o As Integer)
        If count < 0 OrElse count > (b.Length - o) \ entrySize Then
            Throw New InvalidDataException("Element count exceeds the remaining data.")
        End If
    End Sub

    Public Function ReadHDRTable(ByVal HDRTableFilePath As String) As HDR
        Dim b64 As Boolean = False
        Dim o As Integer 'Offset
        Dim hdrData As New HDR
        Dim i, j, k As Integer
        ' A missing file yields Nothing rather than an exception, so callers must test the result.
        If Not File.Exists(HDRTableFilePath) Then
            'Cannot find the HDR Table File
            Return Nothing

        End If
        '1. Read File in to Byte Buffer
        Dim f As FileStream = New System.IO.FileStream(HDRTableFilePath, FileMode.Open, FileAccess.Read)
        Dim b(CInt(f.Length)) As Byte
        f.Read(b, 0, CInt(f.Length))
        f.Close()
        '2. Check For Version
        'Position HDR version is stored in the HDR File
        o = 0
        ' The version selects the offset width for textures and LODs; only 0x03087001 switches to
        ' 8-byte fields, and every other value is read as the 4-byte layout.
        hdrData.Version = BitConverter.ToUInt32(b, o) : o += 4
        'Versions,
        '0x03087000 -> 4 Byte Version
        '0x03087001 -> 8 Byte Version
        If hdrData.Version = &H3087000UI Then
            b64 = False
        ElseIf hdrData.Version = &H3087001UI Then
            b64 = True
        Else
            'Solange nur 4Byteversionen
            b64 = False
        End If
        '3. Anzahl der Farben hinzufügen
        hdrData.nColors = BitConverter.ToInt32(b, o) : o += 4
        hdrData.NoDarkColors = BitConverter.ToInt32(b, o) : o += 4
        '4. Farben hinzufügen
        CheckCount(hdrData.nColors, 16, b, o)
        ' With nColors 0 the array is sized to -1, which gives an empty array and the loop does
        ' not run.
        ReDim Preserve hdrData.Colors(hdrData.nColors - 1)
        For i = 0 To hdrData.nColors - 1
            hdrData.Colors(i).Red = BitConverter.ToSingle(b, o) : o += 4
            hdrData.Colors(i).Green = BitConverter.ToSingle(b, o) : o += 4
            hdrData.Colors(i).Blue = BitConverter.ToSingle(b, o) : o += 4
            hdrData.Colors(i).Alpha = BitConverter.ToSingle(b, o) : o += 4
        Next
        '5. PalSize hinzufügen
        i = BitConverter.ToInt32(b, o) : o += 4
        ' Palettes are not kept: each one is skipped as 256 four-byte entries plus 8 bytes, 1032
        ' bytes in all.
        CheckCount(i, 256 * 4 + 8, b, o)
        For j = 0 To i - 1
            o += 256 * 4 'Byte
            o += 8 'TextureFileOffset + 8Byte (imagefile Description)
        Next
        '6. Anzahl der Texturen hinzufügen
        i = BitConverter.ToInt32(b, o) : o += 4
        ' The returned value is discarded; the call only reads the 4 bytes that the offset then
        ' steps over.
        BitConverter.ToInt32(b, o) : o += 4 'Garbage
        CheckCount(i, 40, b, o)
        ReDim Preserve hdrData.Textures(i - 1)
        ' Each texture record is offset and size (4 bytes each, or 8 each in the 8-byte version),
        ' then 28 skipped bytes, then palID and refCount, so 36 or 48 bytes per record.
        For j = 0 To i - 1
            'Modelfiles
            If b64 = True Then
                hdrData.Textures(j).fileOffset = BitConverter.ToInt64(b, o) : o += 8
                hdrData.Textures(j).fileSize = BitConverter.ToInt64(b, o) : o += 8
                'F4:BOS
            Else
                hdrData.Textures(j).fileOffset = BitConverter.ToInt32(b, o) : o += 4
                hdrData.Textures(j).fileSize = BitConverter.ToInt32(b, o) : o += 4

            End If
            'Garbage
            o += 28
            hdrData.Textures(j).palID = BitConverter.ToInt16(b, o) : o += 2
            hdrData.Textures(j).refCount = BitConverter.ToInt16(b, o) : o += 2
        Next
        '7. Anzahl der Lods hinzufügen
        o += 4 'Garbage
        j = BitConverter.ToInt32(b, o) : o += 4
        CheckCount(j, 20, b, o)
        ReDim Preserve hdrData.Lods(j - 1)
        ' Each LOD record starts with 12 skipped bytes, then an offset and size whose width
        ' follows b64; 8-byte values are narrowed to UInt32.
        For k = 0 To j - 1
            '7.5 Garbage (Box.center, radius)
            o += 12
            If b64 = True Then
                hdrData.Lods(k).fileoffset = CType(BitConverter.ToUInt64(b, o), UInt32) : o += 8
                hdrData.Lods(k).filesize = CType(BitConverter.ToUInt64(b, o), UInt32) : o += 8
            Else
                hdrData.Lods(k).fileoffset = BitConverter.ToUInt32(b, o) : o += 4
                hdrData.Lods(k).filesize = BitConverter.ToUInt32(b, o) : o += 4
            End If

        Next
        '8 Parents anhängen
        k = BitConverter.ToInt32(b, o) : o += 4
        CheckCount(k, 48, b, o)
        ReDim Preserve hdrData.Parents(k - 1)
        ' All parent headers are read first as a contiguous block of 48-byte records; the
        ' variable-length data for each parent comes only after the whole block.
        For j = 0 To k - 1
            '8.1 Kopfdaten hinzufügen
            hdrData.Parents(j).radius = BitConverter.ToSingle(b, o) : o += 4
            hdrData.Parents(j).minX = BitConverter.ToSingle(b, o) : o += 4
            hdrData.Parents(j).maxX = BitConverter.ToSingle(b, o) : o += 4
            hdrData.Parents(j).minY = BitConverter.ToSingle(b, o) : o += 4
            hdrData.Parents(j).maxY = BitConverter.ToSingle(b, o) : o += 4
            hdrData.Parents(j).minZ = BitConverter.ToSingle(b, o) : o += 4
            hdrData.Parents(j).maxZ = BitConverter.ToSingle(b, o) : o += 4
            hdrData.Parents(j).RadarSign = BitConverter.ToSingle(b, o) : o += 4
            hdrData.Parents(j).IRSign = BitConverter.ToSingle(b, o) : o += 4
            hdrData.Parents(j).nTextureSets = BitConverter.ToInt16(b, o) : o += 2
            hdrData.Parents(j).nDynamicCoords = BitConverter.ToInt16(b, o) : o += 2
            hdrData.Parents(j).nLODs = Buffer.GetByte(b, o) : o += 1
            hdrData.Parents(j).nSwitches = Buffer.GetByte(b, o) : o += 1
            hdrData.Parents(j).nDOFs = Buffer.GetByte(b, o) : o += 1
            hdrData.Parents(j).nSlots = Buffer.GetByte(b, o) : o += 1
            ' The last header field is read into Unused, which completes the 48 bytes per parent:
            ' nine singles, two shorts, four bytes and one int.
            hdrData.Parents(j).Unused = BitConverter.ToInt32(b, o) : o += 4
        Next
        '8.2 Slotdaten hinzufügen
        For j = 0 To k - 1
            'Koppeldatenblock
            ReDim Preserve hdrData.Parents(j).Slot(hdrData.Parents(j).nSlots - 1)
            ' Each slot is three singles, 12 bytes, so a parent with 3 slots consumes 36 bytes.
            For i = 0 To hdrData.Parents(j).nSlots - 1
                hdrData.Parents(j).Slot(i).X = BitConverter.ToSingle(b, o) : o += 4
                hdrData.Parents(j).Slot(i).Y = BitConverter.ToSingle(b, o) : o += 4
                hdrData.Parents(j).Slot(i).Z = BitConverter.ToSingle(b, o) : o += 4
            Next
            'DynamicData result hmp...
            ReDim Preserve hdrData.Parents(j).Dymanic(hdrData.Parents(j).nDynamicCoords - 1)
            For i = 0 To hdrData.Parents(j).nDynamicCoords - 1
                hdrData.Parents(j).Dymanic(i).X = BitConverter.ToSingle(b, o) : o += 4
                hdrData.Parents(j).Dymanic(i).Y = BitConverter.ToSingle(b, o) : o += 4
                hdrData.Parents(j).Dymanic(i).Z = BitConverter.ToSingle(b, o) : o += 4
            Next


            'Lods anhängen
            ReDim Preserve hdrData.Parents(j).Lods(hdrData.Parents(j).nLODs - 1)
            ' Each parent LOD entry is a 4-byte raw number and a 4-byte range, 8 bytes per entry.
            For i = 0 To hdrData.Parents(j).nLODs - 1
                ' The raw number maps through (raw - 1) / 2 with Math.Round's default
                ' round-half-to-even, so raw 5 gives 2, while raw 4 gives 1.5, which rounds to 2.
                hdrData.Parents(j).Lods(i).Nr = CType(Round((BitConverter.ToInt32(b, o) - 1) / 2, 0), Integer) : o += 4
                hdrData.Parents(j).Lods(i).MaxRange = BitConverter.ToSingle(b, o) : o += 4
            Next i
        Next
        '9. Rückgabe aufrufen
        Return hdrData
    End Function
    ''' <summary>
    ''' Create a hdr.One From The New Files
    ''' Includes The Parent.Data. Temp Only, It Will Soon Be Redundant
    ''' </summary>
    ''' <param name="ModelPath">The Path Where The BOS Data Lives. The End Findes With A \ Call Before Me.FilePath</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateHDRTableNewStyle(ByVal ModelPath As String) As HDR
        'Parents In Folders/Collectors Der Name Ist Die Nummer Die Elemente Werden Addiert Kein Überschreiben 
        Dim hdrData As New HDR

        ' Each subdirectory of ModelPath stands for one parent, and its folder name is the parent
        ' index.
        Dim MainFolder As New DirectoryInfo(ModelPath)
        Dim ParentCollectors() As DirectoryInfo = MainFolder.GetDirectories
        ' Without any subdirectory there is nothing to load and Nothing is returned.
        If ParentCollectors.Length < 1 Then
            Return Nothing
        End If
        'Mit Parent.Data und Lods beschäftigen. Lods Möüssen Hinzugefügt Werden. Parent.Data Ersetzt Die Strukturen
        ReDim Preserve hdrData.Parents(ParentCollectors.Length - 1)

        For cnt As Integer = 0 To ParentCollectors.Length - 1
            Dim ParentCount As String = ParentCollectors(cnt).Name
            If IsNumeric(ParentCount) Then
                Dim p As Integer = CInt(ParentCount)
                ' Non-numeric or out-of-range names are ignored; names that map to the same
                ' number, such as "1" and "01", overwrite each other, and the one enumerated last
                ' wins.
                If p >= 0 And p < ParentCollectors.Length Then
                    ' The path is built by plain concatenation, so ModelPath must already end with
                    ' a backslash.
                    Dim newParentPath As String = ModelPath & ParentCount & "\"
                    Dim newParent As HdrParent = GetParentData(newParentPath)
                    'Evtl. Die Slots Vorher Reset. Aber Wie Richtig. Allerdings Solange Slots Und Radar Nicht Funktionieren, Egal. So Kann Updaten
                    hdrData.Parents(p) = newParent

                End If

            End If
        Next


        ' Only Parents is populated; Colors, Textures and Lods stay unassigned in the returned
        ' HDR.
        Return hdrData

    End Function


    ''' <summary>
    ''' Reads one parent.dat of "key = values" lines into an HdrParent; unknown keys are ignored,
    ''' and repeated addslot or addlod lines each append one entry.
    ''' </summary>
    Private Function GetParentData(ByVal ParentDir As String) As F4Structs.HdrParent
        Dim RetValue As New F4Structs.HdrParent
        ' The culture is set so that CSng and IsNumeric read "." as the decimal separator; the
        ' change stays on the calling thread after the method returns.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        Dim ParentDatFile As String = ParentDir & "parent.dat"
        If Not IO.File.Exists(ParentDatFile) Then
            ' A missing parent.dat returns Nothing, which the caller stores directly into the
            ' Parents array.
            Return Nothing
        End If
        'Die Datei ist wie immer nicht richtig geschrieben, enthält mehr als benötigt.

        Dim fs As New FileStream(ParentDatFile, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fs)
        Do Until sr.EndOfStream
            Dim line As String = sr.ReadLine()
            line = Trim(line)
            Dim what = "" 'Datenwert
            Dim SplitString() As String 'Array Für Die Zerlegung Der Konfigzeile
            ' Lines without "=" give a single-element split and are skipped; the key is the
            ' trimmed, lower-cased text before the first "=".
            SplitString = Split(line, "=")
            If SplitString.Length > 1 Then
                'Datentyp feststellen
                what = Trim(SplitString(0))
                'what ist dann der String/Der Wert Der Links Vom Gleich Steht
                what = LCase(what)
                'Hier die Typen setzen je nach dem, was gerade aktuell in Zeile 0 steht.
                Select Case what
                    Case "dimensions"
                        'Da Kommen Mehrere Zahlen, wir brauchen 7, der Rest geht unter
                        Dim pos As Integer = line.IndexOf("=") + 2
                        'Die Zahlen Stehen wohl Radius, minX, maxX, minY, maxY, minZ, maxZ
                        Dim Zahlen(6) As String
                        ' Values are split on single spaces, so doubled spaces yield empty entries
                        ' that fail IsNumeric and leave that field unchanged; dimensions needs at
                        ' least seven entries or none of them is applied.
                        Zahlen = Split(Trim(Mid$(line, pos, line.Length)), " ")
                        If Zahlen.Length > 6 Then
                            If IsNumeric(Zahlen(0)) Then RetValue.radius = CSng(Zahlen(0))
                            If IsNumeric(Zahlen(1)) Then RetValue.minX = CSng(Zahlen(1))
                            If IsNumeric(Zahlen(2)) Then RetValue.maxX = CSng(Zahlen(2))
                            If IsNumeric(Zahlen(3)) Then RetValue.minY = CSng(Zahlen(3))
                            If IsNumeric(Zahlen(4)) Then RetValue.maxY = CSng(Zahlen(4))
                            If IsNumeric(Zahlen(5)) Then RetValue.minZ = CSng(Zahlen(5))
                            If IsNumeric(Zahlen(6)) Then RetValue.maxZ = CSng(Zahlen(6))
                        End If
                    Case "texturesets"
                        'Eine Zahl Hier. Und Die Ersetzt
                        Dim pos As Integer = line.IndexOf("=") + 2
                        Dim Zahlen(0) As String
                        Zahlen = Split(Trim(Mid$(line, pos, line.Length)), " ")
                        If Zahlen.Length > 0 Then
                            If IsNumeric(Zahlen(0)) Then RetValue.nTextureSets = CShort(Zahlen(0))

                        End If
                    Case "switches"
                        'Eine Zahl Hier
                        Dim pos As Integer = line.IndexOf("=") + 2
                        Dim Zahlen(0) As String
                        Zahlen = Split(Trim(Mid$(line, pos, line.Length)), " ")
                        If Zahlen.Length > 0 Then
                            If IsNumeric(Zahlen(0)) Then RetValue.nSwitches = CByte(Zahlen(0))

                        End If
                    Case "dofs"
                        'Eine Zahl Hier
                        Dim pos As Integer = line.IndexOf("=") + 2
                        Dim Zahlen(0) As String
                        Zahlen = Split(Trim(Mid$(line, pos, line.Length)), " ")
                        If Zahlen.Length > 0 Then
                            If IsNumeric(Zahlen(0)) Then RetValue.nDOFs = CByte(Zahlen(0))

                        End If
                    Case "addslot"
                        'Eine Zeile, Einer Hinzufügen NoSLots+1
                        If RetValue.Slot Is Nothing Then
                            ' The slot array grows by one entry before the values are checked, so
                            ' the new element exists even when the line holds fewer than three
                            ' numbers.
                            ReDim Preserve RetValue.Slot(0)
                        Else
                            ReDim Preserve RetValue.Slot(RetValue.Slot.Length)
                        End If

                        Dim c As Integer = RetValue.Slot.Length - 1
                        Dim pos As Integer = line.IndexOf("=") + 2
                        'Die Zahlen Stehen wohl X, Y, Z
                        Dim Zahlen(2) As String
                        Zahlen = Split(Trim(Mid$(line, pos, line.Length)), " ")
                        If Zahlen.Length > 2 Then
                            If IsNumeric(Zahlen(0)) Then RetValue.Slot(c).X = CSng(Zahlen(0))
                            If IsNumeric(Zahlen(1)) Then RetValue.Slot(c).Y = CSng(Zahlen(1))
                            If IsNumeric(Zahlen(2)) Then RetValue.Slot(c).Z = CSng(Zahlen(2))
                            ' nSlots is set from the array length only after a line with at least
                            ' three values, so it tracks the count of appended slots.
                            RetValue.nSlots = CByte(c + 1)
                        End If

                    Case "addlod"
                        'Eine Zeile, Einer Hinzufügen AddLod+1
                        If RetValue.Lods Is Nothing Then
                            ReDim Preserve RetValue.Lods(0)
                        Else
                            ReDim Preserve RetValue.Lods(RetValue.Lods.Length)
                        End If

                        Dim c As Integer = RetValue.Lods.Length - 1
                        Dim pos As Integer = line.IndexOf("=") + 2
                        'Die Zahlen Stehen wohl Dateiname, LodValue
                        Dim Zahlen(1) As String
                        Zahlen = Split(Trim(Mid$(line, pos, line.Length)), " ")
                        If Zahlen.Length > 1 Then
                            'Nummer Muss Lesbar Rausgeholt Werden
                            Dim nr As String = LCase(Zahlen(0))
                            nr = nr.Replace("model_", "")
                            nr = nr.Replace(".bml", "")
                            If IsNumeric(nr) Then RetValue.Lods(c).Nr = CInt(nr)
                            If IsNumeric(Zahlen(1)) Then RetValue.Lods(c).MaxRange = CSng(Zahlen(1))
                            ' As with slots, nLODs is updated only when the line supplies both a
                            ' file name and a range.
                            RetValue.nLODs = CByte(c + 1)
                        End If
                End Select
            End If

        Loop
        fs.Flush()
        fs.Close()
        fs.Dispose()

        Return RetValue
    End Function
End Class
