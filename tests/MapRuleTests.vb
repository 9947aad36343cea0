''' <summary>
''' The rules the map jobs rest on: how IDs, pointers and classes are told apart in meta, and where
''' the reader finds a tag's meta.
''' </summary>
<TestFixture>
Public Class MapRuleTests
    Inherits FormTest

    <TestCase(8), TestCase(7)>
    Public Sub OnlyIDsOfTagsInTheMapArePresent(ByVal version As Integer)
        OpenMap(version)
        ' Tag 8 is past the seven tags, and 0 and -65535 match no tag.
        Assert.That(form.IsIDPresent(TestMap.ID(TestMap.Colors)), [Is].True)
        Assert.That(form.IsIDPresent(TestMap.ID(8)), [Is].False)
        Assert.That(form.IsIDPresent(0), [Is].False)
        Assert.That(form.IsIDPresent(-65535), [Is].False)
        ' Clearing the top bit of a real ID makes it unknown, so a match needs all 32 bits.
        Assert.That(form.IsIDPresent(TestMap.ID(3) And &H7FFFFFFF), [Is].False)
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub AnOffsetIsAnAddressInsideTheFile(ByVal version As Integer)
        OpenMap(version)
        Dim length As Integer = New FileInfo(MapFile).Length
        ' With file length L, addresses magic + 1 to magic + L inclusive count as offsets. The
        ' magic itself, magic + L + 1 and a tag ID do not.
        Assert.That(form.FindIfOffset(map.Magic + 1), [Is].True)
        Assert.That(form.FindIfOffset(map.Magic + length), [Is].True)
        Assert.That(form.FindIfOffset(map.Magic), [Is].False)
        Assert.That(form.FindIfOffset(map.Magic + length + 1), [Is].False)
        Assert.That(form.FindIfOffset(TestMap.ID(1)), [Is].False)
    End Sub

    <Test>
    Public Sub ConvertToStringReadsAClassFromItsStoredWord()
        ' The stored word's bytes are 6D 74 69 62 in file order, and reading them in reverse order
        ' gives the class name.
        Assert.That(form.ConvertToString(&H6269746D), [Is].EqualTo("bitm"))
    End Sub

    <Test>
    Public Sub Halo1MetaRunsToTheNextMetaAndTheLastToTheEndOfTheTagData()
        OpenMap(7)
        For n As Integer = 1 To 7
            ' On Halo 1, each meta runs up to the next tag's meta. The last one, colors, stops
            ' before the end of the file.
            Assert.That(form.HaloMap.tag(n).metaOffset, [Is].EqualTo(map.MetaOffset(n)), TestMap.Paths(n))
            Assert.That(form.HaloMap.tag(n).metaSize, [Is].EqualTo(map.MetaSize(n)), TestMap.Paths(n))
        Next
        Assert.That(map.MetaOffset(TestMap.Colors) + map.MetaSize(TestMap.Colors), [Is].LessThan(New FileInfo(MapFile).Length))
        ' For a weapon, tagClass2 and tagClass3 are "item" and "obje".
        Assert.That(form.HaloMap.tag(TestMap.Weapon).tagClass2 & form.HaloMap.tag(TestMap.Weapon).tagClass3, [Is].EqualTo("itemobje"))
    End Sub

    <TestCase(8), TestCase(7)>
    Public Sub TheBspTakesItsMetaFromTheScenarioAndSaveRewritesTheRecord(ByVal version As Integer)
        OpenMap(version)
        Assert.That(form.HaloMap.tag(TestMap.Bsp).metaOffset, [Is].EqualTo(map.MetaOffset(TestMap.Bsp)))
        Assert.That(form.HaloMap.tag(TestMap.Bsp).metaSize, [Is].EqualTo(32))
        SelectTag(TestMap.Bsp)
        Assert.That(form.curOpenMeta(0), [Is].EqualTo("9"))
        form.txtTagOffset.Text = "1234"
        form.Button5.PerformClick()
        ' The BSP record in the scenario meta is at +536 on Halo 2 or +1456 on Halo 1, and holds
        ' the BSP's meta offset followed by its size. Save writes the new offset and keeps the
        ' size, 32.
        Dim record As Integer = map.MetaOffset(TestMap.Scenario) + If(map.Halo2, 536, 1456)
        Assert.That(ReadInt(record), [Is].EqualTo(&H1234))
        Assert.That(ReadInt(record + 4), [Is].EqualTo(32))
        ' With two BSPs, records moved to the end of the file, the first one saves its own record.
        OpenMap(version)
        ' The records are appended at the old end of the file. Each is 68 bytes on Halo 2 or 32 on
        ' Halo 1.
        Dim size As Integer = If(map.Halo2, 68, 32), records As Integer = CInt(New FileInfo(MapFile).Length)
        Using w As New BinaryWriter(File.OpenWrite(MapFile))
            ' Writing "psbs" into the scope's index class field makes it a second BSP, stored
            ' reversed like every class word.
            w.Seek(form.HaloMap.tagStart + (TestMap.Scope - 1) * If(map.Halo2, 16, 32), SeekOrigin.Begin) : w.Write("psbs".ToCharArray())
            ' The scenario's BSP count becomes 2, and the records' address, their file offset plus
            ' the magic, follows it.
            w.Seek(map.MetaOffset(TestMap.Scenario) + If(map.Halo2, 528, 1444), SeekOrigin.Begin) : w.Write(2) : w.Write(records + map.Magic)
            For Each n As Integer In {TestMap.Scope, TestMap.Bsp}
                w.Seek(records + (n - TestMap.Scope) * size, SeekOrigin.Begin) : w.Write(map.MetaOffset(n)) : w.Write(map.MetaSize(n))
                ' Each record carries its tag's ID at +20 on Halo 2 or +28 on Halo 1.
                w.Seek(records + (n - TestMap.Scope) * size + If(map.Halo2, 20, 28), SeekOrigin.Begin) : w.Write(TestMap.ID(n))
            Next
        End Using
        form.reloaded = True
        form.OpenMap()
        SelectTag(TestMap.Scope)
        form.txtTagOffset.Text = "1234"
        form.Button5.PerformClick()
        Assert.That({ReadInt(records), ReadInt(records + size)}, [Is].EqualTo({&H1234, map.MetaOffset(TestMap.Bsp)}))
    End Sub

    <Test>
    Public Sub LoadMapStartsAfresh()
        OpenMap(8)
        OpenMap(7)
        ' Loading a Halo 1 map after a Halo 2 map resets the secondary magic to 0. The class list
        ' holds only this map's six classes.
        Assert.That(form.HaloMap.mapSecondaryMagic, [Is].EqualTo(0))
        Assert.That(form.HaloMap.ExistingTags, [Is].EqualTo({"matg", "scnr", "weap", "bitm", "sbsp", "colo"}))
        Assert.That(form.HaloMap.IsTag("weap"), [Is].True)
        ' "item" appears only as a weapon's tagClass2, so IsTag does not count it as a class.
        Assert.That(form.HaloMap.IsTag("item"), [Is].False)
    End Sub
End Class
