Imports System.IO
Imports DorveTo
Imports Xunit

''' <summary>The model header: the binary .hdr (4- and 8-byte offset versions) and the parent.dat folders.</summary>
Public Class HdrTableTests

    <Theory>
    <InlineData(&H3087000UI)>
    <InlineData(&H3087001UI)>
    Public Sub ReadsHdrFile(ByVal version As UInteger)
        Dim wide As Boolean = version = &H3087001UI
        Dim f As String = NewDir() & "KoreaObj.hdr"
        Using w As New BinaryWriter(File.Create(f))
            w.Write(version) : w.Write(1) : w.Write(0)
            w.Write(0.5F) : w.Write(0.25F) : w.Write(1.0F) : w.Write(0.75F) ' one colour
            w.Write(1) : w.Write(New Byte(1031) {})                         ' one palette, skipped
            w.Write(1) : w.Write(0)                                          ' one texture
            If wide Then w.Write(5000000000L) : w.Write(300L) Else w.Write(4000) : w.Write(300)
            w.Write(New Byte(27) {}) : w.Write(CShort(2)) : w.Write(CShort(3))
            w.Write(0) : w.Write(1) : w.Write(New Byte(11) {})               ' one LOD
            If wide Then w.Write(123456UL) : w.Write(789UL) Else w.Write(123456UI) : w.Write(789UI)
            w.Write(1)                                                       ' one parent
            For Each v In {10.0F, -1, 1, -2, 2, -3, 3, 4.5F, 5.5F} : w.Write(v) : Next
            w.Write(CShort(2)) : w.Write(CShort(1)) : w.Write(CByte(2)) : w.Write(CByte(3)) : w.Write(CByte(4)) : w.Write(CByte(1)) : w.Write(0)
            w.Write(1.0F) : w.Write(2.0F) : w.Write(3.0F)                    ' slot
            w.Write(-1.0F) : w.Write(-2.0F) : w.Write(-3.0F)                 ' dynamic
            w.Write(7) : w.Write(1000.0F) : w.Write(9) : w.Write(8000.0F)    ' LODs
        End Using

        Dim h = New HDRTable().ReadHDRTable(f)
        Assert.Equal(version, h.Version)
        Assert.Equal(0.75F, h.Colors(0).Alpha)
        Assert.Equal(If(wide, 5000000000L, 4000L), h.Textures(0).fileOffset)
        Assert.Equal(3S, h.Textures(0).refCount)
        Assert.Equal(123456UI, h.Lods(0).fileoffset)
        Assert.Equal(789UI, h.Lods(0).filesize)
        Dim p = h.Parents.Single
        ' The mixed values are compared as one array of Singles.
        Assert.Equal({10.0F, 3, 5.5F, 4}, {p.radius, p.maxZ, p.IRSign, p.nDOFs})
        Assert.Equal(3.0F, p.Slot.Single.Z)
        Assert.Equal(-2.0F, p.Dymanic.Single.Y)
        Assert.Equal({3, 4}, p.Lods.Select(Function(l) l.Nr))
        Assert.Equal(8000.0F, p.Lods(1).MaxRange)
        ' A missing file gives Nothing instead of throwing.
        Assert.Null(New HDRTable().ReadHDRTable(f & ".missing"))
        ' NewDir ends the path with a separator, so GetDirectoryName returns the test folder
        ' itself.
        Directory.Delete(Path.GetDirectoryName(f), True)
    End Sub

    <Fact>
    Public Sub CreatesHdrFromParentFolders()
        Dim dir As String = NewDir()
        For Each n In {0, 1}
            Directory.CreateDirectory(dir & n)
            File.WriteAllLines(dir & n & "/parent.dat", {"// parent " & n, "dimensions = " & (n + 5) & " -1 1 -2 2 -3 3.5",
                "TextureSets = 2", "switches = 3", "dofs = " & n, "addslot = 1 2 3", "addslot = 4 5.5 6", "addlod = model_12.bml 1000",
                "addlod = Model_" & (13 + n) & ".BML 5000.5"})
        Next
        Dim h As F4Structs.HDR
        ' The first parent.dat stays open with FileShare.Read while the header is built, so the
        ' builder has to be able to read a file that another reader still holds.
        Using held As New FileStream(dir & "0/parent.dat", FileMode.Open, FileAccess.Read, FileShare.Read) ' open elsewhere for reading only
            h = New HDRTable().CreateHDRTableNewStyle(dir)
        End Using
        Assert.Equal(2, h.Parents.Length)
        For n = 0 To 1
            Dim p = h.Parents(n)
            Assert.Equal({n + 5.0F, -1, 1, -2, 2, -3, 3.5F}, {p.radius, p.minX, p.maxX, p.minY, p.maxY, p.minZ, p.maxZ})
            ' nSlots and nLODs come from counting the addslot and addlod lines, two of each here.
            Assert.Equal({2, 3, n, 2, 2}, New Integer() {p.nTextureSets, p.nSwitches, p.nDOFs, p.nSlots, p.nLODs})
            Assert.Equal(5.5F, p.Slot(1).Y)
            Assert.Equal({12, 13 + n}, p.Lods.Select(Function(l) l.Nr))
            ' The fractional range 5000.5 is kept whole, not rounded.
            Assert.Equal(5000.5F, p.Lods(1).MaxRange)
        Next
        Directory.Delete(dir, True)
    End Sub
End Class
