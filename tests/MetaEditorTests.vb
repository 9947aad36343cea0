''' <summary>
''' The Meta Editor tab: a plugin loaded for the selected tag as DisplayTagInfo loads it, then its
''' values edited through the controls it builds.
''' </summary>
<TestFixture>
Public Class MetaEditorTests
    Inherits FormTest

    ''' <summary>
    ''' The three form calls run in this order: load the plugin definition, read the selected tag's
    ''' values against it, then build the controls from both. A relative plugin path is resolved
    ''' against the test directory, while an absolute one, such as the file written in the temp
    ''' folder, passes through Path.Combine unchanged.
    ''' </summary>
    Private Sub LoadPlugin(ByVal n As Integer, ByVal plugin As String)
        SelectTag(n)
        form.LoadPlugin(Path.Combine(TestContext.CurrentContext.TestDirectory, plugin))
        form.ReadTagForPlugin()
        form.LoadPluginUI()
    End Sub

    ''' <summary>
    ''' The search covers every nested control of the panel. Single throws when a name matches no
    ''' control or more than one, so each lookup also checks that the plugin built that control
    ''' exactly once.
    ''' </summary>
    Private Function Find(ByVal name As String) As Control
        Return form.pnlMetaEditor.Controls.Find(name, True).Single()
    End Function

    ''' <summary>
    ''' Takes the four bytes of the integer ReadInt returns for the offset and reinterprets them as
    ''' a float, for fields the map stores as Single.
    ''' </summary>
    Private Function ReadSingle(ByVal offset As Integer) As Single
        Return BitConverter.ToSingle(BitConverter.GetBytes(ReadInt(offset)), 0)
    End Function

    ''' <summary>
    ''' Version 8 uses the Halo 2 colo plugin and version 7 the Halo 1 one. TestMap writes two color
    ''' chunks, so the combo box lists two items.
    ''' </summary>
    <TestCase(8), TestCase(7)>
    Public Sub AColorChunkIsShownAndEditedThroughTheShippedPlugin(ByVal version As Integer)
        OpenMap(version)
        LoadPlugin(TestMap.Colors, If(version = 8, "Plugins/Halo2/colo.xml", "Plugins/Halo1/colo.xml"))
        Dim chunks As ComboBox = Find("ColorsComboBox")
        Assert.That(chunks.Items.Count, [Is].EqualTo(2))
        Click(chunks)
        chunks.SelectedIndex = 1
        ' The name occupies a fixed 32-byte block padded with zero bytes, so the padding is
        ' trimmed before comparing.
        Assert.That(Find("NameTextBox").Text.TrimEnd(ChrW(0)), [Is].EqualTo("blue"))
        Assert.That(Find("BlueTextBox").Text, [Is].EqualTo("1"))
        Find("RedTextBox").Text = "0.25"
        ' The chunks follow the Main struct (8 bytes on Halo 2, 12 on Halo 1), and each chunk is
        ' 48 bytes, so the second chunk starts 48 bytes past the first.
        Dim blue As Integer = map.MetaOffset(TestMap.Colors) + map.ColorsMain + 48
        ' TestMap wrote the floats 1, 0, 0, 1 from +0x20, so red at +0x24 goes from 0 to 0.25
        ' while blue at +0x2C keeps its 1.
        Assert.That(ReadSingle(blue + &H24), [Is].EqualTo(0.25F))
        Assert.That(ReadSingle(blue + &H2C), [Is].EqualTo(1.0F))
        ' The first four bytes of the chunk, where its name was written, must be left unchanged by
        ' the red edit.
        Assert.That(ReadInt(blue), [Is].EqualTo(&H65756C62))
    End Sub

    <Test>
    Public Sub MainValuesAreShownAndWrittenBack()
        OpenMap(8)
        LoadPlugin(TestMap.Globals, "data/globals.xml")
        Dim globals As Integer = map.MetaOffset(TestMap.Globals)
        ' TestMap wrote float 1.5 at +0, int 7 at +4, short 3 at +8 and the text at +16.
        Assert.That({Find("ScaleTextBox").Text, Find("CountTextBox").Text, Find("LevelTextBox").Text, Find("TitleTextBox").Text}, [Is].EqualTo({"1.5", "7", "3", "globals"}))
        Assert.That(DirectCast(Find("LowRadioButton"), RadioButton).Checked, [Is].True)
        ' The int 5 at +12 has bits 0 and 2 set, so the first and third boxes are checked.
        Assert.That(form.pnlMetaEditor.Controls.Find("FlagsGroup", True)(0).Controls.Cast(Of CheckBox).Select(Function(box) box.Checked), [Is].EqualTo({True, False, True}))
        Find("TitleTextBox").Text = "glob"
        ' The title is a 32-byte block, so the shorter text is followed by 28 zero bytes that
        ' overwrite the rest of the old name.
        Assert.That(File.ReadAllBytes(MapFile).Skip(globals + 16).Take(32), [Is].EqualTo("glob".Select(Function(c) CByte(AscW(c))).Concat(New Byte(27) {})))
        Find("ScaleTextBox").Text = "2.5"
        Find("CountTextBox").Text = "-9"
        Find("LevelTextBox").Text = "4"
        DirectCast(Find("HighRadioButton"), RadioButton).Checked = True
        DirectCast(Find("SecondCheckBox"), CheckBox).Checked = True
        Assert.That(ReadSingle(globals), [Is].EqualTo(2.5F))
        ' The int at +8 holds both shorts: the low half is Level 4 and the high half is 2 after
        ' choosing High, giving &H20004. The int at +12 is 5 plus bit 1 from SecondCheckBox, which
        ' is 7.
        Assert.That({ReadInt(globals + 4), ReadInt(globals + 8), ReadInt(globals + 12)}, [Is].EqualTo({-9, &H20004, 7}))
    End Sub

    <Test>
    Public Sub AnIdOrBitmaskFieldWithNoOptionsGetsAnEmptyGroup()
        OpenMap(8)
        ' Neither field has option elements, so the groups are built but have nothing to hold.
        Dim plugin As String = Path.Combine(folder, "matg.xml")
        File.WriteAllText(plugin, "<plugin><struct><name>Main</name><size>48</size>" &
            "<field><type>id16</type><offset>0x0A</offset><name>Mode</name></field>" &
            "<field><type>bitmask32</type><offset>0x0C</offset><name>Flags</name></field></struct></plugin>")
        LoadPlugin(TestMap.Globals, plugin)
        Assert.That(Find("ModeGroup").Controls.Count + Find("FlagsGroup").Controls.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub AValueTheFieldCannotTakeShowsTheErrorMessage()
        OpenMap(8)
        LoadPlugin(TestMap.Globals, "data/globals.xml")
        Find("ScaleTextBox").Text = "abc"
        ' Lets the pending error message box appear so that its caption is recorded.
        Application.DoEvents()
        Assert.That(captions, [Is].EqualTo({"Plugin"}))
        ' After a rejected value, a valid one is still written back.
        Find("ScaleTextBox").Text = "4"
        Assert.That(ReadSingle(map.MetaOffset(TestMap.Globals)), [Is].EqualTo(4.0F))
    End Sub
End Class
