Imports System.Xml

''' <summary>
''' The jobs of the open map, each on a Halo 2 (version 8) and a Halo 1 (version 7) map, run through
''' the form's controls and handlers.
''' </summary>
<TestFixture>
Public Class MapJobTests
    Inherits FormTest

    ''' <summary>
    ''' Tags are numbered from 1. A Halo 2 index entry is 16 bytes counted from tagStart, and a Halo
    ''' 1 entry is 32 bytes counted from indexOffset, so on Halo 2 tag 3 starts at tagStart + 32.
    ''' </summary>
    Private Function TagEntry(ByVal n As Integer) As Integer
        Return If(map.Halo2, form.HaloMap.tagStart + (n - 1) * 16, form.HaloMap.indexOffset + (n - 1) * 32)
    End Function

    ''' <summary>
    ''' The radio button chooses which kind of reference fills lstDependencies. The live item
    ''' collection is returned, so later swaps and null-outs show in it without calling this again.
    ''' </summary>
    Private Function ShowReferences(ByVal n As Integer, ByVal kind As RadioButton) As ListView.ListViewItemCollection
        SelectTag(n)
        form.TabControl1.SelectedTab = form.TabDependencies
        kind.PerformClick()
        Return form.lstDependencies.Items
    End Function

    ''' <summary>
    ''' Focusing the row first and then raising OnClick through reflection copies a mouse click on
    ''' that row, so the handlers that follow act on it.
    ''' </summary>
    Private Sub ClickReference(ByVal index As Integer)
        form.lstDependencies.FocusedItem = form.lstDependencies.Items(index)
        Click(form.lstDependencies)
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub OpenMapShowsMapInformationTagTreeAndClasses(ByVal version As Integer)
        OpenMap(version)
        Assert.That(form.Text, Does.EndWith(" - test (" & MapFile & ")"))
        Assert.That(form.lblInternalName.Text, [Is].EqualTo("testmap"))
        Assert.That(form.lblNumOfTags.Text, [Is].EqualTo("7"))
        ' The Halo 1 label reads 40 bytes past TestMap's IndexOffset, while Halo 2 shows it
        ' unchanged.
        Assert.That(form.lblIndexOffset.Text, [Is].EqualTo("0x" & Hex(map.IndexOffset + If(map.Halo2, 0, 40))))
        ' Masking with &HFFFFFFFFL keeps only the low 32 bits, so Hex of a negative magic prints
        ' eight digits instead of a sign-extended sixteen.
        Assert.That(form.lblPrimaryMagic.Text, [Is].EqualTo("0x" & Hex(If(map.Halo2, -2147000000L, map.Magic) And &HFFFFFFFFL)))
        Assert.That(form.lblBuildString.Text, [Is].EqualTo(If(map.Halo2, "02.09.27.09809", "01.00.00.0564")))
        ' Six class nodes sit under the root, and the weapon class is the last of them, the same
        ' place it holds in the sorted swap-class list.
        Dim weapons As TreeNode = form.treTagInfo.Nodes(0).Nodes(5)
        Assert.That(form.treTagInfo.Nodes(0).Nodes.Count, [Is].EqualTo(6))
        Assert.That(weapons.Text, [Is].EqualTo("[weap] Weapon"))
        Assert.That(weapons.Nodes(0).Text, [Is].EqualTo(TestMap.Paths(TestMap.Weapon)))
        Assert.That(form.cmbSwapTagClass.Items, [Is].EqualTo({"bitm", "colo", "matg", "sbsp", "scnr", "weap"}))
    End Sub

    <Test>
    Public Sub AFileThatIsNoMapLoadsNothing()
        OpenMap(8)
        ' Overwriting a loaded map with 4096 "x" bytes and then reloading it must fail cleanly,
        ' not keep the old tree.
        File.WriteAllText(MapFile, New String("x"c, 4096))
        form.reloaded = True
        form.OpenMap()
        ' The message box shown by the failed load is closed by the FormTest timer; DoEvents lets
        ' a pending tick record its caption before captions is checked.
        Application.DoEvents()
        Assert.That(captions, [Is].EqualTo({"Open Map"}))
        Assert.That(form.HaloMap.mapLoaded, [Is].False)
        Assert.That(form.treTagInfo.Nodes.Count, [Is].EqualTo(0))
        Assert.That(form.Text, Does.Not.Contain("test"))
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub CloseMapClearsEverything(ByVal version As Integer)
        OpenMap(version)
        SelectTag(TestMap.Weapon)
        ' The Save click adds a "Save Tag Changes" caption before the map closes, which is why
        ' Skip(1) passes over it below.
        form.Button5.PerformClick()
        form.ToolStripMenuItem1.PerformClick()
        Assert.That(form.Text, [Is].EqualTo("Project X - v0.3b0.2 - SampleAuthor"))
        Assert.That(form.treTagInfo.Nodes.Count + form.cmbTagClass.Items.Count + form.lstDependencies.Items.Count, [Is].EqualTo(0))
        Assert.That(form.lblInternalName.Text & form.txtFilePath.Text & form.rtbHex.Text, [Is].Empty)
        ' With no map open, each of these three commands must stop at a message box, one apiece,
        ' in this order.
        form.OpenMapToolStripMenuItem.PerformClick()
        form.FixSignatureToolStripMenuItem.PerformClick()
        form.Button7.PerformClick()
        Assert.That(captions.Skip(1), [Is].EqualTo({"Select a Halo map to open", "Select a Halo 2 map to open", "Extract Meta"}))
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub SelectingATagShowsItsInformationAndReadsItsMeta(ByVal version As Integer)
        OpenMap(version)
        SelectTag(TestMap.Weapon)
        Assert.That(form.lblTagNum.Text, [Is].EqualTo("3"))
        Assert.That(form.lblMetaSize.Text, [Is].EqualTo(map.MetaSize(TestMap.Weapon) & " Bytes"))
        Assert.That(form.txtIdentifier.Text, [Is].EqualTo("E1760002"))
        Assert.That(form.txtTagOffset.Text, [Is].EqualTo(Hex(map.MetaOffset(TestMap.Weapon))))
        Assert.That(form.cmbTagClass.Text, [Is].EqualTo("weap"))
        Assert.That(form.txtFilePath.Text, [Is].EqualTo(TestMap.Paths(TestMap.Weapon)))
        ' curOpenMeta holds the meta as decimal strings of 32-bit words. The weapon's first word
        ' is the class word of its bitmap dependency.
        Assert.That(form.curOpenMeta(0), [Is].EqualTo(CStr(&H6269746D)))
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub TheRadioButtonsListEachKindOfReference(ByVal version As Integer)
        OpenMap(version)
        Assert.That(ShowReferences(TestMap.Weapon, form.RadDependencies)(0).Text, [Is].EqualTo("bitm - " & TestMap.Paths(TestMap.Bitmap)))
        Assert.That(ShowReferences(TestMap.Weapon, form.RadLoneIDs)(0).Text, [Is].EqualTo("bitm - " & TestMap.Paths(TestMap.Scope)))
        ' The reflexive entry shows a file offset: the weapon's meta offset plus 32 on Halo 2 or
        ' 48 on Halo 1.
        Dim chunk As Integer = map.MetaOffset(TestMap.Weapon) + If(map.Halo2, 32, 48)
        Assert.That(ShowReferences(TestMap.Weapon, form.RadReflexives).Cast(Of ListViewItem).Select(Function(item) item.Text), [Is].EqualTo({"Reflexive1 - " & chunk}))
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub SwapRewritesTheReference(ByVal version As Integer)
        OpenMap(version)
        ShowReferences(TestMap.Weapon, form.RadDependencies)
        ClickReference(0)
        form.cmbSwapDependency.Text = TestMap.Paths(TestMap.Scope)
        form.butSwapDependency.PerformClick()
        ' The dependency ID lies 4 bytes into the meta on Halo 2 and 12 on Halo 1. The class word
        ' at offset 0 must stay as it was.
        Assert.That(ReadInt(map.MetaOffset(TestMap.Weapon) + If(map.Halo2, 4, 12)), [Is].EqualTo(TestMap.ID(TestMap.Scope)))
        Assert.That(ReadInt(map.MetaOffset(TestMap.Weapon)), [Is].EqualTo(&H6269746D))
        Assert.That(form.lstDependencies.Items(0).Text, [Is].EqualTo("bitm - " & TestMap.Paths(TestMap.Scope)))
        ' A path that no tag has is refused with a message, and nothing is written.
        Dim before() As Byte = File.ReadAllBytes(MapFile)
        ' No weap tag has the scope's path, so this swap is refused.
        form.cmbSwapTagClass.Text = "weap"
        form.butSwapDependency.PerformClick()
        Application.DoEvents()
        ' The first caption comes from the successful swap above, and the second from this
        ' refusal.
        Assert.That(captions, [Is].EqualTo({"Dependency/LonID Swapper", "Dependency/LonID Swapper"}))
        Assert.That(File.ReadAllBytes(MapFile), [Is].EqualTo(before))
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub GotoTagSelectsTheReferencedTag(ByVal version As Integer)
        OpenMap(version)
        ShowReferences(TestMap.Weapon, form.RadLoneIDs)
        ClickReference(0)
        form.GotoTagToolStripMenuItem.PerformClick()
        Assert.That(form.treTagInfo.SelectedNode.Tag, [Is].EqualTo(TestMap.Scope))
        Assert.That(form.txtFilePath.Text, [Is].EqualTo(TestMap.Paths(TestMap.Scope)))
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub NullOutSetsTheIDToMinusOne(ByVal version As Integer)
        OpenMap(version)
        ShowReferences(TestMap.Weapon, form.RadDependencies)
        ClickReference(0)
        form.NullOutToolStripMenuItem.PerformClick()
        Assert.That(ReadInt(map.MetaOffset(TestMap.Weapon) + If(map.Halo2, 4, 12)), [Is].EqualTo(-1))
        Assert.That(ReadInt(map.MetaOffset(TestMap.Weapon)), [Is].EqualTo(&H6269746D))
        Assert.That(form.lstDependencies.Items(0).Text, [Is].EqualTo("bitm - Null"))
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub HexViewSelectsTheSameBytesInBothViews(ByVal version As Integer)
        OpenMap(version)
        SelectTag(TestMap.Weapon)
        form.TabControl1.SelectedTab = form.TabPage3
        ' The hex view gives each byte three characters, two digits and a space, so byte k starts
        ' at 3k. The text view gives it two characters, so byte k starts at 2k.
        Assert.That(form.rtbHex.Text, Does.StartWith("6D 74 69 62 "))
        Assert.That(form.rtbUnicode.Text, Does.StartWith("m t i b "))
        ' From the separator after byte 1, then from the second digit of byte 3, to the end of byte 4.
        Drag(form.rtbHex, 5, 14)
        ' Hex character 5 snaps forward to byte 2 at character 6, and character 14 ends byte 4, so
        ' bytes 2 to 4 give hex 6 + 8 and text 4 + 5. Byte 2 is meta offset 0x2.
        Assert.That({form.rtbHex.SelectionStart, form.rtbHex.SelectionLength, form.rtbUnicode.SelectionStart, form.rtbUnicode.SelectionLength}, [Is].EqualTo({6, 8, 4, 5}))
        Assert.That(form.lblOffsetInMeta.Text, [Is].EqualTo("0x2"))
        Assert.That(form.lblOffsetInMap.Text, [Is].EqualTo("0x" & Hex(map.MetaOffset(TestMap.Weapon) + 2)))
        ' Character 10 is inside byte 3, so the start snaps back to character 9. That gives bytes
        ' 3 to 4: hex 9 + 5, text 6 + 3.
        Drag(form.rtbHex, 10, 14)
        Assert.That({form.rtbHex.SelectionStart, form.rtbHex.SelectionLength, form.rtbUnicode.SelectionStart, form.rtbUnicode.SelectionLength}, [Is].EqualTo({9, 5, 6, 3}))
        Assert.That(form.lblOffsetInMeta.Text, [Is].EqualTo("0x3"))
        ' From the space after character 1 to the end of character 3.
        Drag(form.rtbUnicode, 3, 7)
        ' Text character 3 snaps forward to byte 2 at 4, and 7 ends byte 3, giving hex 6 + 5.
        Assert.That({form.rtbUnicode.SelectionStart, form.rtbUnicode.SelectionLength, form.rtbHex.SelectionStart, form.rtbHex.SelectionLength}, [Is].EqualTo({4, 3, 6, 5}))
        Assert.That(form.lblOffsetInMeta.Text, [Is].EqualTo("0x2"))
        ' The color table is not a whole number of rows; its last byte ends both views.
        SelectTag(TestMap.Colors)
        ' Neither view ends with a trailing separator after the last byte.
        Assert.That(form.rtbHex.Text, Does.EndWith("00 80 3F"))
        Assert.That(form.rtbUnicode.Text, Does.EndWith(" ?"))
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub SaveRewritesTheIndexEntry(ByVal version As Integer)
        OpenMap(version)
        SelectTag(TestMap.Weapon)
        ' The offset box holds a bare hex file offset. It is stored in the index entry as an
        ' address, that is, the offset plus the map magic.
        form.txtTagOffset.Text = Hex(map.MetaOffset(TestMap.Bitmap))
        form.txtIdentifier.Text = "E1790007"
        form.cmbTagClass.Text = "bitm"
        form.txtFilePath.Text = "objects\weapons\rifle\gun"
        form.Button5.PerformClick()
        Dim entry As Integer = TagEntry(TestMap.Weapon)
        Assert.That(ReadInt(entry), [Is].EqualTo(&H6269746D))
        ' The meta pointer sits 8 bytes into a Halo 2 entry and 20 bytes into a Halo 1 entry. The
        ' ID sits at 4 and 12.
        Assert.That(ReadInt(entry + If(map.Halo2, 8, 20)), [Is].EqualTo(map.MetaOffset(TestMap.Bitmap) + map.Magic))
        Assert.That(ReadInt(entry + If(map.Halo2, 4, 12)), [Is].EqualTo(&HE1790007))
        ' The new path is shorter than the stored one, and the test expects it followed by two
        ' spaces and a NUL terminator in the file.
        Assert.That(File.ReadAllText(MapFile), Does.Contain("objects\weapons\rifle\gun  " & ChrW(0)))
        Assert.That(captions, [Is].EqualTo({"Save Tag Changes"}))
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub ExtractMetaWritesTheMetaAndItsReferences(ByVal version As Integer)
        OpenMap(version)
        SelectTag(TestMap.Weapon)
        Dim meta As String = Path.Combine(folder, "rifle.weap.meta")
        Using stream As New FileStream(MapFile, FileMode.Open)
            ' Non-recursive extraction writes the raw meta to the given path and a description
            ' next to it with ".xml" added.
            form.ExtractMeta(TestMap.Weapon, meta, "rifle.weap.meta", False, stream, False)
        End Using
        Assert.That(File.ReadAllBytes(meta), [Is].EqualTo(File.ReadAllBytes(MapFile).Skip(map.MetaOffset(TestMap.Weapon)).Take(map.MetaSize(TestMap.Weapon))))
        Dim xml As New XmlDocument
        xml.Load(meta & ".xml")
        ' Each location is the reference's byte offset inside the meta: the ID at 0x4 or 0xC, and
        ' the reflexive chunk at 0x20 or 0x30.
        Assert.That(xml.SelectSingleNode("/Data/Dependency/Location").InnerText, [Is].EqualTo(If(map.Halo2, "0x4", "0xC")))
        Assert.That(xml.SelectSingleNode("/Data/LoneID/Filename").InnerText, [Is].EqualTo(TestMap.Paths(TestMap.Scope)))
        Assert.That(xml.SelectSingleNode("/Data/Reflexive/Translation").InnerText, [Is].EqualTo(If(map.Halo2, "0x20", "0x30")))
        ' A pointer into the tag's own meta as its first word has no chunk count before it.
        Using w As New BinaryWriter(File.OpenWrite(MapFile))
            w.Seek(map.MetaOffset(TestMap.Bitmap), SeekOrigin.Begin)
            ' The offset plus the magic is the address of the bitmap's own meta + 8, written as
            ' the meta's first word.
            w.Write(map.MetaOffset(TestMap.Bitmap) + 8 + map.Magic)
        End Using
        Using stream As New FileStream(MapFile, FileMode.Open)
            form.ExtractMeta(TestMap.Bitmap, meta, "rifle.bitm.meta", False, stream, False)
        End Using
        xml.Load(meta & ".xml")
        ' Location "0x0" joined with ChunkCount "0" gives "0x00". The reflexive found at offset 0
        ' has no count word before it, so its count is zero.
        Assert.That(xml.SelectSingleNode("/Data/Reflexive/Location").InnerText & xml.SelectSingleNode("/Data/Reflexive/ChunkCount").InnerText, [Is].EqualTo("0x00"))
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub RecursiveExtractionFollowsEveryReference(ByVal version As Integer)
        OpenMap(version)
        SelectTag(TestMap.Weapon)
        ' The recursive run starts with prevExtractedTag holding a single Nothing element.
        form.prevExtractedTag = New String(0) {}
        Using stream As New FileStream(MapFile, FileMode.Open)
            form.ExtractMeta(TestMap.Weapon, folder, "rifle.weap.meta", True, stream, False)
        End Using
        Dim rifle As String = Path.Combine(folder, "objects", "weapons", "rifle")
        Assert.That(File.Exists(Path.Combine(rifle, "rifle.weap.meta")))
        ' Recursive extraction puts each referenced tag under the folder by its tag path. The
        ' scope bitmap's meta is 16 bytes long.
        Assert.That(File.ReadAllBytes(Path.Combine(rifle, "bitmaps", "scope.bitm.meta")).Length, [Is].EqualTo(16))
        Assert.That(File.Exists(Path.Combine(rifle, "bitmaps", "rifle.bitm.meta.xml")))
    End Sub

    <TestCase(8), TestCase(7), TestCase(7, &H1000028)>
    Public Sub InjectMetaFixesPointersAndIDsAndRefusesLargerMeta(ByVal version As Integer, Optional ByVal address As Integer = TestMap.Halo1Address)
        OpenMap(version, address)
        SelectTag(TestMap.Weapon)
        Dim original() As Byte = File.ReadAllBytes(MapFile)
        Dim meta As String = Path.Combine(folder, "rifle.weap.meta")
        Using stream As New FileStream(MapFile, FileMode.Open)
            form.ExtractMeta(TestMap.Weapon, meta, "rifle.weap.meta", False, stream, False)
        End Using
        Dim bytes() As Byte = File.ReadAllBytes(meta)
        ' These are the meta offsets of the pointer and ID words: 4, 12 and 20 on Halo 2, and 12,
        ' 28 and 36 on Halo 1. Zeroing them and injecting must still give back the original file,
        ' so injection rewrites those words.
        For Each pointerOrID As Integer In If(map.Halo2, {4, 12, 20}, {12, 28, 36})
            Array.Clear(bytes, pointerOrID, 4)
        Next
        File.WriteAllBytes(meta, bytes)
        Assert.That(form.InjectMeta(TestMap.Weapon, meta), [Is].True)
        Assert.That(File.ReadAllBytes(MapFile), [Is].EqualTo(original))
        ' New Byte(n) {} has n + 1 elements, so this meta is one byte larger than the slot.
        ' Injection returns False, shows "Inject Meta" and leaves the file unchanged.
        File.WriteAllBytes(meta, New Byte(map.MetaSize(TestMap.Weapon)) {})
        Assert.That(form.InjectMeta(TestMap.Weapon, meta), [Is].False)
        Application.DoEvents()
        Assert.That(captions, [Is].EqualTo({"Inject Meta"}))
        Assert.That(File.ReadAllBytes(MapFile), [Is].EqualTo(original))
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub FixSignatureWritesTheXorAt720(ByVal version As Integer)
        OpenMap(version)
        Dim bytes() As Byte = File.ReadAllBytes(MapFile)
        Dim signature As Integer = 0
        ' Every whole 4-byte word from offset 2048 to the end is XORed in. The last i is at most
        ' Length - 4, so no read runs past the file.
        For i As Integer = 2048 To bytes.Length - 4 Step 4
            signature = signature Xor BitConverter.ToInt32(bytes, i)
        Next
        ' When the XOR is zero, the check at 720 could not tell a write from no write, so Assume
        ' ends the case without failing.
        Assume.That(signature, [Is].Not.EqualTo(0))
        form.FixSignatureToolStripMenuItem.PerformClick()
        Assert.That(ReadInt(720), [Is].EqualTo(signature))
    End Sub
End Class
