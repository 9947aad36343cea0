' Refreshes the tag panel for the tag at curPosition. It records the tag in the selection history,
' fills the identifier, offset, size, class and path fields, and reads meta and dependencies when
' they are needed. It then chooses a plugin XML by map version and map type. When that plugin
' exists it runs LoadPlugin, ReadTagForPlugin and LoadPluginUI in that order, because each one
' works on the plugin_struct array the one before it filled. LoadPlugin parses the XML into
' plugin_struct, ReadTagForPlugin fills only the first struct's values from the map file, and
' LoadPluginUI builds controls for every struct in pnlMetaEditor.
Imports System.IO
Imports System.Xml
Imports System.Globalization

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Function DisplayTagInfo()
        '//// Display Tag Info
        If curPosition < 1 Then Exit Function

        '/// CREATE THE ALL TAGS SELECTED ARRAY
        If Not pointersClick And prevTagsSelectedPOS <> curPosition Then 'Dont add current tag if coming from reflexive pointer jump
            ' The last slot of allTagsSelected is kept empty. The tag is stored there, the
            ' position is pointed at it, and then the array grows by one. For example, a length of
            ' 3 stores at index 2, sets POS to 2 and grows to length 4. Re-selecting the same tag
            ' adds nothing.
            allTagsSelected(allTagsSelected.Length - 1) = curPosition
            allTagsSelectedPOS = allTagsSelected.Length - 1
            ReDim Preserve allTagsSelected(allTagsSelected.Length)
        End If
        ' The pointer-jump flag is cleared here so that only the one call following a jump skips
        ' the history.
        pointersClick = False
        prevTagsSelectedPOS = curPosition

        cmbSwapTagClass.Text = ""
        cmbSwapDependency.Text = ""

        ' A negative identifier gets 2^32 added so that Hex shows its unsigned 32-bit form. For
        ' example, -1 becomes 4294967295, which is shown as FFFFFFFF.
        If HaloMap.tag(curPosition).identifier < 0 Then
            txtIdentifier.Text = Hex(HaloMap.tag(curPosition).identifier + &H100000000)
        Else
            txtIdentifier.Text = Hex(HaloMap.tag(curPosition).identifier)
        End If
        txtTagOffset.Text = Hex(HaloMap.tag(curPosition).metaOffset)
        lblTagNum.Text = curPosition
        ' Only a size of exactly 1 uses the singular unit.
        If HaloMap.tag(curPosition).metaSize = 1 Then
            lblMetaSize.Text = HaloMap.tag(curPosition).metaSize & " Byte"
        Else
            lblMetaSize.Text = HaloMap.tag(curPosition).metaSize & " Bytes"
        End If
        If HaloMap.version = 8 Then
            cmbTagClass.Text = HaloMap.tag(curPosition).tagClass
        Else
            cmbTagClass.Text = HaloMap.tag(curPosition).tagClass
        End If
        txtFilePath.Text = HaloMap.tag(curPosition).filePath

        '/// STEP 1 IS TO READ THE META DATA IF 1 OF 3 TABS ARE CLICKED (RAW OR HEX OR DEPEDENCY)
        If (DependencyScEnabled = True Or RawDataScEnabled = True Or HexEditScEnabled = True) AndAlso HaloMap.tag(curPosition).metaSize > 0 Then
            ' Meta is read only when the dependency, raw or hex view is enabled and the tag has
            ' meta bytes.
            StatusLabel.Text = "Status: Reading Meta"
            ReadMeta()
        End If

        '/// STEP 2 IS TO POPULATE DEPENDANCY LIST AND FILL TAG INFO VARIABLES
        If HaloMap.tag(curPosition).metaSize > 0 Then
            ' Tags with meta enable the three dependency views and rebuild the list.
            StatusLabel.Text = "Status: Reading Dependencies"
            RadDependencies.Enabled = True
            RadLoneIDs.Enabled = True
            RadReflexives.Enabled = True
            PopulateDependencyList()
        Else
            ' Without meta the views are disabled and the list is cleared, so entries from the
            ' previously shown tag do not linger.
            RadDependencies.Enabled = False
            RadLoneIDs.Enabled = False
            RadReflexives.Enabled = False
            lstDependencies.Clear()
        End If

        '/// STEP 3 IS TO LOAD THE PLUGIN IF EXISTS
        Dim pluginFolder As String
        Dim TagFileName As String = HaloMap.tag(curPosition).filePath.Substring(HaloMap.tag(curPosition).filePath.LastIndexOf("\") + 1)
        ' The tag class becomes the plugin file name. Halo 2 maps (version 8) use their own
        ' folder, and two classes are renamed because "<fx>" holds characters Windows file names
        ' cannot contain.
        Dim curTagType As String = HaloMap.tag(curPosition).tagClass
        If HaloMap.version = 8 Then
            If curTagType = "<fx>" Then curTagType = "-fx-"
            If curTagType = "sfx+" Then curTagType = "sfx-"
            pluginFolder = "Plugins\Halo2\"
        Else
            pluginFolder = "Plugins\Halo1\"
        End If
        StatusLabel.Text = "Status: Loading Plugin"
        ' mapType 2 swaps in a separate matg plugin. mapType 0 uses a "-sp" plugin only if that
        ' file exists and otherwise falls back to the plain name. For example, matg on a mapType 0
        ' map loads matg-sp.xml when it is present.
        If HaloMap.mapType = 2 And curTagType = "matg" Then curTagType = "matg-mm"
        If HaloMap.mapType = 0 And File.Exists(Application.StartupPath & "\" & pluginFolder & curTagType & "-sp.xml") Then curTagType = curTagType & "-sp"
        ' The old plugin controls are disposed, which also takes them off the panel.
        While pnlMetaEditor.Controls.Count > 0 : pnlMetaEditor.Controls(0).Dispose() : End While
        ' The plugin editor is built only when the plugin file exists and the tag has meta to
        ' read.
        If File.Exists(Application.StartupPath & "\" & pluginFolder & curTagType & ".xml") And HaloMap.tag(curPosition).metaSize > 0 Then
            pnlMetaEditor.Controls.Clear()
            ' The order matters: ReadTagForPlugin reads the field list that LoadPlugin builds, and
            ' LoadPluginUI shows the data that ReadTagForPlugin fills.
            LoadPlugin(Application.StartupPath & "\" & pluginFolder & curTagType & ".xml")

            '/// STEP 4 IS TO READ TAG DATA FOR PLUGIN
            ReadTagForPlugin()

            '/// STEP 4 IS TO LOAD PLUGIN USERINTERFACE
            LoadPluginUI()
            ' PluginLoaded records whether the meta editor panel currently holds plugin controls
            ' for this tag.
            PluginLoaded = True
        Else
            pnlMetaEditor.Controls.Clear()
            PluginLoaded = False
        End If
        '/// STEP 5 IS TO LOAD HEX IF IT WAS SELECTED BY USER
        If HexEditScEnabled And HaloMap.tag(curPosition).metaSize > 0 Then
            ' The hex view is loaded last, and only if the user enabled it and there is meta.
            StatusLabel.Text = "Status: Loading Hex"
            DisplayHex()

        End If
        StatusLabel.Text = "Status:"
        ' Focus is returned to the tag tree after every refresh.
        treTagInfo.Focus()
    End Function


#Region "PLUGIN START"

    ''' <summary>
    ''' Each struct element is read by position: child 0 is the name, child 1 is the size, and every
    ''' later child is a field. Each field's children are, in order, type, offset, name and then any
    ''' option or bitmask entries.
    ''' </summary>
    Public Function LoadPlugin(ByVal plugClass)
        Dim XMLDOC As New XmlDocument
        ' With no resolver, the parser does not fetch external DTDs or entities referenced by the
        ' plugin file.
        XMLDOC.XmlResolver = Nothing
        Call XMLDOC.Load(plugClass)
        ' Get a list of nodes that match "struct".
        Dim struct As XmlNodeList = XMLDOC.GetElementsByTagName("struct")
        ' The array is resized to the number of struct elements. With none, ReDim to -1 leaves an
        ' empty array.
        ReDim Me.plugin_struct(struct.Count - 1)
        For j As Integer = 0 To struct.Count - 1
            Dim structNodes As XmlNodeList = struct(j).ChildNodes

            Me.plugin_struct(j).name = structNodes.ItemOf(0).InnerText
            ' Val yields 0 if the size text is not numeric.
            Me.plugin_struct(j).size = Val(structNodes.ItemOf(1).InnerText)
            ' Two children, name and size, are not fields, so there are Count - 2 values.
            ReDim Me.plugin_struct(j).values(structNodes.Count - 3)
            For i As Integer = 0 To structNodes.Count - 3
                Dim fields As XmlNodeList = structNodes.ItemOf(i + 2).ChildNodes
                Me.plugin_struct(j).values(i).type = fields.Item(0).InnerText
                ' Mid drops the first two characters (a prefix such as "0x") before the hex parse,
                ' so "0x1C" becomes 28. An offset without that prefix loses digits.
                Me.plugin_struct(j).values(i).offset = Integer.Parse(Mid(fields(1).InnerText, 3), NumberStyles.HexNumber)
                Me.plugin_struct(j).values(i).name = fields(2).InnerText

                ' offset_options gets an entry for each child after the third; a field with only
                ' three children gets an empty array.
                If fields.Count - 3 > 0 Then
                    ' There is one option slot per child after the third. For example, 5 children
                    ' give indices 0 to 1. Children other than option or bitmask leave their slot
                    ' at default values.
                    ReDim Me.plugin_struct(j).values(i).offset_options(fields.Count - 4)
                    For k As Integer = 3 To fields.Count - 1
                        Select Case fields(k).Name
                            Case "option"
                                Me.plugin_struct(j).values(i).offset_options(k - 3).op_value = Val(fields(k).ChildNodes(0).InnerText)
                                Me.plugin_struct(j).values(i).offset_options(k - 3).op_name = fields(k).ChildNodes(1).InnerText
                            Case "bitmask"
                                Me.plugin_struct(j).values(i).offset_options(k - 3).op_value = Val(fields(k).ChildNodes(0).InnerText)
                                Me.plugin_struct(j).values(i).offset_options(k - 3).op_name = fields(k).ChildNodes(1).InnerText
                        End Select
                    Next
                Else
                    ' An empty array rather than Nothing lets LoadPluginUI use .Length, which
                    ' gives 0 here.
                    Me.plugin_struct(j).values(i).offset_options = New OFFSET_OPTIONS() {}
                End If
            Next
        Next
    End Function

    ''' <summary>
    ''' Only plugin_struct(0) is filled. Each field is read at the tag's metaOffset plus the field
    ''' offset, so a metaOffset of &amp;H1000 and an offset of &amp;H1C seek to &amp;H101C. Types
    ''' not listed here leave data unchanged.
    ''' </summary>
    Public Function ReadTagForPlugin()
        ' FileMode.Open throws if the map file is missing, and this constructor opens the file for
        ' read and write access.
        Dim fs As New FileStream(Me.HaloMap.mapSelection, FileMode.Open)
        Dim r As New BinaryReader(fs)
        Try

            For i As Integer = 0 To Me.plugin_struct(0).values.Length - 1
                r.BaseStream.Seek(Me.HaloMap.tag(Me.curPosition).metaOffset + Me.plugin_struct(0).values(i).offset, SeekOrigin.Begin)
                Select Case Me.plugin_struct(0).values(i).type
                    Case "float"
                        Me.plugin_struct(0).values(i).data = r.ReadSingle
                    Case "string32"
                        Me.plugin_struct(0).values(i).data = ReadString(r, 32)
                    Case "string256"
                        Me.plugin_struct(0).values(i).data = ReadString(r, 256)
                    Case "unicode64"
                        Me.plugin_struct(0).values(i).data = ReadUnicodeString(r, 64)
                    Case "unicode256"
                        Me.plugin_struct(0).values(i).data = ReadUnicodeString(r, 256)
                    Case "id32"
                        Me.plugin_struct(0).values(i).data = r.ReadInt32
                    Case "integer"
                        Me.plugin_struct(0).values(i).data = r.ReadInt32
                    ' Both short and id16 are stored as 16-bit values, while id32 and integer are
                    ' 32-bit.
                    Case "short", "id16"
                        Me.plugin_struct(0).values(i).data = r.ReadInt16
                    Case "reflexive"
                        ' A reflexive is read as a 32-bit count followed by a 32-bit value.
                        ' LoadPluginUI uses the count to fill that struct's selector.
                        Me.plugin_struct(0).values(i).count = r.ReadInt32
                        Me.plugin_struct(0).values(i).data = r.ReadInt32
                    Case "bitmask32"
                        ' The raw 32-bit value is wrapped in a BitMask so that LoadPluginUI can
                        ' test each flag with BitOn.
                        Me.plugin_struct(0).values(i).data = New BitMask(r.ReadInt32)
                End Select
            Next
        Finally
            ' The reader and stream are closed even if a read fails, for example past the end of
            ' the file.
            r.Close()
            r = Nothing
            fs.Close()
            fs = Nothing
        End Try
    End Function

    ''' <summary>
    ''' One GroupBox per struct is stacked down the panel, with CurYpos tracking the next free y
    ''' position. Inside each box, ctrlX and ctrlY place the controls, and TabIndex runs on across
    ''' all boxes.
    ''' </summary>
    Public Function LoadPluginUI()
        Dim ctrlX, ctrlY, optX, optY As Integer
        Dim i, j, k As Integer
        Dim CurYpos As Integer = 0
        Dim TabIndex As Integer = 0
        For j = 0 To Me.plugin_struct.Length - 1
            '======LOAD PARENT GROUPS
            Dim grpParent As New GroupBox
            grpParent.Text = Me.plugin_struct(j).name
            grpParent.FlatStyle = FlatStyle.System
            grpParent.Name = Me.plugin_struct(j).name & "GroupBox"
            ' Every struct except "Main" gets a label and an index ComboBox above its group box.
            If Me.plugin_struct(j).name <> "Main" Then
                Dim cmbReflexive As New ComboBox
                Dim lblReflexive As New Label
                lblReflexive.Text = Me.plugin_struct(j).name
                lblReflexive.Location = New System.Drawing.Point(2, CurYpos)
                ' The label width is estimated at 7 pixels per character, and the combo box starts
                ' 10 pixels after it.
                lblReflexive.Width = Me.plugin_struct(j).name.Length * 7
                lblReflexive.BackColor = Color.Transparent
                cmbReflexive.Name = Me.plugin_struct(j).name & "ComboBox"
                cmbReflexive.Location = New System.Drawing.Point(lblReflexive.Width + 10, CurYpos)
                AddHandler cmbReflexive.SelectedIndexChanged, AddressOf SomethingEdited
                AddHandler cmbReflexive.Click, AddressOf SetUserDidIt
                ' The combo box gets the entries 0 to count-1 from the reflexive field in struct 0
                ' whose name matches this struct. A count of 3 gives 0, 1 and 2, and no match
                ' leaves it empty.
                For valueIndex As Integer = 0 To Me.plugin_struct(0).values.Length - 1
                    If Me.plugin_struct(j).name = Me.plugin_struct(0).values(valueIndex).name And Me.plugin_struct(0).values(valueIndex).type = "reflexive" Then
                        For x As Integer = 0 To Me.plugin_struct(0).values(valueIndex).count - 1
                            cmbReflexive.Items.Add(x)
                        Next
                    End If
                Next
                Me.pnlMetaEditor.Controls.Add(lblReflexive)
                Me.pnlMetaEditor.Controls.Add(cmbReflexive)
                ' A 25-pixel row is reserved for the label and combo box before the group box
                ' starts.
                CurYpos += 25
            End If
            grpParent.Location = New System.Drawing.Point(2, CurYpos)
            ctrlX = 10
            ctrlY = 15
            For i = 0 To Me.plugin_struct(j).values.Length - 1
                Select Case Me.plugin_struct(j).values(i).type
                    Case "float", "string32", "integer", "short", "string256", "unicode64", "unicode256" 'Textbox Control
                        Dim txtPrime As New TextBox
                        Dim lblPrime As New Label
                        txtPrime.Name = Me.plugin_struct(j).values(i).name & "TextBox"
                        ' Each control's Tag holds the field offset or the option value.
                        txtPrime.Tag = Me.plugin_struct(j).values(i).offset
                        ' Only struct 0 has data read, so fields in other structs stay blank.
                        If Me.plugin_struct(j).values(i).data IsNot Nothing Then txtPrime.Text = Me.plugin_struct(j).values(i).data
                        lblPrime.Name = Me.plugin_struct(j).values(i).name & "Label"
                        lblPrime.Text = Me.plugin_struct(j).values(i).name
                        lblPrime.TabIndex = TabIndex
                        txtPrime.TabIndex = TabIndex + 1
                        lblPrime.AutoSize = True
                        lblPrime.Location = New System.Drawing.Point(ctrlX, ctrlY)
                        lblPrime.BackColor = Color.Transparent
                        ' The text box starts one third of the way across the panel and runs to 30
                        ' pixels short of its right edge. On a 600-pixel panel that gives x 200
                        ' and width 370.
                        ctrlX = pnlMetaEditor.Width / 3
                        txtPrime.Size = New System.Drawing.Size(pnlMetaEditor.Width - ctrlX - 30, 20)
                        txtPrime.Location = New System.Drawing.Point(ctrlX, ctrlY)
                        AddHandler txtPrime.TextChanged, AddressOf SomethingEdited
                        grpParent.Controls.Add(lblPrime)
                        grpParent.Controls.Add(txtPrime)
                        txtPrime.BringToFront()
                        ctrlY += 20
                        ctrlX = 10
                        ' Two tab stops are used, one for the label and one for the text box.
                        TabIndex += 2
                    Case "id32", "id16" 'Radiobutton Control
                        Dim grpOffsets As New GroupBox
                        grpOffsets.Tag = Me.plugin_struct(j).values(i).offset
                        grpOffsets.Name = Me.plugin_struct(j).values(i).name.Replace(" ", "") & "Group"
                        grpOffsets.Text = Me.plugin_struct(j).values(i).name
                        grpOffsets.Width = pnlMetaEditor.Width - 37
                        ' The height allows 20 pixels plus 16 per row of two options, with rows
                        ' rounded up. Five options give 3 rows, so the height is 68.
                        grpOffsets.Height = 20 + (Me.plugin_struct(j).values(i).offset_options.Length \ 2 + Me.plugin_struct(j).values(i).offset_options.Length Mod 2) * 16
                        grpOffsets.Location = New System.Drawing.Point(ctrlX, ctrlY)
                        grpOffsets.TabIndex = TabIndex
                        TabIndex += 1
                        optX = 10
                        optY = 15
                        For k = 0 To Me.plugin_struct(j).values(i).offset_options.Length - 1
                            Dim radPrime As New RadioButton
                            radPrime.Name = Me.plugin_struct(j).values(i).offset_options(k).op_name.Replace(" ", "") & "RadioButton"
                            radPrime.Text = Me.plugin_struct(j).values(i).offset_options(k).op_name
                            radPrime.Tag = Me.plugin_struct(j).values(i).offset_options(k).op_value
                            ' The radio button whose value equals the field's data starts checked.
                            If Me.plugin_struct(j).values(i).offset_options(k).op_value = Me.plugin_struct(j).values(i).data Then
                                radPrime.Checked = True
                            Else
                                radPrime.Checked = False
                            End If
                            radPrime.BackColor = Color.Transparent
                            radPrime.Location = New System.Drawing.Point(optX, optY)
                            ' The width is estimated from the control name's length at 5 pixels
                            ' per character plus 15.
                            radPrime.Size = New System.Drawing.Size(radPrime.Name.Length * 5 + 15, 15)
                            radPrime.TabIndex = TabIndex + k
                            AddHandler radPrime.CheckedChanged, AddressOf SomethingEdited
                            grpOffsets.Controls.Add(radPrime)
                            radPrime.BringToFront()
                            ' Options fill two columns: even k at x 10, odd k at half the panel
                            ' width. After each odd k the layout moves down 15 pixels.
                            If k Mod 2 = 1 Then
                                optX = 10
                                optY += 15
                            Else
                                optX = pnlMetaEditor.Width / 2
                            End If
                        Next
                        grpParent.Controls.Add(grpOffsets)
                        ctrlY += grpOffsets.Height
                        ctrlX = 10
                        ' One tab stop is reserved per option on top of the group box's own stop.
                        TabIndex += Me.plugin_struct(j).values(i).offset_options.Length

                    Case "bitmask32" 'Checkbox Control
                        Dim grpOffsets As New GroupBox
                        grpOffsets.Tag = Me.plugin_struct(j).values(i).offset
                        grpOffsets.Name = Me.plugin_struct(j).values(i).name.Replace(" ", "") & "Group"
                        grpOffsets.Text = Me.plugin_struct(j).values(i).name
                        grpOffsets.Width = pnlMetaEditor.Width - 37
                        grpOffsets.Height = 20 + (Me.plugin_struct(j).values(i).offset_options.Length \ 2 + Me.plugin_struct(j).values(i).offset_options.Length Mod 2) * 16
                        grpOffsets.TabIndex = TabIndex
                        grpOffsets.Location = New System.Drawing.Point(ctrlX, ctrlY)
                        grpOffsets.FlatStyle = FlatStyle.System
                        optX = 10
                        optY = 15
                        TabIndex += 1
                        For k = 0 To Me.plugin_struct(j).values(i).offset_options.Length - 1
                            Dim chkPrime As New CheckBox
                            chkPrime.Name = Me.plugin_struct(j).values(i).offset_options(k).op_name.Replace(" ", "") & "CheckBox"
                            chkPrime.Text = Me.plugin_struct(j).values(i).offset_options(k).op_name
                            chkPrime.Tag = Me.plugin_struct(j).values(i).offset_options(k).op_value
                            chkPrime.Location = New System.Drawing.Point(optX, optY)
                            chkPrime.Size = New System.Drawing.Size(chkPrime.Name.Length * 5 + 15, 15)
                            chkPrime.TabIndex = TabIndex + k
                            chkPrime.BackColor = Color.Transparent
                            ' A box starts checked when its option value's bit is on. The Nothing
                            ' check covers structs whose data was never read.
                            If Me.plugin_struct(j).values(i).data IsNot Nothing AndAlso Me.plugin_struct(j).values(i).data.BitOn(Me.plugin_struct(j).values(i).offset_options(k).op_value) Then chkPrime.Checked = True
                            AddHandler chkPrime.CheckedChanged, AddressOf SomethingEdited
                            grpOffsets.Controls.Add(chkPrime)
                            chkPrime.BringToFront()
                            If k Mod 2 = 1 Then
                                optX = 10
                                optY += 15
                            Else
                                optX = pnlMetaEditor.Width / 2
                            End If
                        Next
                        grpParent.Controls.Add(grpOffsets)
                        ctrlY += grpOffsets.Height
                        TabIndex += Me.plugin_struct(j).values(i).offset_options.Length
                        ctrlX = 10
                End Select
            Next
            ' The group box height follows the last control's y position plus 5, and the next
            ' group box or selector starts directly below it.
            grpParent.Size = New System.Drawing.Size(pnlMetaEditor.Width - 22, ctrlY + 5)
            CurYpos += grpParent.Height
            Me.pnlMetaEditor.Controls.Add(grpParent)
        Next
    End Function

#End Region
End Class
