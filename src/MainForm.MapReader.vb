' Loads a Halo map chosen through the open dialog, or the same selection again when a reload is
' pending, then shows its header values on labels and builds the tag tree. OpenMap drives the
' flow: HaloMap.LoadMap, then the labels, then PopulateTreeTags, which clears the tree, adds one
' root node and fills it by class or by path depending on SortTagsBy. Each tag node stores its
' 1-based tag index in Tag, while the root holds "Map" and class and folder nodes hold -1. That
' lets FindNodes reselect the previous tag after a reload by matching Tag against curPosition.
' CloseMap clears the view and the reload flag when loading fails or the map is closed.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Map Reader"
    Public Function OpenMap()
        ' When a reload is pending, the dialog is skipped and the earlier HaloMap.mapSelection is
        ' loaded again; cancelling the dialog returns before any state changes.
        If reloaded = False Then
            With OFD
                .Title = "Select a Halo map to open"
                .FileName = ""
                .Filter = "Halo Map File (*.map)|*.map"
                If .ShowDialog() = DialogResult.Cancel Then Exit Function

                If .FileName = "" Then
                    Exit Function
                Else
                    HaloMap.mapSelection = .FileName
                    ' A newly chosen file starts with a one-element selection array and selection
                    ' position zero.
                    ReDim allTagsSelected(0)
                    allTagsSelectedPOS = 0
                End If
            End With
        End If

        StatusLabel.Text = "Status: Reading Map"
        HaloMap.LoadMap()

        ' A failed load resets the whole view through CloseMap, which also clears the reload flag.
        If HaloMap.mapLoaded = False Then
            CloseMap()
            Exit Function
        End If
        Me.Text = ProgName & " - " & IIf(ReleaseType = "PR", "Pre-Release - ", "") & HaloMap.realMapName & " (" & HaloMap.mapSelection & ")"

        ' Adding 4294967296 shows a negative value in its unsigned form, e.g. -1 becomes
        ' 4294967295, displayed as 0xFFFFFFFF.
        If HaloMap.mapMagic < 0 Then ' convert possible negative value and show hex value
            lblSecondaryMagic.Text = "0x" & Hex(HaloMap.mapMagic + 4294967296)
        Else
            lblSecondaryMagic.Text = "0x" & Hex(HaloMap.mapMagic)
        End If
        ' For version 8 the primary label shows mapSecondaryMagic and the secondary label keeps
        ' the mapMagic set above; for other versions that secondary label text is overwritten with
        ' N/A.
        If HaloMap.version = 8 Then ' filter out primary magic and show it if its version 8(GoW) map
            If HaloMap.mapSecondaryMagic < 0 Then ' convert possible negative value and show hex value
                lblPrimaryMagic.Text = "0x" & Hex(HaloMap.mapSecondaryMagic + 4294967296)
            Else
                lblPrimaryMagic.Text = "0x" & Hex(HaloMap.mapSecondaryMagic)
            End If
        Else
            If HaloMap.mapMagic < 0 Then ' convert possible negative value and show hex value
                lblPrimaryMagic.Text = "0x" & Hex(HaloMap.mapMagic + 4294967296)
            Else
                lblPrimaryMagic.Text = "0x" & Hex(HaloMap.mapMagic)
            End If
            lblSecondaryMagic.Text = "Secondary Magic: N/A"
        End If

        lblInternalName.Text = HaloMap.mapName
        lblDecompressedSize.Text = HaloMap.decompressSize
        lblBuildString.Text = HaloMap.buildString
        lblIndexOffset.Text = "0x" & Hex(HaloMap.indexOffset)
        lblNumOfTags.Text = HaloMap.tagCount

        If HaloMap.version = 8 Then
            If HaloMap.encryptionSig < 0 Then ' convert possible negative value and show hex value
                lblSig.Text = "0x" & Hex(HaloMap.encryptionSig + 4294967296)
            Else
                lblSig.Text = "0x" & Hex(HaloMap.encryptionSig)
            End If
        Else
            lblSig.Text = "Sig: N/A"
        End If

        PopulateTreeTags() ' populates treeView with tag info

        ' Every ExistingTags entry goes into both class boxes, without the filter FillTreeByClass
        ' applies; setting Sorted afterwards also orders the items already added.
        For count As Integer = 0 To HaloMap.ExistingTags.Length - 1
            cmbTagClass.Items.Add(HaloMap.ExistingTags(count))
            cmbSwapTagClass.Items.Add(HaloMap.ExistingTags(count))
        Next
        cmbTagClass.Sorted = True ' sorts tagClasses when populated into comboBox
        cmbSwapTagClass.Sorted = True
        StatusLabel.Text = "Status:"
        ' This runs after PopulateTreeTags so the nodes exist to reselect, and the flag is cleared
        ' afterwards so the next OpenMap shows the dialog again.
        If reloaded = True Then FindNodes(curPosition)
        reloaded = False
        t3hMagic = HaloMap.mapMagic
    End Function

    Public Function FindNodes(theNode As Integer)
        ' Only children of top-level nodes are tested, so the root's own Tag is never compared;
        ' the search stops at the first match.
        For Each chldNode As Windows.Forms.TreeNode In treTagInfo.Nodes()
            If CheckChildNodes(chldNode, theNode) = True Then Exit Function
        Next
    End Function

    Private Function CheckChildNodes(ByVal parentNode As Windows.Forms.TreeNode, theNode As Integer) As Boolean
        For Each chldNode As Windows.Forms.TreeNode In parentNode.Nodes
            ' Depth-first: on a miss the child's whole subtree is searched before the next
            ' sibling, and False is returned when nothing matches. Class and folder nodes hold -1,
            ' which no 1-based tag index equals.
            If chldNode.Tag = theNode Then
                treTagInfo.SelectedNode = chldNode
                Return True
            Else
                If CheckChildNodes(chldNode, theNode) = True Then Return True
                Continue For
            End If
        Next
    End Function

    ''' <summary>
    ''' The view, mapSelection, mapLoaded, the selected tag (curPosition) and a pending reload are
    ''' reset. No other HaloMap state is touched here.
    ''' </summary>
    Public Sub CloseMap()
        StatusLabel.Text = "Status: Closing Map"
        lblInternalName.Text = ""
        lblBuildString.Text = ""
        lblDecompressedSize.Text = ""
        lblPrimaryMagic.Text = ""
        lblSecondaryMagic.Text = ""
        lblIndexOffset.Text = ""
        lblNumOfTags.Text = ""
        lblSig.Text = ""
        txtIdentifier.Clear()
        txtTagOffset.Clear()
        cmbTagClass.Items.Clear()
        cmbSwapTagClass.Items.Clear()
        cmbSwapDependency.Items.Clear()
        txtFilePath.Clear()
        treTagInfo.Nodes.Clear()
        pnlMetaEditor.Controls.Clear()
        lstDependencies.Items.Clear()
        rtbHex.Clear()
        rtbUnicode.Clear()

        reloaded = False
        HaloMap.mapSelection = ""
        HaloMap.mapLoaded = False
        curPosition = 0
        Me.Text = ProgName
        StatusLabel.Text = "Status:"
    End Sub

    Public Function PopulateTreeTags()
        ' Sorted is set before any node is added, so nodes are ordered as they arrive.
        If Alphabetical Then treTagInfo.Sorted = True Else treTagInfo.Sorted = False
        treTagInfo.Nodes.Clear()
        Dim tagInfo As New Windows.Forms.TreeNode

        tagInfo.Tag = "Map"
        tagInfo.Text = "Map(" & HaloMap.mapName & ")"
        treTagInfo.Nodes.Add(tagInfo)

        ' If SortTagsBy is neither value, the tree holds only the root node.
        If SortTagsBy = "TagClass" Then Call FillTreeByClass()
        If SortTagsBy = "TagPath" Then Call FillTreeByPath()
        treTagInfo.Nodes.Item(0).Expand()
    End Function

    Public Function FillTreeByClass()
        Dim tagInfo As New Windows.Forms.TreeNode
        For classCount As Integer = 0 To HaloMap.ExistingTags.Length - 1
            Windows.Forms.Application.DoEvents()
            ' Classes equal to this marker string get no node.
            If HaloMap.ExistingTags(classCount) <> "ÿÿÿÿ" Then
                tagInfo = Me.treTagInfo.Nodes.Item(0)
                ' NewTagClassNode scans every tag for each class, so the work grows with classes
                ' times tags; DoEvents keeps the window responsive meanwhile.
                tagInfo.Nodes.Add(NewTagClassNode(HaloMap.ExistingTags(classCount)))
            End If
        Next
    End Function

    Public Function FillTreeByPath()
        ' Table mirrors the tree as nested hashtables keyed by node text. Paths walks down it
        ' alongside pathNode, so existing folders are reused instead of duplicated.
        Dim Table As New Hashtable
        Dim Paths As Hashtable = New Hashtable
        Dim pathNode As Windows.Forms.TreeNode = New Windows.Forms.TreeNode
        Dim nodeText As String
        Dim nodeTag As Integer
        Dim pathParts() As String

        ' This is the one that sorts the tags by path
        For i As Integer = 1 To HaloMap.tagCount
            ' Split the pathname
            Windows.Forms.Application.DoEvents()
            ' For example, tag 5 with path a\b\c and class xyz gives folders a and b with Tag -1
            ' under the root and a leaf c.xyz with Tag 5. A later tag a\d reuses folder a.
            pathParts = Split(HaloMap.tag(i).filePath, "\")

            Paths = Table
            pathNode = treTagInfo.Nodes.Item(0)
            For j As Integer = 0 To pathParts.Length - 1
                If j = pathParts.Length - 1 Then
                    nodeText = pathParts(j) & "." & HaloMap.tag(i).tagClass
                    nodeTag = i
                Else
                    nodeText = pathParts(j)
                    nodeTag = -1
                End If

                ' The Hashtable lookup is case-sensitive. The child is located again by text
                ' rather than by position because a sorted tree may not keep the new node last.
                If Paths.ContainsKey(nodeText) = False Then
                    pathNode.Nodes.Add(NewFolderNode(nodeText, nodeTag))
                    Paths.Add(nodeText, New Hashtable)
                End If

                pathNode = FindPathNode(nodeText, pathNode)
                Paths = Paths(nodeText)
            Next j
        Next i
    End Function

    Public Function NewFolderNode(path As String, tag As Integer)
        Dim folderNode As New Windows.Forms.TreeNode
        folderNode.Tag = tag
        folderNode.Text = path
        Return folderNode
    End Function

    Public Function FindPathNode(path As String, curNode As Windows.Forms.TreeNode)
        ' The search covers direct children only and returns the first whose Text matches the
        ' given path.
        For curPathNode As Integer = 0 To curNode.Nodes.Count
            If curNode.Nodes.Item(curPathNode).Text = path Then
                Return curNode.Nodes.Item(curPathNode)
            End If
        Next
        Return Nothing
    End Function

    Public Function NewTagClassNode(tagClass As String)
        Dim TagClassNode As New Windows.Forms.TreeNode
        TagClassNode.Tag = -1
        TagClassNode.Text = "[" & tagClass & "] " & GetTagDescription(tagClass)
        ' Tag indices run from 1 to tagCount, and each tag of this class adds one child whose Tag
        ' is that index.
        For pathcount As Integer = 1 To HaloMap.tagCount
            If HaloMap.tag(pathcount).tagClass = tagClass Then
                TagClassNode.Nodes.Add(NewPathClassNode(HaloMap.tag(pathcount).filePath, pathcount))
            End If
        Next
        Return TagClassNode
    End Function

    Public Function NewPathClassNode(filePath As String, tag As Integer)
        Dim TagPathNode As New Windows.Forms.TreeNode
        TagPathNode.Tag = tag
        TagPathNode.Text = filePath
        Return TagPathNode
    End Function
#End Region
End Class
