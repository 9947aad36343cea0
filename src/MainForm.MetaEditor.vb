' Reads the selected tag's meta from the map file and lets the user inspect and edit it. ReadMeta
' loads the meta of tag curPosition into curOpenMeta as 32-bit words and into curBytes as raw
' bytes. PopulateDependencyList then scans those words with FindIfOffset, IsIDPresent, LocateID
' and ConvertToString to list reflexive pointers, tag references and lone IDs. Plugin-built
' controls on pnlMetaEditor send their edits through SomethingEdited, which updates the in-memory
' plugin_struct values with SetValue or SetOption, reloads reflexive chunks with ReadReflexive,
' and passes the result to WriteTag or WriteReflexive. ReadMeta must run first, because the list
' is built only from curOpenMeta.
Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.Rectangle
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "HaloMap Related"
#End Region

#Region "Meta Editor related"  'used in performing meta changes
#End Region
    ''' <summary>
    ''' Rebuilds lstDependencies from the words in curOpenMeta. The Rad option buttons choose which
    ''' kind of entry is listed. Each item's Tag is the file offset of the word just before the
    ''' matched word, metaOffset + (i - 1) * 4. For example, a match at word 5 of meta at 0x2000
    ''' stores 0x2010.
    ''' </summary>
    Public Function PopulateDependencyList()
        lstDependencies.Items.Clear()
        ' Tag indexes start at 1 here, so a curPosition of 0 or less lists nothing.
        If curPosition >= 1 Then
            For i As Integer = 0 To curOpenMeta.Length - 1
                ' Keeps the form responsive while a large meta is scanned word by word.
                Application.DoEvents()
                Dim reflexiveCount As Integer
                ' The two branches differ only in where the tag class is read: for version 8 it
                ' comes from the word right before the ID, and otherwise from the word three
                ' places before it.
                If (HaloMap.version = 8) Then
                    ' Zero, -1 and one fixed constant are skipped before any pointer or ID test.
                    If curOpenMeta(i) <> 0 And curOpenMeta(i) <> -1 And curOpenMeta(i) <> -892679478 Then
                        ' Subtracting mapMagic turns a memory pointer into a file offset, which
                        ' can then be compared with metaOffset.
                        Dim tmpOffLoc As Long = curOpenMeta(i) - HaloMap.mapMagic
                        If FindIfOffset(curOpenMeta(i)) = True Then
                            ' A pointer counts as a reflexive only if it lands inside the open
                            ' tag's own meta, with both ends included.
                            If tmpOffLoc >= HaloMap.tag(curPosition).metaOffset And tmpOffLoc <= HaloMap.tag(curPosition).metaOffset + HaloMap.tag(curPosition).metaSize Then
                                If RadReflexives.Checked = True Then
                                    ' reflexiveCount numbers the reflexives from 1 in the order
                                    ' they are found in the meta.
                                    reflexiveCount += 1
                                    Dim LVitem As New ListViewItem
                                    LVitem.Text = "Reflexive" & reflexiveCount & " - " & tmpOffLoc
                                    LVitem.Tag = HaloMap.tag(curPosition).metaOffset + (i - 1) * 4
                                    lstDependencies.Items.Add(LVitem)
                                End If
                            End If
                        Else
                            If IsIDPresent(curOpenMeta(i)) = True Then
                                Dim tmpTag As String
                                ' At word 0 there is no earlier word, so the tag class test gets a
                                ' placeholder instead.
                                If i > 0 Then
                                    tmpTag = ConvertToString(curOpenMeta(i - 1))
                                Else
                                    tmpTag = 0
                                End If

                                ' An ID whose preceding word reads as a known tag class is a
                                ' dependency. Any other present ID is listed as a lone ID when
                                ' that option is chosen.
                                If HaloMap.IsTag(tmpTag) = True Then
                                    If RadDependencies.Checked = True Then
                                        Dim lvItem As New ListViewItem
                                        ' LocateID cannot return -1 here, because IsIDPresent has
                                        ' already found the same identifier.
                                        lvItem.Text = HaloMap.tag(LocateID(curOpenMeta(i))).tagClass & " - " & HaloMap.tag(LocateID(curOpenMeta(i))).filePath
                                        lvItem.Tag = HaloMap.tag(curPosition).metaOffset + (i - 1) * 4
                                        lstDependencies.Items.Add(lvItem)
                                    End If
                                ElseIf RadLoneIDs.Checked = True Then
                                    Dim lvItem As New ListViewItem
                                    lvItem.Text = HaloMap.tag(LocateID(curOpenMeta(i))).tagClass & " - " & HaloMap.tag(LocateID(curOpenMeta(i))).filePath
                                    lvItem.Tag = HaloMap.tag(curPosition).metaOffset + (i - 1) * 4
                                    lstDependencies.Items.Add(lvItem)
                                End If
                            End If
                        End If
                    End If
                Else
                    If curOpenMeta(i) <> 0 And curOpenMeta(i) <> -1 And curOpenMeta(i) <> -892679478 Then
                        Dim tmpOffLoc As Long = curOpenMeta(i) - HaloMap.mapMagic
                        If FindIfOffset(curOpenMeta(i)) = True Then
                            If tmpOffLoc >= HaloMap.tag(curPosition).metaOffset And tmpOffLoc <= HaloMap.tag(curPosition).metaOffset + HaloMap.tag(curPosition).metaSize Then
                                If RadReflexives.Checked = True Then
                                    reflexiveCount += 1
                                    Dim LVitem As New ListViewItem
                                    LVitem.Text = "Reflexive" & reflexiveCount & " - " & tmpOffLoc
                                    LVitem.Tag = HaloMap.tag(curPosition).metaOffset + (i - 1) * 4
                                    lstDependencies.Items.Add(LVitem)
                                End If
                            End If
                        Else
                            If IsIDPresent(curOpenMeta(i)) = True Then
                                Dim tmpTag As String
                                ' The word three places back is stored in a String, and
                                ' ConvertToString turns it back into an Integer to read its four
                                ' characters.
                                tmpTag = If(i >= 3, curOpenMeta(i - 3), "0")
                                If HaloMap.IsTag(ConvertToString(tmpTag)) = True Then
                                    If RadDependencies.Checked = True Then
                                        Dim lvItem As New ListViewItem
                                        lvItem.Text = HaloMap.tag(LocateID(curOpenMeta(i))).tagClass & " - " & HaloMap.tag(LocateID(curOpenMeta(i))).filePath
                                        lvItem.Tag = HaloMap.tag(curPosition).metaOffset + (i - 1) * 4
                                        lstDependencies.Items.Add(lvItem)
                                    End If
                                ElseIf RadLoneIDs.Checked = True Then
                                    Dim lvItem As New ListViewItem
                                    lvItem.Text = HaloMap.tag(LocateID(curOpenMeta(i))).tagClass & " - " & HaloMap.tag(LocateID(curOpenMeta(i))).filePath
                                    lvItem.Tag = HaloMap.tag(curPosition).metaOffset + (i - 1) * 4
                                    lstDependencies.Items.Add(lvItem)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Function
#Region "Meta Editor related"
    ''' <summary>
    ''' True when the value lies in the map's pointer range (mapMagic, mapMagic + mapLength]. The
    ''' lower end is excluded and the upper end is included.
    ''' </summary>
    Function FindIfOffset(ByVal tmpInt As Integer) As Boolean
        If tmpInt > HaloMap.mapMagic And tmpInt <= HaloMap.mapMagic + HaloMap.mapLength Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Turns a 32-bit value into four characters, high byte first. For &amp;H41424344, Hex gives
    ''' "41424344", the first loop reverses the pairs to "44434241", the second loop makes "DCBA",
    ''' and StrReverse returns "ABCD".
    ''' </summary>
    Function ConvertToString(ByVal s As Integer) As String
        Dim tmpString As String = Hex(s)
        Dim newString As String
        ' The pairs line up with bytes when Hex returns eight digits, because Hex drops leading
        ' zeros.
        For x As Integer = 1 To 8 Step 2
            newString = Mid(tmpString, x, 2) & newString
        Next
        For x As Integer = 1 To 8 Step 2
            ConvertToString &= Chr(Val("&H" & Mid(newString, x, 2)))
        Next
        ConvertToString = StrReverse(ConvertToString)
    End Function

    ''' <summary>
    ''' An ID must be zero or negative, must not be -65535, and its low 31 bits must be at least the
    ''' fixed threshold. Only then is the tag table searched for a tag with that identifier.
    ''' </summary>
    Function IsIDPresent(ByVal ID As Integer) As Boolean
        If ID <= 0 And ID <> -65535 Then
            If (ID And &H7FFFFFFF) < 1634992128 Then
                Return False
            Else
                ' Tags are searched from index 1 to tagCount, the same numbering that curPosition
                ' and LocateID use.
                For i As Integer = 1 To HaloMap.tagCount
                    If HaloMap.tag(i).identifier = ID Then Return True
                Next
                Return False
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the index of the first tag whose identifier equals ID, or -1 when no tag has it.
    ''' </summary>
    Function LocateID(ByVal ID As Integer)
        For i As Integer = 1 To HaloMap.tagCount
            If HaloMap.tag(i).identifier = ID Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Reads the tag's meta in one pass and keeps it two ways: as Int32 words for pointer and ID
    ''' scans, and as a byte array of the same length.
    ''' </summary>
    Function ReadMeta()
        Dim curFileStream As FileStream = Nothing
        Try
            curFileStream = New FileStream(HaloMap.mapSelection, FileMode.Open)
            Dim reader As New BinaryReader(curFileStream)
            reader.BaseStream.Position = HaloMap.tag(curPosition).metaOffset
            ' For a 64-byte meta this gives 16 words, and curBytes runs from 0 to 63.
            Dim wordCount As Long = CLng(HaloMap.tag(curPosition).metaSize / 4)
            ReDim curOpenMeta(0 To wordCount - 1)
            ReDim curBytes(0 To HaloMap.tag(curPosition).metaSize - 1)
            Dim q As Integer
            For i As Integer = 0 To wordCount - 1
                Application.DoEvents()
                q = i * 4 'offset for hex Array :D
                curOpenMeta(i) = reader.ReadInt32
                ' Steps back over the word just read, so the same four bytes are read again one at
                ' a time into curBytes.
                reader.BaseStream.Position -= 4
                curBytes(q) = reader.ReadByte
                curBytes(q + 1) = reader.ReadByte
                curBytes(q + 2) = reader.ReadByte
                curBytes(q + 3) = reader.ReadByte
            Next
            curFileStream.Close()
            curFileStream = Nothing

            reader.Close()
            reader = Nothing
        Catch ex As Exception
            ' Any read or open error is only shown to the user, and curOpenMeta may then be partly
            ' filled.
            MsgBox(ex.Message)
        Finally
            ' A read that failed leaves the map open; it is closed here.
            If curFileStream IsNot Nothing Then curFileStream.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reads up to size characters in the reader's encoding and stops early at a null. The null is
    ''' read from the stream but left out of the result.
    ''' </summary>
    Public Function ReadString(ByRef br As BinaryReader, ByVal size As Long) As String
        Dim i As Long = 0
        Dim c As Char() = New Char(size) {}
        While i < size
            c(i) = br.ReadChar()
            If c(i) = vbNullChar Then Exit While
            i += 1
        End While
        ReadString = New String(c, 0, i)
    End Function

    ''' <summary>
    ''' Reads up to size / 2 UTF-16 units, so 64 bytes gives at most 32 characters. It stops at the
    ''' first unit that is zero or negative as a Short, and leaves the stream just after that unit.
    ''' </summary>
    Public Function ReadUnicodeString(ByRef br As BinaryReader, ByVal size As Long) As String
        Dim a As Long = 0
        'i use unicode and ASCII 
        Dim c As Char() = New Char(size / 2) {}
        While a < (size / 2)
            Dim d As Short = br.ReadInt16()
            If d <= 0 Then Exit While
            c(a) = ChrW(d)
            a += 1
        End While
        ReadUnicodeString = New String(c, 0, a)
    End Function

    ''' <summary>
    ''' One handler for every generated control. Control names hold the field name followed by
    ''' "ComboBox", "TextBox" or "GroupBox", and the handler cuts that suffix off to find the plugin
    ''' value.
    ''' </summary>
    Private Sub SomethingEdited(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If TypeOf (sender) Is ComboBox Then
                ' userDidIt is cleared before SelectedIndex is set in code, so the rebuilt combo
                ' box's own change event does not reload and rebuild the panel again.
                If userDidIt = True Then
                    Dim curCbox As ComboBox = DirectCast(sender, ComboBox)
                    Dim curName As String = curCbox.Name
                    Dim curIndex As Integer = curCbox.SelectedIndex
                    ' Loads the chosen chunk of the reflexive named by the combo box into
                    ' plugin_struct, and LoadPluginUI then shows it.
                    ReadReflexive(Mid$(curCbox.Name, 1, curCbox.Name.IndexOf("ComboBox")), curIndex)
                    ' The reflexive values have just been replaced, so the whole panel is rebuilt
                    ' from them. The old combo box is gone, and the new one is found by name
                    ' below. The old controls are disposed, which also takes them off the panel.
                    While pnlMetaEditor.Controls.Count > 0 : pnlMetaEditor.Controls(0).Dispose() : End While
                    pnlMetaEditor.Controls.Clear()
                    LoadPluginUI()
                    For i As Integer = 0 To pnlMetaEditor.Controls.Count - 1
                        If pnlMetaEditor.Controls(i).Name = curName Then
                            curCbox = DirectCast(pnlMetaEditor.Controls(i), ComboBox)
                            userDidIt = False
                            curCbox.SelectedIndex = curIndex
                            Exit Sub
                        End If
                    Next
                End If
            ElseIf TypeOf (sender) Is TextBox Then
                Dim curTxt As TextBox = DirectCast(sender, TextBox)
                SetValue(Mid$(curTxt.Name, 1, curTxt.Name.IndexOf("TextBox")), curTxt.Text)
                ' Values in the main group box belong to the tag itself. Any other group box
                ' belongs to a reflexive, whose combo box gives the chunk index to write.
                If curTxt.Parent.Name = "MainGroupBox" Then
                    WriteTag()
                Else
                    For i As Integer = 0 To pnlMetaEditor.Controls.Count - 1
                        If Mid$(curTxt.Parent.Name, 1, curTxt.Parent.Name.IndexOf("GroupBox")) & "ComboBox" = pnlMetaEditor.Controls(i).Name Then
                            Dim prntReflexive As ComboBox = DirectCast(pnlMetaEditor.Controls(i), ComboBox)
                            WriteReflexive(Mid$(curTxt.Parent.Name, 1, curTxt.Parent.Name.IndexOf("GroupBox")), prntReflexive.SelectedIndex)
                            Exit Sub
                        End If
                    Next
                End If
            ElseIf TypeOf (sender) Is CheckBox Then
                Dim curChk As CheckBox = DirectCast(sender, CheckBox)
                ' A check box sits inside a bitmask group, so its parent names the value and its
                ' Tag is the bit. Checked is set to the bit's state after the toggle.
                curChk.Checked = SetOption(Mid$(curChk.Parent.Name, 1, curChk.Parent.Name.IndexOf("Group")), curChk.Tag)
                If curChk.Parent.Parent.Name = "MainGroupBox" Then
                    WriteTag()
                Else
                    For i As Integer = 0 To pnlMetaEditor.Controls.Count - 1
                        If Mid$(curChk.Parent.Parent.Name, 1, curChk.Parent.Parent.Name.IndexOf("GroupBox")) & "ComboBox" = pnlMetaEditor.Controls(i).Name Then
                            Dim prntReflexive As ComboBox = DirectCast(pnlMetaEditor.Controls(i), ComboBox)
                            WriteReflexive(Mid$(curChk.Parent.Parent.Name, 1, curChk.Parent.Parent.Name.IndexOf("GroupBox")), prntReflexive.SelectedIndex)
                            Exit Sub
                        End If
                    Next
                End If
            ElseIf TypeOf (sender) Is RadioButton Then
                Dim curRad As RadioButton = DirectCast(sender, RadioButton)
                ' Only the button that became checked stores its Tag. The event from the button
                ' being cleared still reaches the write below.
                If curRad.Checked = True Then
                    curRad.Checked = SetValue(Mid$(curRad.Parent.Name, 1, curRad.Parent.Name.IndexOf("Group")), curRad.Tag)
                End If
                If curRad.Parent.Parent.Name = "MainGroupBox" Then
                    WriteTag()
                Else
                    For i As Integer = 0 To pnlMetaEditor.Controls.Count - 1
                        If Mid$(curRad.Parent.Parent.Name, 1, curRad.Parent.Parent.Name.IndexOf("GroupBox")) & "ComboBox" = pnlMetaEditor.Controls(i).Name Then
                            Dim prntReflexive As ComboBox = DirectCast(pnlMetaEditor.Controls(i), ComboBox)
                            WriteReflexive(Mid$(curRad.Parent.Parent.Name, 1, curRad.Parent.Parent.Name.IndexOf("GroupBox")), prntReflexive.SelectedIndex)
                            Exit Sub
                        End If
                    Next
                End If
            Else
                Exit Sub
            End If
        Catch
            MessageBox.Show("There was an error while changing the value", "Plugin")
        End Try
        ' Reached after a main group box write, after a loop finds no matching combo box, or after
        ' an error. The Exit Sub paths above return before it.
        changesMade = True
    End Sub

    ''' <summary>
    ''' Loads chunk num of the reflexive named type into that struct's values. The pointer comes
    ''' from the value named type in the first struct's list, and the layout comes from the struct
    ''' named type. If a name appears more than once, the last match wins.
    ''' </summary>
    Function ReadReflexive(ByVal type As String, ByVal num As Integer)
        Dim curFileStream As New FileStream(HaloMap.mapSelection, FileMode.Open)
        Dim reader As New BinaryReader(curFileStream)
        Try
            Dim i As Integer, q As Integer, f As Integer
            Dim reflexOffset, reflexID
            For i = 0 To plugin_struct(0).values.Length - 1
                If plugin_struct(0).values(i).name = type Then
                    reflexOffset = plugin_struct(0).values(i).data
                End If
            Next
            For i = 0 To plugin_struct.Length - 1
                If plugin_struct(i).name = type Then
                    reflexID = i
                End If
            Next
            ' For a pointer of mapMagic + 0x1000, a chunk size of 0x20 and num 2, this gives file
            ' offset 0x1040.
            reflexOffset = reflexOffset - HaloMap.mapMagic + (num * plugin_struct(reflexID).size) 'offset of the reflexive in the file
            For q = 0 To plugin_struct(reflexID).values.Length - 1
                reader.BaseStream.Seek(reflexOffset + plugin_struct(reflexID).values(q).offset, SeekOrigin.Begin)
                Select Case plugin_struct(reflexID).values(q).type
                    Case "float"
                        plugin_struct(reflexID).values(q).data = reader.ReadSingle
                    Case "string32"
                        plugin_struct(reflexID).values(q).data = ""
                        ' Stops before a line feed or carriage return, or after 31 bytes. Each
                        ' byte becomes one character.
                        For f = 0 To 31 - 1
                            If reader.PeekChar = 10 Then Exit For
                            If reader.PeekChar = 13 Then Exit For
                            plugin_struct(reflexID).values(q).data &= Chr(reader.ReadByte)
                        Next
                    Case "string256"
                        plugin_struct(reflexID).values(q).data = ""
                        For f = 0 To 255 - 1
                            If reader.PeekChar = 10 Then Exit For
                            If reader.PeekChar = 13 Then Exit For
                            plugin_struct(reflexID).values(q).data &= Chr(reader.ReadByte)
                        Next
                    Case "unicode64"
                        plugin_struct(reflexID).values(q).data = ReadUnicodeString(reader, 64)
                    Case "unicode256"
                        plugin_struct(reflexID).values(q).data = ReadUnicodeString(reader, 256)
                    Case "id32", "integer"
                        plugin_struct(reflexID).values(q).data = reader.ReadInt32
                    Case "short", "id16"
                        plugin_struct(reflexID).values(q).data = reader.ReadInt16
                    Case "bitmask32"
                        ' Types not listed here keep whatever data they already had.
                        plugin_struct(reflexID).values(q).data = New BitMask(reader.ReadInt32)
                End Select
            Next
        Finally
            reader.Close()
            reader = Nothing
            curFileStream.Close()
            curFileStream = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Toggles bit val of the first bitmask32 value whose name matches valName, ignoring spaces,
    ''' and returns the bit's new state. A matching value with no data returns False, and a match of
    ''' another type makes the search go on.
    ''' </summary>
    Function SetOption(ByVal valName As String, ByVal val As Object) As Boolean
        Dim i As Integer, q As Integer
        For i = 0 To plugin_struct.Length - 1
            For q = 0 To plugin_struct(i).values.Length - 1
                If plugin_struct(i).values(q).name.Replace(" ", "") = valName.Replace(" ", "") Then
                    If plugin_struct(i).values(q).data Is Nothing Then
                        Return False
                    Else
                        If plugin_struct(i).values(q).type = "bitmask32" Then
                            plugin_struct(i).values(q).data.ToggleBit(val)
                            Return plugin_struct(i).values(q).data.BitOn(val)
                        End If
                    End If
                End If
            Next
        Next
    End Function

    ''' <summary>
    ''' Stores val as it is, such as text box text or a radio button's Tag, in the first value whose
    ''' name matches with spaces ignored. Returns True on a match and False when no value matches.
    ''' </summary>
    Function SetValue(ByVal valName As String, ByVal val As Object) As Boolean
        For i As Integer = 0 To plugin_struct.Length - 1
            For q As Integer = 0 To plugin_struct(i).values.Length - 1
                If plugin_struct(i).values(q).name.Replace(" ", "") = valName.Replace(" ", "") Then
                    plugin_struct(i).values(q).data = val
                    Return True
                End If
            Next
        Next
        Return False
    End Function
#End Region
End Class
