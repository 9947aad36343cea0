''' <summary>
''' Tools > Create PPF and Apply PPF, through the PPF function the form declares.
''' </summary>
<TestFixture>
Public Class PpfTests
    <Test>
    Public Sub APatchMadeFromTwoMapsTurnsACopyOfTheOriginalIntoTheModdedMap()
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        ' The pattern i Mod 251 does not repeat on 256-byte boundaries. The modded map differs in
        ' a 300-byte run, in one byte, and in 10 extra zero bytes at its end.
        Dim original() As Byte = New Byte(4095) {}, modded() As Byte = New Byte(4105) {}
        For i As Integer = 0 To original.Length - 1
            original(i) = CByte(i Mod 251)
        Next
        original.CopyTo(modded, 0)
        For i As Integer = 1000 To 1299
            modded(i) = 255
        Next
        modded(2000) = 1
        Dim files() As String = {"original.map", "modded.map", "copy.map", "patch.ppf"}.Select(Function(name) Path.Combine(folder, name)).ToArray()
        File.WriteAllBytes(files(0), original)
        File.WriteAllBytes(files(1), modded)
        File.WriteAllBytes(files(2), original)
        ' Mode 1 builds the patch file from the original and modded maps, with description "Hi".
        Assert.That(MainForm.PPF(1, files(0), files(1), files(3), "Hi"), [Is].EqualTo(4))
        Assert.That(File.ReadAllBytes(files(3)).Take(7), [Is].EqualTo({80, 80, 70, 51, 48, 2, 72}))
        ' Mode 0 applies the patch to the copy. The copy must then equal the modded map, including
        ' its extra length.
        Assert.That(MainForm.PPF(0, files(2), "", files(3), ""), [Is].EqualTo(4))
        Assert.That(File.ReadAllBytes(files(2)), [Is].EqualTo(modded))
        ' A FILE_ID.DIZ block after the records is no record.
        Dim diz As String = "@BEGIN_FILE_ID.DIZ" & New String("d"c, 300) & "@END_FILE_ID.DIZ" & ChrW(44) & ChrW(1)
        ' The copy is reset and patched again with the longer patch, and must come out the same as
        ' before.
        File.WriteAllBytes(files(3), File.ReadAllBytes(files(3)).Concat(diz.Select(Function(c) CByte(AscW(c)))).ToArray())
        File.WriteAllBytes(files(2), original)
        Assert.That(MainForm.PPF(0, files(2), "", files(3), ""), [Is].EqualTo(4))
        Assert.That(File.ReadAllBytes(files(2)), [Is].EqualTo(modded))
        ' Applying a file that is not a patch returns -1.
        Assert.That(MainForm.PPF(0, files(2), "", files(0), ""), [Is].EqualTo(-1))
        Directory.Delete(folder, True)
    End Sub
End Class
