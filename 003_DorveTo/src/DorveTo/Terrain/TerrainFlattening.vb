' Reads and writes a binary list of flattening records, each holding a CampID, a fixed-width name,
' an Int32 elevation and a counted list of X/Y Int32 points, with three more counted point lists
' from version 2 on. ReadElevationFlat loads the whole file into memory and walks it with one
' running offset. WriteElevationFlat builds the same layout by appending the bytes WriteFlat
' returns for each record behind a 6-byte header, then writes the buffer in one call. Both
' directions choose the name width and the optional lists from the version number alone, so the
' version passed in decides the layout. The Elevation grid property is not touched by either file
' routine.
Imports DorveTo.DorveTo.Terrain.Structs.FlatteningData

Namespace DorveTo.Terrain
Public Class TerrainFlattening

    Dim L As New CampLib

    Private m_Elevation(,) As Short = New Short(0, 0) {}
    Public Property Elevation() As Short(,)
        Get
            Return m_Elevation
        End Get
        Set(ByVal Value As Short(,))
            m_Elevation = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when the file is absent, cannot be read or is shorter than two bytes;
    ''' otherwise returns one record per stored flattening and sets FileVer from the header.
    ''' </summary>
    Public Function ReadElevationFlat(ByVal fName As String, ByRef FileVer As Short) As Flattening()

        If Not IO.File.Exists(fName) _
        Then Return Nothing

        Dim Flats(-1) As Flattening
        Dim Info As New IO.FileInfo(fName)
        Dim numFlats As Integer
        ' Sized to the whole file so every field is parsed from memory; a 0-byte file gives an
        ' empty buffer and is rejected by the length check below.
        Dim tempBuffer(Info.Length - 1) As Byte
        Dim offset As Integer
        Dim FlatNameLen As Integer
        Dim FlatName As String

        Try
            Using fs As New IO.FileStream(fName, IO.FileMode.Open, IO.FileAccess.Read)
                fs.Seek(0, IO.SeekOrigin.Begin)
                fs.Read(tempBuffer, 0, tempBuffer.Length)
                fs.Close()
                fs.Dispose()
            End Using
        Catch ex As Exception
            Return Nothing
        End Try

        If tempBuffer.Length <= 1 _
        Then Return Nothing

        FlatNameLen = 80
        offset = 0

        FileVer = BitConverter.ToInt16(tempBuffer, offset) : offset += 2
        ' The count occupies four bytes, as WriteElevationFlat stores it, but only its first two
        ' are read as an Int16, so the offset still advances by 4 to reach the first record.
        numFlats = BitConverter.ToInt16(tempBuffer, offset) : offset += 4

        ' A count of 0 leaves an empty array, and the record loop below does not run.
        ReDim Preserve Flats(numFlats - 1)

        For f As Integer = 0 To numFlats - 1
            Flats(f).CampID = BitConverter.ToInt16(tempBuffer, offset) : offset += 2
            ' Names are 40 bytes up to version 3 and 80 after. A version-1 record with two points
            ' therefore takes 2 + 40 + 4 + 4 + 16 = 66 bytes.
            If FileVer <= 3 Then FlatNameLen = 40
            ReDim Preserve Flats(f).Name(FlatNameLen - 1)
            ' The fixed-width slice is decoded with the system default encoding, the same one
            ' WriteFlat uses to encode it.
            FlatName = System.Text.Encoding.Default.GetString(tempBuffer, offset, FlatNameLen)
            Flats(f).Name = L.FixName(FlatName)
            offset += FlatNameLen
            Flats(f).Elevation = BitConverter.ToInt32(tempBuffer, offset) : offset += 4
            Flats(f).numLoc = BitConverter.ToInt32(tempBuffer, offset) : offset += 4

            ' A numLoc of 0 gives an empty Locations array.
            ReDim Preserve Flats(f).Locations(Flats(f).numLoc - 1)

            For loc As Integer = 0 To Flats(f).numLoc - 1
                Flats(f).Locations(loc).X = BitConverter.ToInt32(tempBuffer, offset) : offset += 4
                Flats(f).Locations(loc).Y = BitConverter.ToInt32(tempBuffer, offset) : offset += 4
            Next loc

            ' From version 2 on, three more lists follow the main points, each as an Int32 count
            ' and then that many X/Y Int32 pairs. A version-4 record with two points and three
            ' empty lists takes 2 + 80 + 4 + 4 + 16 + 12 = 118 bytes.
            If FileVer >= 2 Then

                Flats(f).numSoft1 = BitConverter.ToInt32(tempBuffer, offset) : offset += 4
                ReDim Preserve Flats(f).LocSoft1(Flats(f).numSoft1 - 1)
                For loc As Integer = 0 To Flats(f).numSoft1 - 1
                    Flats(f).LocSoft1(loc).X = BitConverter.ToInt32(tempBuffer, offset) : offset += 4
                    Flats(f).LocSoft1(loc).Y = BitConverter.ToInt32(tempBuffer, offset) : offset += 4
                Next loc

                Flats(f).numSoft2 = BitConverter.ToInt32(tempBuffer, offset) : offset += 4
                ReDim Preserve Flats(f).LocSoft2(Flats(f).numSoft2 - 1)
                For loc As Integer = 0 To Flats(f).numSoft2 - 1
                    Flats(f).LocSoft2(loc).X = BitConverter.ToInt32(tempBuffer, offset) : offset += 4
                    Flats(f).LocSoft2(loc).Y = BitConverter.ToInt32(tempBuffer, offset) : offset += 4
                Next loc

                Flats(f).numSoft3 = BitConverter.ToInt32(tempBuffer, offset) : offset += 4
                ReDim Preserve Flats(f).LocSoft3(Flats(f).numSoft3 - 1)
                For loc As Integer = 0 To Flats(f).numSoft3 - 1
                    Flats(f).LocSoft3(loc).X = BitConverter.ToInt32(tempBuffer, offset) : offset += 4
                    Flats(f).LocSoft3(loc).Y = BitConverter.ToInt32(tempBuffer, offset) : offset += 4
                Next loc

            End If

        Next f

        Return Flats

    End Function

    ''' <summary>
    ''' Returns True only if the file write completes; any exception during writing is swallowed and
    ''' yields False.
    ''' </summary>
    Public Function WriteElevationFlat(ByVal fName As String, ByVal FlatData() As Flattening, ByVal FileVer As Short) As Boolean

        Dim TempBuffer(0) As Byte

        Dim Success As Boolean

        Dim Offset As Integer

        Success = False

        Dim ThisFlat() As Byte
        ' Six bytes for the header: a 2-byte version and a 4-byte record count.
        ReDim Preserve TempBuffer(5)

        Offset = 0

        Array.Copy(BitConverter.GetBytes(FileVer), 0, _
            TempBuffer, Offset, 2) : Offset += 2

        ' The count is written as an Int32 from the array length.
        Array.Copy(BitConverter.GetBytes(FlatData.Length), 0, _
            TempBuffer, Offset, 4) : Offset += 4

        For f As Integer = 0 To FlatData.Length - 1

            ThisFlat = WriteFlat(FlatData(f), FileVer)
            ' Grows the buffer by exactly this record's size, so Offset always points at the end
            ' of the filled part.
            ReDim Preserve TempBuffer(TempBuffer.Length + ThisFlat.Length - 1)
            Array.Copy(ThisFlat, 0, _
                TempBuffer, Offset, ThisFlat.Length) : Offset += ThisFlat.Length

        Next f

        Try
            ' FileMode.Create replaces any existing file of that name.
            Using fs As New IO.FileStream(fName, IO.FileMode.Create)
                fs.Write(TempBuffer, 0, TempBuffer.Length)
                fs.Close()
            End Using
            Success = True
        Catch ex As Exception
        End Try

        Return Success

    End Function

    ''' <summary>
    ''' Serialises one record in the order ReadElevationFlat reads it, growing FlatBuffer by each
    ''' field's size before copying that field in.
    ''' </summary>
    Private Function WriteFlat(ByVal ThisFlat As Flattening, ByVal FileVer As Short) As Byte()
        Dim FlatBuffer(0) As Byte
        Dim fOffset As Integer

        Dim Name(80) As Byte
        Dim numLocData(4) As Byte
        Dim numSoft1Data() As Byte
        Dim numSoft2Data() As Byte
        Dim numSoft3Data() As Byte
        fOffset = 0

        Dim TempElev(), TempCamp() As Byte

        TempCamp = BitConverter.GetBytes(ThisFlat.CampID)
        ' The buffer starts at two bytes to hold the first two bytes of the CampID encoding.
        ReDim Preserve FlatBuffer(1)
        Array.Copy(TempCamp, 0, FlatBuffer, fOffset, 2) : fOffset += 2

        Name = System.Text.Encoding.Default.GetBytes(ThisFlat.Name)
        ' The name is stored as 80 bytes, 40 up to version 3 as ReadElevationFlat reads it. Longer
        ' encodings are cut and shorter ones are padded with zero bytes.
        Dim NameLen As Integer = 80
        If FileVer <= 3 Then NameLen = 40
        ReDim Preserve Name(NameLen - 1)
        ReDim Preserve FlatBuffer(FlatBuffer.Length + NameLen - 1)
        Array.Copy(Name, 0, FlatBuffer, fOffset, NameLen) : fOffset += NameLen

        TempElev = BitConverter.GetBytes(ThisFlat.Elevation)
        ' Each ReDim to Length + 3 raises the upper bound by 3, which adds exactly four bytes for
        ' one Int32 field.
        ReDim Preserve FlatBuffer(FlatBuffer.Length + 3)
        Array.Copy(TempElev, 0, FlatBuffer, fOffset, 4) : fOffset += 4

        ' The count is written from numLoc, and the loop reads that many entries, so numLoc must
        ' not exceed the length of Locations.
        numLocData = BitConverter.GetBytes(ThisFlat.numLoc)
        ReDim Preserve FlatBuffer(FlatBuffer.Length + 3)
        Array.Copy(numLocData, 0, FlatBuffer, fOffset, 4) : fOffset += 4

        For loc As Integer = 0 To ThisFlat.numLoc - 1
            Dim tX() As Byte = BitConverter.GetBytes(ThisFlat.Locations(loc).X)
            ReDim Preserve FlatBuffer(FlatBuffer.Length + 3)
            Array.Copy(tX, 0, FlatBuffer, fOffset, 4) : fOffset += 4
            Dim tY() As Byte = BitConverter.GetBytes(ThisFlat.Locations(loc).Y)
            ReDim Preserve FlatBuffer(FlatBuffer.Length + 3)
            Array.Copy(tY, 0, FlatBuffer, fOffset, 4) : fOffset += 4
        Next loc

        ' This version test matches the reader's, so the three extra lists are written exactly
        ' when ReadElevationFlat expects them.
        If FileVer >= 2 Then

            numSoft1Data = BitConverter.GetBytes(ThisFlat.numSoft1)
            ReDim Preserve FlatBuffer(FlatBuffer.Length + 3)
            Array.Copy(numSoft1Data, 0, FlatBuffer, fOffset, 4) : fOffset += 4

            For loc As Integer = 0 To ThisFlat.numSoft1 - 1
                Dim tSoft1X1() As Byte = BitConverter.GetBytes(ThisFlat.LocSoft1(loc).X)
                ReDim Preserve FlatBuffer(FlatBuffer.Length + 3)
                Array.Copy(tSoft1X1, 0, FlatBuffer, fOffset, 4) : fOffset += 4
                Dim tSoft1Y1() As Byte = BitConverter.GetBytes(ThisFlat.LocSoft1(loc).Y)
                ReDim Preserve FlatBuffer(FlatBuffer.Length + 3)
                Array.Copy(tSoft1Y1, 0, FlatBuffer, fOffset, 4) : fOffset += 4
            Next loc

            numSoft2Data = BitConverter.GetBytes(ThisFlat.numSoft2)
            ReDim Preserve FlatBuffer(FlatBuffer.Length + 3)
            Array.Copy(numSoft2Data, 0, FlatBuffer, fOffset, 4) : fOffset += 4

            For loc As Integer = 0 To ThisFlat.numSoft2 - 1
                Dim tSoft1X2() As Byte = BitConverter.GetBytes(ThisFlat.LocSoft2(loc).X)
                ReDim Preserve FlatBuffer(FlatBuffer.Length + 3)
                Array.Copy(tSoft1X2, 0, FlatBuffer, fOffset, 4) : fOffset += 4
                Dim tSoft1Y2() As Byte = BitConverter.GetBytes(ThisFlat.LocSoft2(loc).Y)
                ReDim Preserve FlatBuffer(FlatBuffer.Length + 3)
                Array.Copy(tSoft1Y2, 0, FlatBuffer, fOffset, 4) : fOffset += 4
            Next loc
            numSoft3Data = BitConverter.GetBytes(ThisFlat.numSoft3)
            ReDim Preserve FlatBuffer(FlatBuffer.Length + 3)
            Array.Copy(numSoft3Data, 0, FlatBuffer, fOffset, 4) : fOffset += 4

            For loc As Integer = 0 To ThisFlat.numSoft3 - 1
                Dim tSoft1X3() As Byte = BitConverter.GetBytes(ThisFlat.LocSoft3(loc).X)
                ReDim Preserve FlatBuffer(FlatBuffer.Length + 3)
                Array.Copy(tSoft1X3, 0, FlatBuffer, fOffset, 4) : fOffset += 4
                Dim tSoft1Y3() As Byte = BitConverter.GetBytes(ThisFlat.LocSoft3(loc).Y)
                ReDim Preserve FlatBuffer(FlatBuffer.Length + 3)
                Array.Copy(tSoft1Y3, 0, FlatBuffer, fOffset, 4) : fOffset += 4
            Next loc

        End If

        Return FlatBuffer

    End Function

End Class
End Namespace
