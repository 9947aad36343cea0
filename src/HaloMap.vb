Imports System.IO

Namespace HaloMap
    ''' <summary>
    ''' One entry of the tag index. metaOffset and filePathOffset are file offsets, not addresses.
    ''' </summary>
    Public Structure HaloTag
        Public filePath As String
        Public tagClass As String
        Public tagClass2 As String
        Public tagClass3 As String
        ''' <summary>
        ''' Compared with the sbsp tag ID in each scenario BSP record by LoadBsps, which then
        ''' replaces this tag's metaOffset and metaSize.
        ''' </summary>
        Public identifier As Integer
        Public metaOffset As Integer
        ''' <summary>
        ''' Stays 0 when no size can be found: a Halo 2 entry with a zero meta address, or a Halo 1
        ''' meta offset outside the file.
        ''' </summary>
        Public metaSize As Integer
        Public filePathOffset As Integer
    End Structure

    ''' <summary>
    ''' The open map: its header, its index and its tags, read by LoadMap from mapSelection. Halo 2
    ''' maps are version 8; Halo 1 maps are versions 5, 7 and 609. tag runs from 1 to tagCount.
    ''' </summary>
    Public Structure HaloMapStructure
        ''' <summary>
        ''' Must hold the map's path before LoadMap runs; it is opened for reading only, while other
        ''' processes may still write to it.
        ''' </summary>
        Public mapSelection As String
        Public mapLoaded As Boolean
        Public realMapName As String
        Public mapName As String
        Public buildString As String
        Public version As Integer
        Public decompressSize As Integer
        Public indexOffset As Integer
        Public tagStart As Integer
        Public tagCount As Integer
        Public mapType As Integer
        ''' <summary>
        ''' Subtracted from stored pointers to turn them into file offsets.
        ''' </summary>
        Public mapMagic As Integer
        Public mapSecondaryMagic As Integer
        Public encryptionSig As Integer
        Public mapLength As Integer
        ''' <summary>
        ''' Holds each tag class once, in the order it first appears; IsTag looks classes up here.
        ''' </summary>
        Public ExistingTags() As String
        ''' <summary>
        ''' Slot 0 is never filled by the loaders, so loops run from 1 to tagCount.
        ''' </summary>
        Public tag() As HaloTag

        Public Sub LoadMap()
            ' State is cleared first, so a rejected or failed load leaves mapLoaded False with an
            ' empty index.
            mapLoaded = False
            tagCount = 0
            ReDim tag(0)
            ExistingTags = New String() {}
            mapSecondaryMagic = 0
            encryptionSig = 0
            Using br As New BinaryReader(New FileStream(mapSelection, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                mapLength = br.BaseStream.Length
                ' The length test comes first, so the reads at 0 and 4 only happen on files of at
                ' least 2048 bytes.
                If mapLength < 2048 OrElse ReadClass(br, 0) <> "head" OrElse Array.IndexOf(New Integer() {8, 5, 7, 609}, ReadInt(br, 4)) < 0 Then
                    MsgBox(mapSelection & " is not a Halo map.", MsgBoxStyle.Exclamation, "Open Map")
                    Exit Sub
                End If
                version = ReadInt(br, 4)
                decompressSize = ReadInt(br, 8)
                indexOffset = ReadInt(br, &H10)
                realMapName = Path.GetFileNameWithoutExtension(mapSelection)
                If version = 8 Then
                    LoadHalo2(br)
                Else
                    LoadHalo1(br)
                End If
            End Using
            ' Runs after the stream is closed and uses only the tags already read.
            Dim classes As New List(Of String)
            For n As Integer = 1 To tagCount
                If Not classes.Contains(tag(n).tagClass) Then classes.Add(tag(n).tagClass)
            Next
            ExistingTags = classes.ToArray()
            mapLoaded = True
        End Sub

        Private Sub LoadHalo2(ByVal br As BinaryReader)
            Dim indexSize As Integer = ReadInt(br, &H14)
            buildString = ReadText(br, &H120, 32)
            mapType = ReadInt(br, &H140)
            mapName = ReadText(br, &H198, 32)
            Dim pathTable As Integer = ReadInt(br, &H2C4)
            Dim pathIndex As Integer = ReadInt(br, &H2CC)
            encryptionSig = ReadInt(br, &H2D0)
            ' The index header is 32 bytes, and its first value points just past it. For example,
            ' indexOffset 0x1000 with a stored 0x5020 gives 0x5020 - 0x1020 = 0x4000.
            mapSecondaryMagic = ReadInt(br, indexOffset) - (indexOffset + 32)
            tagStart = ReadInt(br, indexOffset + 8) - mapSecondaryMagic
            tagCount = ReadInt(br, indexOffset + &H18)
            ReDim tag(tagCount)
            ' The first tag's meta is taken to start right where the index ends, so its stored
            ' address minus that end is the magic.
            mapMagic = ReadInt(br, tagStart + 8) - (indexOffset + indexSize)
            For n As Integer = 1 To tagCount
                ' Each entry is 16 bytes: class, ID, meta address and meta size. So tag 3 starts
                ' at tagStart + 32.
                Dim entry As Integer = tagStart + (n - 1) * 16
                tag(n).tagClass = ReadClass(br, entry)
                tag(n).identifier = ReadInt(br, entry + 4)
                Dim metaAddress As Integer = ReadInt(br, entry + 8)
                If metaAddress <> 0 Then
                    tag(n).metaOffset = metaAddress - mapMagic
                    tag(n).metaSize = ReadInt(br, entry + 12)
                End If
                ' pathIndex holds one 4-byte offset per tag, relative to pathTable.
                tag(n).filePathOffset = pathTable + ReadInt(br, pathIndex + (n - 1) * 4)
                tag(n).filePath = ReadText(br, tag(n).filePathOffset, 256)
            Next
            ' In Halo 2 the scenario's BSP count is at 528 and its pointer at 532; records are 68
            ' bytes with the ID at 20.
            LoadBsps(br, 528, 68, 20)
        End Sub

        ''' <summary>
        ''' Halo 1 stores no meta sizes: a tag's meta runs to the next higher meta offset, the last
        ''' one to the end of the tag data.
        ''' </summary>
        Private Sub LoadHalo1(ByVal br As BinaryReader)
            ' This is worked out before indexOffset is moved below, so it is measured from the
            ' index header.
            Dim tagDataEnd As Integer = indexOffset + ReadInt(br, &H14)
            mapName = ReadText(br, &H20, 32)
            buildString = ReadText(br, &H40, 32)
            mapType = ReadInt(br, &H60)
            mapMagic = ReadInt(br, indexOffset) - (indexOffset + 40)
            tagCount = ReadInt(br, indexOffset + &HC)
            ' From here on, indexOffset points at the first tag entry instead of the 40-byte
            ' header.
            indexOffset += 40
            tagStart = indexOffset
            ReDim tag(tagCount)
            For n As Integer = 1 To tagCount
                ' Each entry is 32 bytes: three classes, the ID, the path pointer and the meta
                ' pointer.
                Dim entry As Integer = tagStart + (n - 1) * 32
                tag(n).tagClass = ReadClass(br, entry)
                tag(n).tagClass2 = ReadClass(br, entry + 4)
                tag(n).tagClass3 = ReadClass(br, entry + 8)
                tag(n).identifier = ReadInt(br, entry + 12)
                tag(n).filePathOffset = ReadInt(br, entry + 16) - mapMagic
                tag(n).filePath = ReadText(br, tag(n).filePathOffset, 256)
                tag(n).metaOffset = ReadInt(br, entry + 20) - mapMagic
            Next
            For n As Integer = 1 To tagCount
                ' A tag's size runs to the nearest higher meta offset, or to tagDataEnd if none is
                ' higher. For example, offsets 100, 300 and 200 with tagDataEnd 500 give sizes
                ' 100, 200 and 100.
                If tag(n).metaOffset >= 0 And tag(n).metaOffset < mapLength Then
                    Dim metaEnd As Integer = tagDataEnd
                    For m As Integer = 1 To tagCount
                        If tag(m).metaOffset > tag(n).metaOffset And tag(m).metaOffset < metaEnd Then metaEnd = tag(m).metaOffset
                    Next
                    tag(n).metaSize = metaEnd - tag(n).metaOffset
                End If
            Next
            ' In Halo 1 the BSP count is at 1444; records are 32 bytes with the ID at 28.
            LoadBsps(br, 1444, 32, 28)
        End Sub

        ''' <summary>
        ''' A structure BSP's meta lies where the scenario's BSP records say: each record holds the
        ''' file offset and the size, and the sbsp tag's ID at idAt.
        ''' </summary>
        Private Sub LoadBsps(ByVal br As BinaryReader, ByVal countAt As Integer, ByVal recordSize As Integer, ByVal idAt As Integer)
            ' Runs after the index is read, so it overwrites the offset and size already set for
            ' matching tags.
            For s As Integer = 1 To tagCount
                If tag(s).tagClass = "scnr" And tag(s).metaSize > 0 Then
                    ' The block pointer sits 4 bytes after the count and is a memory address, so
                    ' mapMagic is taken off.
                    Dim records As Integer = ReadInt(br, tag(s).metaOffset + countAt + 4) - mapMagic
                    For r As Integer = 0 To ReadInt(br, tag(s).metaOffset + countAt) - 1
                        Dim record As Integer = records + r * recordSize
                        For n As Integer = 1 To tagCount
                            ' The record's offset is stored as is, with no magic subtracted. Every
                            ' tag with this ID is updated, not only the first.
                            If tag(n).identifier = ReadInt(br, record + idAt) Then
                                tag(n).metaOffset = ReadInt(br, record)
                                tag(n).metaSize = ReadInt(br, record + 4)
                            End If
                        Next
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' An exact, case-sensitive match against the classes of the loaded map.
        ''' </summary>
        Public Function IsTag(ByVal text As String) As Boolean
            Return Array.IndexOf(ExistingTags, text) >= 0
        End Function

        ''' <summary>
        ''' Every read seeks to an absolute position first, so calls can come in any order. The
        ''' value is read little-endian.
        ''' </summary>
        Private Shared Function ReadInt(ByVal br As BinaryReader, ByVal offset As Integer) As Integer
            br.BaseStream.Position = offset
            Return br.ReadInt32()
        End Function

        ''' <summary>
        ''' A class is stored as four reversed bytes, each read as the character of the same code.
        ''' </summary>
        Private Shared Function ReadClass(ByVal br As BinaryReader, ByVal offset As Integer) As String
            br.BaseStream.Position = offset
            Dim b() As Byte = br.ReadBytes(4)
            Return ChrW(b(3)) & ChrW(b(2)) & ChrW(b(1)) & ChrW(b(0))
        End Function

        ''' <summary>
        ''' The text up to the first NUL, at most maxLength characters.
        ''' </summary>
        Private Shared Function ReadText(ByVal br As BinaryReader, ByVal offset As Integer, ByVal maxLength As Integer) As String
            br.BaseStream.Position = offset
            Dim b() As Byte = br.ReadBytes(maxLength)
            ' With no NUL, all bytes read are used; near the end of the file there can be fewer
            ' than maxLength.
            Dim length As Integer = Array.IndexOf(b, CByte(0))
            Return Text.Encoding.ASCII.GetString(b, 0, If(length < 0, b.Length, length))
        End Function
    End Structure
End Namespace
