Imports System.IO
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Dependency/LonID Swapper"
    ''' <summary>
    ''' Writes record num, counted from 0, of the block named type back into the map, using the
    ''' field layout of the plugin entry with the same name.
    ''' </summary>
    Public Function WriteReflexive(ByVal type As String, ByVal num As Integer)
        Dim bw As BinaryWriter
        ' Open the file for writing
        Dim fs As FileStream = New FileStream(HaloMap.mapSelection, FileMode.Open)
        bw = New BinaryWriter(fs)
        Try

            Dim startOffset
            Dim reflexID
            ' If more than one value has this name, the last one wins; the same holds for the class
            ' lookup below.
            For i = 0 To plugin_struct(0).values.Length - 1
                If plugin_struct(0).values(i).name = type Then
                    startOffset = plugin_struct(0).values(i).data
                End If
            Next

            For i = 0 To plugin_struct.Length - 1
                If plugin_struct(i).name = type Then
                    reflexID = i
                End If
            Next

            ' The stored value is a memory pointer; taking off mapMagic gives the file offset.
            startOffset = startOffset - HaloMap.mapMagic

            ' Records sit back to back, so with a 0x20-byte record, num = 3 starts 96 bytes past the
            ' block start and num = 0 is the block start itself.
            startOffset = startOffset + (num * plugin_struct(reflexID).size)

            Dim j As Integer

            For i = 0 To plugin_struct(reflexID).values.Length - 1
                bw.BaseStream.Seek(startOffset + plugin_struct(reflexID).values(i).offset, SeekOrigin.Begin)

                Select Case plugin_struct(reflexID).values(i).type
                    Case "float"
                        Dim data_Float As Single = plugin_struct(reflexID).values(i).data
                        bw.Write(data_Float)

                    Case "string32"
                        Dim data_byte As Byte = 0

                        ' Positions past the end of the value are written as zero bytes, filling out
                        ' the fixed 32-position field.
                        For j = 0 To 31
                            If j >= plugin_struct(reflexID).values(i).data.Length OrElse plugin_struct(reflexID).values(i).data.Chars(j) Is Nothing Then
                                bw.Write(data_byte)
                            Else
                                bw.Write(plugin_struct(reflexID).values(i).data.Chars(j))
                            End If
                        Next

                    Case "string256"
                        Dim data_byte As Byte = 0

                        For j = 0 To 255
                            If j >= plugin_struct(reflexID).values(i).data.Length OrElse plugin_struct(reflexID).values(i).data.Chars(j) Is Nothing Then
                                bw.Write(data_byte)
                            Else
                                bw.Write(plugin_struct(reflexID).values(i).data.Chars(j))
                            End If
                        Next

                    Case "unicode64"
                        WriteUnicodeString(bw, plugin_struct(reflexID).values(i).data, 32)

                    Case "unicode256"
                        WriteUnicodeString(bw, plugin_struct(reflexID).values(i).data, 128)

                    Case "id32", "integer"
                        Dim data_int As Integer = plugin_struct(reflexID).values(i).data
                        bw.Write(data_int)

                    Case "short", "id16"
                        Dim data_short As Short = plugin_struct(reflexID).values(i).data
                        bw.Write(data_short)

                    Case "bitmask32"
                        Dim bitmasktoint As Integer = plugin_struct(reflexID).values(i).data.ToInt
                        bw.Write(bitmasktoint)

                End Select
            Next

        Finally
            bw.Close()
            bw = Nothing
            fs.Close()
            fs = Nothing
        End Try
    End Function

    Public Function WriteTag()

        Dim bw As BinaryWriter
        ' Open the file for writing
        Dim fs As FileStream = New FileStream(HaloMap.mapSelection, FileMode.Open)
        bw = New BinaryWriter(fs)
        Try

            For i = 0 To plugin_struct(0).values.Length - 1
                ' Offsets in plugin_struct(0) are relative to the start of the selected tag's meta.
                bw.BaseStream.Seek(HaloMap.tag(curPosition).metaOffset + plugin_struct(0).values(i).offset, SeekOrigin.Begin)

                Select Case plugin_struct(0).values(i).type
                    Case "float"
                        ' An empty text box comes back as "", which cannot be converted to a number,
                        ' so it is written as 0.
                        If TypeOf plugin_struct(0).values(i).data Is String = True Then
                            If plugin_struct(0).values(i).data = "" Then
                                plugin_struct(0).values(i).data = 0
                            End If
                        End If
                        Dim data_Float As Single = plugin_struct(0).values(i).data
                        bw.Write(data_Float)

                    Case "string32", "string256"
                        Dim data_string As String = plugin_struct(0).values(i).data
                        Dim fieldLength As Integer = If(plugin_struct(0).values(i).type = "string32", 32, 256)
                        bw.Write((data_string & New String(vbNullChar, fieldLength)).ToCharArray(0, fieldLength))

                    Case "unicode64"
                        WriteUnicodeString(bw, plugin_struct(0).values(i).data, 32)

                    Case "unicode256"
                        WriteUnicodeString(bw, plugin_struct(0).values(i).data, 128)

                    Case "id32", "integer"
                        If TypeOf plugin_struct(0).values(i).data Is String = True Then
                            If plugin_struct(0).values(i).data = "" Then
                                plugin_struct(0).values(i).data = 0
                            End If
                        End If
                        Dim data_int As Integer = plugin_struct(0).values(i).data
                        bw.Write(data_int)

                    Case "short", "id16"
                        If TypeOf plugin_struct(0).values(i).data Is String = True Then
                            If plugin_struct(0).values(i).data = "" Then
                                plugin_struct(0).values(i).data = 0
                            End If
                        End If
                        Dim data_short As Short = plugin_struct(0).values(i).data
                        bw.Write(data_short)

                    Case "reflexive"
                        If TypeOf plugin_struct(0).values(i).data Is String = True Then
                            If plugin_struct(0).values(i).data = "" Then
                                plugin_struct(0).values(i).data = 0
                            End If
                        End If
                        ' The block header is two 4-byte integers: the count at the value's offset,
                        ' then the pointer right after it.
                        Dim count As Integer = plugin_struct(0).values(i).count
                        Dim points As Integer = plugin_struct(0).values(i).data
                        bw.Write(count)
                        bw.Write(points)

                    Case "bitmask32"
                        Dim bitmasktoint As Integer = plugin_struct(0).values(i).data.ToInt
                        bw.Write(bitmasktoint)

                End Select
            Next

        Finally
            bw.Close()
            bw = Nothing
            fs.Close()
            fs = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes exactly size UTF-16 code units, 2 bytes each: size 32 gives 64 bytes, so "ab" takes 4
    ''' bytes followed by 60 zero bytes. Longer strings are cut off at size characters.
    ''' </summary>
    Public Sub WriteUnicodeString(ByRef bw As BinaryWriter, ByVal str As String, ByVal size As Long)
        Dim lcv As Long
        Dim c_char As Short
        Dim b As Byte = 0
        For lcv = 0 To size - 1
            If lcv >= str.Length Then
                bw.Write(b)
                bw.Write(b)
            Else
                c_char = AscW(str.Chars(lcv))
                bw.Write(c_char)
            End If
        Next
    End Sub

    Public Function DisplayHex()
        Dim col As Integer = 1, row As Integer = 1
        Try
            'Reset the values
            col = 1
            row = 1

            'Fill the textboxes with the bytes
            Dim strMs As New System.Text.StringBuilder
            Dim strMs2 As New System.Text.StringBuilder

            'Brute-force method to get bytes to be inserted into the hex field
            For i = 0 To curBytes.Length - 1
                ' Yields to the UI once per byte so large blocks don't freeze the window.
                Application.DoEvents()

                ' col runs 1 to 16, so each row holds 16 bytes and a line feed follows every 16th
                ' byte.
                If col = 16 Then
                    row = row + 1
                    col = 0
                    strMs.Append(DisplayByte(curBytes(i)) & vbLf)
                    strMs2.Append(DisplayUnicode(curBytes(i)) & vbLf)
                ElseIf i = curBytes.Length - 1 Then
                    strMs.Append(DisplayByte(curBytes(i)))
                    strMs2.Append(DisplayUnicode(curBytes(i)))
                Else
                    strMs.Append(DisplayByte(curBytes(i)) & " ")
                    strMs2.Append(DisplayUnicode(curBytes(i)) & " ")
                End If
                col = col + 1
            Next
            'Do not let anyone type out-of-bounds in the textboxes
            rtbHex.MaxLength = (curBytes.Length - 1) * 3
            rtbUnicode.MaxLength = (curBytes.Length - 1) * 2

            'Change the height of the textboxes according to the amount of rows
            rtbHex.Height = row * 15
            rtbUnicode.Height = row * 15

            'Put the bytes in the textboxes
            rtbHex.Text = strMs.ToString
            rtbUnicode.Text = strMs2.ToString

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Bytes that fail IsNormalChar show as "."; others go through Chr, which uses the system ANSI
    ''' code page.
    ''' </summary>
    Public Function DisplayUnicode(ByVal curB As Byte) As String
        If Not IsNormalChar(curB) Then
            Return "."
        Else
            Return Chr(curB)
        End If
    End Function

    ''' <summary>
    ''' The byte comes in as text and Hex turns it back into a number; single digits get a leading
    ''' zero, so 10 becomes "0A".
    ''' </summary>
    Public Function DisplayByte(ByVal curB As String) As String
        curB = Hex(curB)
        If Len(curB) = 1 Then
            Return "0" & curB
        Else
            Return curB
        End If
    End Function

    ''' <summary>
    ''' Codes 0-26, 28, 30-32, 127, 129, 143, 144, 157 and 160 count as not printable, so a space
    ''' also shows as ".".
    ''' </summary>
    Public Function IsNormalChar(ByVal curB As Byte) As Boolean
        Dim okChar As Boolean = True
        Select Case Chr(curB)
            Case Chr(0)
                okChar = False
            Case Chr(1)
                okChar = False
            Case Chr(2)
                okChar = False
            Case Chr(3)
                okChar = False
            Case Chr(4)
                okChar = False
            Case Chr(5)
                okChar = False
            Case Chr(6)
                okChar = False
            Case Chr(7)
                okChar = False
            Case Chr(8)
                okChar = False
            Case Chr(9)
                okChar = False
            Case Chr(10)
                okChar = False
            Case Chr(11)
                okChar = False
            Case Chr(12)
                okChar = False
            Case Chr(13)
                okChar = False
            Case Chr(14)
                okChar = False
            Case Chr(15)
                okChar = False
            Case Chr(16)
                okChar = False
            Case Chr(17)
                okChar = False
            Case Chr(18)
                okChar = False
            Case Chr(19)
                okChar = False
            Case Chr(20)
                okChar = False
            Case Chr(21)
                okChar = False
            Case Chr(22)
                okChar = False
            Case Chr(23)
                okChar = False
            Case Chr(24)
                okChar = False
            Case Chr(25)
                okChar = False
            Case Chr(26)
                okChar = False
            Case Chr(28)
                okChar = False
            Case Chr(30)
                okChar = False
            Case Chr(31)
                okChar = False
            Case Chr(32)
                okChar = False
            Case Chr(127)
                okChar = False
            Case Chr(129)
                okChar = False
            Case Chr(143)
                okChar = False
            Case Chr(144)
                okChar = False
            Case Chr(157)
                okChar = False
            Case Chr(160)
                okChar = False
        End Select
        Return okChar
    End Function
    Private Sub SetUserDidIt(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.userDidIt = True ' If this click fires, then flag the userDidIt Value
    End Sub
    Public Function DependencyClick()
        cmbSwapDependency.Items.Clear() 'Clear items in the cmbSwapDependency Combo Box
        ' Item text has the form "class - path"; the part before " - " is the class and the part
        ' after is the path.
        Dim ClickedTag = Split(lstDependencies.FocusedItem.Text, " - ")(0)  'Save the tagClass as ClickedTag
        cmbSwapTagClass.Text = ClickedTag
        For i As Integer = 1 To HaloMap.tagCount  'For each tagCount...
            If ClickedTag = HaloMap.tag(i).tagClass Then ' if the current Tag's class is what we had split before...   
                cmbSwapDependency.Items.Add(HaloMap.tag(i).filePath)    'Then we know what Tag to swap. Add its path to the combobox!
            End If
        Next i
        ' Setting Sorted sorts the paths already added, and clearing it again keeps "Null" at the
        ' end instead of sorting it in.
        cmbSwapDependency.Sorted = True 'Sort the items that were just added so i know what order to place the next statement.
        cmbSwapDependency.Sorted = False 'Stop sorting to restore old value
        ' Only dependencies can be nulled; lone IDs get no "Null" choice.
        If RadDependencies.Checked = True Then cmbSwapDependency.Items.Add("Null") 'If and only if not a LonID, Add Null to the end to allow user to "null out" the dependency.

        Dim ClickedDependency = Split(lstDependencies.FocusedItem.Text, " - ")(1)   'Save what item we clicked as ClickedDependency
        cmbSwapDependency.Text = ClickedDependency 'Set the Swap Dependecy Combo Box to display the ClickedDependency
        clickedDepend = True 'Set this to true so we know the user clicked a Dependency, used when saving later.
        ' POS keeps the value from an earlier click when the clicked item is "Null".
        If ClickedDependency = "Null" Then Exit Function 'If the item we clicked is "Null", then we don't want to locate anything!
        If RadDependencies.Checked = True Or RadLoneIDs.Checked = True Then 'If the list is populated with Dependencies or Lone ID's then:
            ' Tag indexes run from 1 to tagCount. If a class and path pair appears twice, the last
            ' match is kept.
            For i As Integer = 1 To HaloMap.tagCount 'for each tag in the map...
                If HaloMap.tag(i).filePath = ClickedDependency And HaloMap.tag(i).tagClass = ClickedTag Then 'Check if the Current Tag's Filename and tagClass match ClickedDependency and ClickedTag
                    POS = i 'If true, then we know which Tag name to use to locate the position on the map's tags later.
                End If
            Next i
        End If
    End Function

    Public Function SaveDependencyChanges()
        ' A class and path that no tag has are refused before anything is written.
        Dim newTag As Integer = LocateByClassAndPath(cmbSwapTagClass.Text, cmbSwapDependency.Text)
        If cmbSwapDependency.Text <> "Null" AndAlso newTag = -1 Then
            MsgBox("No " & cmbSwapTagClass.Text & " tag has the path " & cmbSwapDependency.Text, MsgBoxStyle.Information, "Dependency/LonID Swapper")
            Exit Function
        End If
        Dim BinWrite As New FileStream(HaloMap.mapSelection, FileMode.Open) 'Open a binary writing function for the opened map.
        Dim FileChanges As BinaryWriter 'Create IO read/writer
        FileChanges = New BinaryWriter(BinWrite) 'Call for the writing
        Try
            If RadDependencies.Checked = True Then 'If the items in this list are dependencies...
                ' Version 8 maps keep the tag class at the saved offset, with the identifier right
                ' after its characters; other versions keep the class 8 bytes before the saved offset
                ' and the identifier 4 bytes after it.
                If HaloMap.version = 8 Then
                    FileChanges.BaseStream.Position() = Val(lstDependencies.FocusedItem.Tag) 'Goto the saved position of the Dependency.
                Else
                    FileChanges.BaseStream.Position() = Val(lstDependencies.FocusedItem.Tag) - 8
                End If

                'Write the TagClass (backwards)
                Dim backTagClass = StrReverse(cmbSwapTagClass.Text)
                For i = 1 To Len(cmbSwapTagClass.Text)
                    FileChanges.Write(Chr(Asc(Mid(backTagClass, i, 1))))
                Next i
            End If

            'In this next line, we go to the amount of characters in the tagClass, since we already changed that part.
            'We locate the dependency now, and swap it.
            If Not HaloMap.version = 8 Then
                FileChanges.BaseStream.Position() = Val(lstDependencies.FocusedItem.Tag) + 4
            End If

            ' Lone IDs have no class to rewrite; only the identifier at saved offset + 4 changes, on
            ' every version.
            If RadLoneIDs.Checked = True Then
                FileChanges.BaseStream.Position() = Val(lstDependencies.FocusedItem.Tag) + 4
            End If

            If Not cmbSwapDependency.Text = "Null" Then
                FileChanges.Write(HaloMap.tag(newTag).identifier) 'Write the identifier in the place of the selected choice in the combobox
                lstDependencies.FocusedItem.Text = (cmbSwapTagClass.Text + " - " + cmbSwapDependency.Text) 'Change the actual name of the item which was changed
            Else
                ' Write(-1) is a 4-byte Integer, so the null takes the same space as an identifier.
                FileChanges.Write(-1) 'Use -1 to null out a Dependency (Causes Halo to find, and use default item, thus, Null is saved)
                lstDependencies.FocusedItem.Text = cmbSwapTagClass.Text + " - Null" 'Change it to null if they select it.
            End If
            MsgBox("Changes Saved", MsgBoxStyle.Information, "Dependency/LonID Swapper") 'Inform save
            changesMade = True
        Finally
            FileChanges.Close()
            FileChanges = Nothing
            BinWrite.Close()
            BinWrite = Nothing
        End Try

    End Function

    Public Function LocateByClassAndPath(ByVal strDependencyTagClass As String, ByVal strDependencyFilename As String) As Integer
        ' Returns the first matching index, counting from 1, or -1 when no tag has both this class
        ' and this path.
        For i As Integer = 1 To HaloMap.tagCount
            If HaloMap.tag(i).tagClass = strDependencyTagClass And HaloMap.tag(i).filePath = strDependencyFilename Then Return i
        Next i
        Return -1
    End Function

    Public Function Unsigned(ByVal i As Integer) As Long
        Dim Dep As Long
        Dep = Val("&H" & Hex(i)) 'Read it as an unsigned Hex
        ' A negative result gets 2^32 added, so -1 becomes 4294967295; values of 0 or more pass
        ' through unchanged.
        If Dep < 0 Then Dep = Dep + 4294967296#  ' Halo Indicies are values of 32-bit binary. This allows you to convert to unsigned hex.
        Return Dep
    End Function
#End Region

#Region "Event Handlers"

    Private Sub OpenMapToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenMapToolStripMenuItem.Click
        OpenMap()
    End Sub

    ''' <summary>
    ''' Clears the hex selection so only one box shows a selection at a time.
    ''' </summary>
    Private Sub rtbUnicode_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbUnicode.MouseDown
        Me.rtbHex.SelectionStart = 0
        Me.rtbHex.SelectionLength = 0
    End Sub

    Private Sub rtbUnicode_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbUnicode.MouseUp
        UnicodeMouseUp()
    End Sub

    Private Sub rtbUnicode_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtbUnicode.KeyUp
        UnicodeMouseUp()
    End Sub

    Private Sub treTagInfo_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treTagInfo.AfterSelect
        ' Tag indexes start at 1, so a node Tag of 0 or less does not point at a tag.
        If Val(e.Node.Tag) < 1 Then Exit Sub ' Only tags have values
        curPosition = Val(e.Node.Tag)
        DisplayTagInfo()
    End Sub

    Private Sub ExtractMeta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        StartExtractMeta()
    End Sub

    Private Sub InjectMeta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        StartInjectMeta()
    End Sub

    Private Sub SaveChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        SaveMetaChanges()
    End Sub

    Private Sub lstDependencies_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDependencies.Click
        ' The swap button stays off until an item is clicked, since saving reads the focused item.
        butSwapDependency.Enabled = True
        DependencyClick()
    End Sub

    Private Sub butSwapDependency_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSwapDependency.Click
        SaveDependencyChanges()
    End Sub

    Private Sub CloseMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        CloseMap()
    End Sub

    Private Sub GotoTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GotoTagToolStripMenuItem.Click
        GotoTag()
    End Sub

    Private Sub NullOutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NullOutToolStripMenuItem.Click
        NullTag()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        End
    End Sub

    ''' <summary>
    ''' One handler serves all three radio buttons, so the list is rebuilt for whichever kind is
    ''' chosen.
    ''' </summary>
    Private Sub RadDependencies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadLoneIDs.Click, RadReflexives.Click, RadDependencies.Click
        PopulateDependencyList()
    End Sub

    Private Sub FixSignatureToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FixSignatureToolStripMenuItem.Click
        FixSig()
    End Sub

    Private Sub ApplyPPF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyPPFToolStripMenuItem.Click
        ApplyPPF()
    End Sub

    Private Sub CreatePPF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreatePPFToolStripMenuItem.Click
        CreatePPF()
    End Sub

    Public Sub rtbHex_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtbHex.KeyUp
        HexMouseUp()
    End Sub

    Private Sub rtbHex_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbHex.MouseDown
        Me.rtbUnicode.SelectionStart = 0 ' Disallow multiple selections
        Me.rtbUnicode.SelectionLength = 0 ' Disallow multiple selections
    End Sub

    Private Sub rtbHex_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbHex.MouseUp
        HexMouseUp()
    End Sub

#End Region

End Class
