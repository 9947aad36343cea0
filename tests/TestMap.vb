''' <summary>
''' A small map of either game, as the tests write it: globals (which the test plugin reads), a
''' scenario with one BSP record, a weapon holding a reference to a bitmap, a lone ID of a second
''' bitmap and one reflexive, the two bitmaps, the BSP, and a color table with two colors.
''' </summary>
Public Class TestMap
    ''' <summary>The address of a Halo 1 map's tag array, from which its magic follows.</summary>
    Public Const Halo1Address As Integer = &H40440028
    ''' <summary>
    ''' The tag numbers index Classes, Paths and the per-tag arrays directly. Slot 0 is an unused
    ''' placeholder.
    ''' </summary>
    Public Const Globals As Integer = 1, Scenario As Integer = 2, Weapon As Integer = 3, Bitmap As Integer = 4, Scope As Integer = 5, Bsp As Integer = 6, Colors As Integer = 7
    Public Shared ReadOnly Classes() As String = {"", "matg", "scnr", "weap", "bitm", "bitm", "sbsp", "colo"}
    Public Shared ReadOnly Paths() As String = {"", "globals\globals", "scenarios\test\test", "objects\weapons\rifle\rifle", "objects\weapons\rifle\bitmaps\rifle", "objects\weapons\rifle\bitmaps\scope", "scenarios\test\test_bsp", "ui\colors"}
    ''' <summary>
    ''' Magic is added to a file offset to give the address stored in the map, as Reflexive,
    ''' Reference and the index entries do.
    ''' </summary>
    Public Magic, IndexOffset, TagDataEnd As Integer
    Public MetaOffset(7), MetaSize(7), PathOffset(7) As Integer
    Public ReadOnly Halo2 As Boolean
    ''' <summary>The size of the color table's Main struct, a reflexive, after which its chunks follow.</summary>
    Public ReadOnly ColorsMain As Integer
    ''' <summary>
    ''' Every write seeks to an absolute offset. Gaps left between writes stay zero, which also ends
    ''' each piece of text.
    ''' </summary>
    Private ReadOnly data As New MemoryStream
    Private ReadOnly w As New BinaryWriter(data)

    Public Shared Function ID(ByVal n As Integer) As Integer
        ' Each tag adds &H10001, so both halves step by one: tag 1 is &HE1740000 and tag 2 is
        ' &HE1750001. Subtracting 2^32 keeps CInt in range.
        Return CInt(&HE1740000L + (n - 1) * &H10001L - &H100000000L)
    End Function

    Public Sub New(ByVal version As Integer, Optional ByVal address As Integer = Halo1Address)
        Halo2 = (version = 8)
        ColorsMain = If(Halo2, 8, 12)
        ' The color table is the Main struct plus two 48-byte chunks.
        MetaSize = {0, 48, If(Halo2, 604, 1488), If(Halo2, 48, 64), 16, 16, 32, ColorsMain + 96}
        PutClass(0, "head") : Put(4, version) : PutClass(&H7FC, "foot")
        ' The index writers must run first, because they set MetaOffset, PathOffset and Magic,
        ' which everything below uses.
        If Halo2 Then WriteHalo2Index() Else WriteHalo1Index(address)

        Dim g As Integer = MetaOffset(Globals)
        ' The globals hold float 1.5, int 7, shorts 3 and 1, and int 5, which fill the 16 bytes
        ' before the name.
        w.Seek(g, SeekOrigin.Begin) : w.Write(1.5F) : w.Write(7) : w.Write(3S) : w.Write(1S) : w.Write(5)
        PutText(g + 16, "globals")
        Dim s As Integer = MetaOffset(Scenario), record As Integer = s + If(Halo2, 536, 1456)
        Reflexive(s + If(Halo2, 528, 1444), 1, record)
        ' The scenario's one BSP record holds the BSP's file offset, its size of 32, its address
        ' and, at +16, a reference to it.
        Put(record, MetaOffset(Bsp)) : Put(record + 4, 32) : Put(record + 8, MetaOffset(Bsp) + Magic)
        Reference(record + 16, Bsp)
        Dim weap As Integer = MetaOffset(Weapon), chunk As Integer = weap + If(Halo2, 32, 48)
        Reference(weap, Bitmap)
        Put(weap + If(Halo2, 12, 28), ID(Scope))
        Reflexive(chunk - 16, 1, chunk)
        w.Seek(chunk, SeekOrigin.Begin) : w.Write(0.5F) : w.Write(1.0F)
        For k As Integer = 0 To 7
            ' For k from 0 to 3 this fills the Bitmap tag with 1 to 4, and for k from 4 to 7 the
            ' Scope tag (Bitmap + 1) with 5 to 8. The BSP gets 9 to 16 across its 32 bytes.
            Put(MetaOffset(Bitmap + k \ 4) + (k Mod 4) * 4, k + 1)
            Put(MetaOffset(Bsp) + k * 4, k + 9)
        Next
        Dim colo As Integer = MetaOffset(Colors), red As Integer = colo + ColorsMain
        Reflexive(colo, 2, red)
        ' Each chunk holds its name at 0 and four floats at 32: red is 1, 1, 0, 0 and blue is 1,
        ' 0, 0, 1.
        PutText(red, "red") : w.Seek(red + 32, SeekOrigin.Begin) : w.Write(1.0F) : w.Write(1.0F) : w.Write(0F) : w.Write(0F)
        PutText(red + 48, "blue") : w.Seek(red + 80, SeekOrigin.Begin) : w.Write(1.0F) : w.Write(0F) : w.Write(0F) : w.Write(1.0F)
        ' The file length is written last, once every write has extended the stream.
        Put(8, data.Length)
    End Sub

    Private Sub WriteHalo2Index()
        Dim pos As Integer = 2048
        For n As Integer = 1 To 7
            PathOffset(n) = pos
            PutText(pos, Paths(n))
            ' The + 1 leaves a zero byte after each path.
            pos += Paths(n).Length + 1
        Next
        ' Rounds up to a multiple of 4, for example 2130 becomes 2132. The entries are stored
        ' relative to 2048.
        Dim pathIndex As Integer = (pos + 3) And Not 3
        For n As Integer = 1 To 7
            Put(pathIndex + (n - 1) * 4, PathOffset(n) - 2048)
        Next
        Put(&H2C0, 7) : Put(&H2C4, 2048) : Put(&H2C8, pos - 2048) : Put(&H2CC, pathIndex)
        PutText(&H120, "02.09.27.09809") : Put(&H140, 1) : PutText(&H198, "testmap")
        ' The 7 path entries take 28 bytes, so the tag index starts right after them.
        IndexOffset = pathIndex + 28
        Dim classTable() As String = {"matg", "scnr", "weap", "bitm", "sbsp", "colo"}
        ' The index's own pointers are stored as offset plus secondaryMagic. The class table has a
        ' 32-byte header and 12 bytes per class, and the tag table follows it.
        Dim secondaryMagic As Integer = -2147000000, tagTable As Integer = IndexOffset + 32 + 12 * classTable.Length
        Put(IndexOffset, IndexOffset + 32 + secondaryMagic) : Put(IndexOffset + 4, classTable.Length)
        Put(IndexOffset + 8, tagTable + secondaryMagic) : Put(IndexOffset + &HC, ID(Scenario)) : Put(IndexOffset + &H10, ID(Globals))
        Put(IndexOffset + &H18, 7) : PutClass(IndexOffset + &H1C, "tags")
        For c As Integer = 0 To classTable.Length - 1
            PutClass(IndexOffset + 32 + c * 12, classTable(c))
        Next
        Dim indexSize As Integer = tagTable + 7 * 16 - IndexOffset
        Put(&H10, IndexOffset) : Put(&H14, indexSize)
        ' Chosen so that the end of the index, where the meta begins, maps to &H80061000.
        Magic = CInt(&H80061000L - &H100000000L) - (IndexOffset + indexSize)
        pos = IndexOffset + indexSize
        ' The BSP's meta goes last, but each entry still sits at its tag number's slot. The BSP
        ' entry gets no address or size; it is reached through the scenario record.
        For Each n As Integer In {1, 2, 3, 4, 5, 7, 6}
            MetaOffset(n) = pos
            pos += MetaSize(n)
            PutClass(tagTable + (n - 1) * 16, Classes(n)) : Put(tagTable + (n - 1) * 16 + 4, ID(n))
            If n <> Bsp Then Put(tagTable + (n - 1) * 16 + 8, MetaOffset(n) + Magic) : Put(tagTable + (n - 1) * 16 + 12, MetaSize(n))
        Next
        TagDataEnd = pos
    End Sub

    Private Sub WriteHalo1Index(ByVal address As Integer)
        PutText(&H20, "testmap") : PutText(&H40, "01.00.00.0564") : Put(&H60, 1)
        ' On Halo 1 the 32-byte BSP sits before the index, which therefore starts at 2080.
        MetaOffset(Bsp) = 2048
        IndexOffset = 2048 + 32
        ' The first 32-byte tag entry, at IndexOffset + 40, maps to the given address.
        Magic = address - (IndexOffset + 40)
        Put(&H10, IndexOffset) : Put(IndexOffset, IndexOffset + 40 + Magic) : Put(IndexOffset + 4, ID(Scenario))
        Put(IndexOffset + &HC, 7) : PutClass(IndexOffset + &H24, "tags")
        Dim pos As Integer = IndexOffset + 40 + 7 * 32
        For n As Integer = 1 To 7
            Dim entry As Integer = IndexOffset + 40 + (n - 1) * 32
            PutClass(entry, Classes(n))
            ' Only the weapon gets parent classes. The other entries get bytes of 255.
            PutClass(entry + 4, If(n = Weapon, "item", "ÿÿÿÿ")) : PutClass(entry + 8, If(n = Weapon, "obje", "ÿÿÿÿ"))
            Put(entry + 12, ID(n))
            PathOffset(n) = pos
            Put(entry + 16, pos + Magic)
            PutText(pos, Paths(n))
            pos += Paths(n).Length + 1
        Next
        ' The BSP is skipped because its meta is already placed before the index.
        pos = (pos + 3) And Not 3
        For n As Integer = 1 To 7
            If n = Bsp Then Continue For
            MetaOffset(n) = pos
            Put(IndexOffset + 40 + (n - 1) * 32 + 20, pos + Magic)
            pos += MetaSize(n)
        Next
        TagDataEnd = pos
        Put(&H14, TagDataEnd - IndexOffset)
        ' Writes four zero bytes 60 bytes past the tag data, which extends the stream by 64 bytes.
        Put(TagDataEnd + 60, 0)
    End Sub

    ''' <summary>
    ''' A tag reference: Halo 2 class then ID; Halo 1 class, path address, 0, ID.
    ''' </summary>
    Private Sub Reference(ByVal at As Integer, ByVal n As Integer)
        PutClass(at, Classes(n))
        If Halo2 Then
            Put(at + 4, ID(n))
        Else
            ' On Halo 1 the reference is 16 bytes, and +8 is left zero.
            Put(at + 4, PathOffset(n) + Magic) : Put(at + 12, ID(n))
        End If
    End Sub

    Private Sub Reflexive(ByVal at As Integer, ByVal count As Integer, ByVal target As Integer)
        ' A reflexive is its count followed by the address of its first element.
        Put(at, count) : Put(at + 4, target + Magic)
    End Sub

    Private Sub Put(ByVal at As Integer, ByVal value As Integer)
        w.Seek(at, SeekOrigin.Begin)
        w.Write(value)
    End Sub

    Private Sub PutText(ByVal at As Integer, ByVal value As String)
        w.Seek(at, SeekOrigin.Begin)
        ' No terminator is written; the following zero comes from the untouched stream.
        w.Write(Text.Encoding.ASCII.GetBytes(value))
    End Sub

    Private Sub PutClass(ByVal at As Integer, ByVal tagClass As String)
        w.Seek(at, SeekOrigin.Begin)
        ' The class code is written in reverse character order.
        For Each c As Char In StrReverse(tagClass)
            w.Write(CByte(AscW(c)))
        Next
    End Sub

    Public Sub Save(ByVal file As String)
        IO.File.WriteAllBytes(file, data.ToArray())
    End Sub
End Class
