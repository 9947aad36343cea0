Imports System.Reflection

''' <summary>
''' Shows a MainForm for each test, in a folder of its own. Message boxes are modal and would block
''' under Xvfb: a timer closes every open form other than the MainForm and keeps its caption.
''' </summary>
Public MustInherit Class FormTest
    Protected form As MainForm
    Protected folder As String
    Protected map As TestMap
    Protected captions As List(Of String)
    Private WithEvents closer As Timer

    <SetUp>
    Public Sub ShowForm()
        folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        captions = New List(Of String)
        form = New MainForm()
        form.Show()
        closer = New Timer With {.Interval = 50, .Enabled = True}
    End Sub

    <TearDown>
    Public Sub CloseForm()
        closer.Dispose()
        form.Dispose()
        Directory.Delete(folder, True)
    End Sub

    Private Sub closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles closer.Tick
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If open IsNot form Then
                captions.Add(open.Text)
                open.Close()
            End If
        Next
    End Sub

    Protected ReadOnly Property MapFile As String
        Get
            Return Path.Combine(folder, "test.map")
        End Get
    End Property

    ''' <summary>
    ''' Opens a new test map as File > Open Map does once its dialog has given the file.
    ''' </summary>
    Protected Sub OpenMap(ByVal version As Integer, Optional ByVal address As Integer = TestMap.Halo1Address)
        map = New TestMap(version, address)
        map.Save(MapFile)
        form.HaloMap.mapSelection = MapFile
        form.allTagsSelected = New Integer(0) {}
        form.reloaded = True
        form.OpenMap()
    End Sub

    ''' <summary>
    ''' Selects tag n in the tree, under its class node, as a click on it does.
    ''' </summary>
    Protected Sub SelectTag(ByVal n As Integer)
        For Each classNode As TreeNode In form.treTagInfo.Nodes(0).Nodes
            For Each node As TreeNode In classNode.Nodes
                If node.Tag = n Then form.treTagInfo.SelectedNode = node
            Next
        Next
    End Sub

    Protected Shared Sub Click(ByVal control As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Drags the left button over a box from character first to character last, handing its WndProc
    ''' the button-down, mouse-move and button-up messages a mouse sends.
    ''' </summary>
    Protected Shared Sub Drag(ByVal box As TextBoxBase, ByVal first As Integer, ByVal last As Integer)
        For Each kind As Integer In {&H201, &H200, &H202}
            Dim at As Point = box.GetPositionFromCharIndex(If(kind = &H201, first, last))
            Dim m As Message = Message.Create(box.Handle, kind, New IntPtr(1), New IntPtr((at.Y + 2) << 16 Or (at.X + 1)))
            GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {m})
        Next
    End Sub

    Protected Function ReadInt(ByVal offset As Integer) As Integer
        Using r As New BinaryReader(File.OpenRead(MapFile))
            r.BaseStream.Position = offset
            Return r.ReadInt32()
        End Using
    End Function
End Class
