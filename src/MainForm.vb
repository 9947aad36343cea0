' The MainForm class holds the program's main window: its controls, its menus, and a large set of
' public fields that other code reads and writes as shared state. When the form is built, the
' field initializers run first and create the dialogs, the title text and the Sound object. The
' constructor then calls InitializeComponent, which creates and places the controls. Until that
' call returns, the WithEvents control fields are Nothing. Dispose releases the designer's
' components container and then lets the base Form release its window and child controls.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The disposing flag is True only for an explicit Dispose call. On the finalizer path it
        ' is False, and then managed objects may already be finalized, so the container is left
        ' alone. The null check covers a form whose components container was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call comes after the container is released, so the form's own handle and child
        ' controls go last. Leaving this call out would leave the form's window resources
        ' unreleased.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field wires its Handles-clause event handlers when it is assigned. Replacing
    ''' a control through one of these fields moves those handlers to the new object and detaches
    ''' them from the old one.
    ''' </summary>
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabMetaEditor As System.Windows.Forms.TabPage
    Friend WithEvents pnlMetaEditor As System.Windows.Forms.Panel
    Friend WithEvents TabDependencies As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents cmbSwapTagClass As System.Windows.Forms.ComboBox
    Friend WithEvents butSwapDependency As System.Windows.Forms.Button
    Friend WithEvents cmbSwapDependency As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents RadLoneIDs As System.Windows.Forms.RadioButton
    Friend WithEvents RadReflexives As System.Windows.Forms.RadioButton
    Friend WithEvents RadDependencies As System.Windows.Forms.RadioButton
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents lstDependencies As System.Windows.Forms.ListView
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtFilePath As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents cmbTagClass As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents cbxRecursive As System.Windows.Forms.CheckBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtTagOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtIdentifier As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents treTagInfo As System.Windows.Forms.TreeView
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' This is a ToolStripStatusLabel, so it lives in a strip's Items collection and not in a
    ''' Controls collection.
    ''' </summary>
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenMapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblSecondaryMagic As System.Windows.Forms.Label
    Friend WithEvents lblPrimaryMagic As System.Windows.Forms.Label
    Friend WithEvents lblInternalName As System.Windows.Forms.Label
    Friend WithEvents lblIndexOffset As System.Windows.Forms.Label
    Friend WithEvents lblDecompressedSize As System.Windows.Forms.Label
    Friend WithEvents lblSig As System.Windows.Forms.Label
    Friend WithEvents lblNumOfTags As System.Windows.Forms.Label
    Friend WithEvents lblBuildString As System.Windows.Forms.Label
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FixSignatureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblTagNum As System.Windows.Forms.Label
    Friend WithEvents lblMetaSize As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DependencyContx As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents GotoTagToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NullOutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents ApplyPPFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreatePPFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BSPViewerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlHexEditor As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents rtbHex As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbUnicode As System.Windows.Forms.RichTextBox
    Friend WithEvents lblOffsetInMeta As System.Windows.Forms.Label
    Friend WithEvents lblOffsetInMap As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label

    ''' <summary>
    ''' These three dialogs are created once per form and reused. Any property set on one use, such
    ''' as a filter or a starting folder, is still in place the next time the dialog opens.
    ''' </summary>
    Dim OFD As New OpenFileDialog
    Dim SFD As New SaveFileDialog
    Dim FBD As New FolderBrowserDialog
    Dim ProgName As String = "Project X - v0.3b0.2 - SampleAuthor"
    Dim AuthorString As String = "SampleAuthor"
    ''' <summary>
    ''' The MarshalAs attribute only affects how the field is marshaled across interop. Managed code
    ''' can still assign an array of any length here, and the field is Nothing until it is assigned.
    ''' </summary>
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
    Public decodedChunk() As Byte
    Public ReleaseType As String = "FR"
    Public CloseMainForm As Boolean = False
    Public RunOnce As Boolean = False
    ''' <summary>
    ''' This field has the same name as the qualifier used in its type. Inside this class, the bare
    ''' name HaloMap refers to the field.
    ''' </summary>
    Public HaloMap As HaloMap.HaloMapStructure

#Region "Meta Offsets"
    ''' <summary>
    ''' Numeric fields with no initializer, such as this one and curPosition, start at zero.
    ''' </summary>
    Public intMetaOffset As Integer
    Public strMethod As String

    Public curPosition As Integer

    Public PluginLoaded As Boolean = False

    Public clickedDepend As Boolean = True
    Public reloaded As Boolean = False

    ''' <summary>
    ''' These values are the starting plugin dimensions until other code replaces them.
    ''' </summary>
    Public LastPluginWidth As Integer = 366
    Public LastPluginHeight As Integer = 501
#End Region

    Public t3hMagic As Long = 0
    ''' <summary>
    ''' Assigning Nothing to an IntPtr gives IntPtr.Zero and not a null reference, so comparisons
    ''' should be made against IntPtr.Zero.
    ''' </summary>
    Public ptr As IntPtr = Nothing
    Public b As Bitmap
    ''' <summary>
    ''' Arrays declared without a size are Nothing until they are assigned or given a size with
    ''' ReDim. Reading Length or an element before that throws NullReferenceException. The same
    ''' applies to RecentFiles, RecentFilesMenu, SearchResults and the other unsized arrays below.
    ''' </summary>
    Public curOpenMeta() As String
    Public changesMade As Boolean = False
    Public RecentFiles() As String
    ''' <summary>
    ''' This uses the older MenuItem type, not ToolStripMenuItem, so these entries cannot be added
    ''' directly to the ToolStrip-based MenuStrip1.
    ''' </summary>
    Public RecentFilesMenu() As MenuItem
    Public SearchResults() As Integer

    Public ClickSigFix As Boolean = False
    Public ClickCompress As Boolean = False

    Public DependencyScEnabled As Boolean = True
    Public RawDataScEnabled As Boolean = True
    Public MapViewerScEnabled As Boolean = True
    Public HexEditScEnabled As Boolean = True


    Public SortTagsBy As String = "TagClass"

    Public prevExtractedTag() As String

    Public curBytes() As Byte
    Public curHexColor As Integer
    Public prevHexPos As Integer
    Public prevHexPosLen As Integer
    Public prevUnicodePos As Integer
    Public prevUnicodePosLen As Integer
    ''' <summary>
    ''' POS starts at 1, while the other hex-position fields start at zero. Code that compares or
    ''' resets them should keep that difference.
    ''' </summary>
    Public POS As Integer = 1
    Public allTagsSelected() As Integer
    Public allTagsSelectedPOS As Integer
    Public pointersClick As Boolean = False
    Public prevTagsSelectedPOS As Integer = 0
    Public searchPos As Integer = 0
    Public Alphabetical As Boolean = True

#Region "Meta Editor Variables"
    ''' <summary>
    ''' DependType starts at 1, not the default zero.
    ''' </summary>
    Public DependType As Integer = 1


    ''' <summary>
    ''' The library is loaded the first time the function is called, not when the form loads. If
    ''' zPPF.dll cannot be found, the call throws DllNotFoundException at that point. A VB Declare
    ''' with no Ansi, Unicode or Auto modifier marshals its String arguments as ANSI.
    ''' </summary>
    Public Declare Function PPF Lib "zPPF.dll" (ByVal runType As Integer, ByVal origFile As String, ByVal modFile As String, ByVal ppfFile As String, ByVal description As String) As Integer

#End Region

    Public bitm As bitmaps

#Region "Plugin Information Declarations"

    Public bitmPosition As Integer
    Public mode As Models

    ''' <summary>
    ''' This SoundTag is created by a field initializer, so it exists before InitializeComponent
    ''' runs and before any control is available.
    ''' </summary>
    Public Sound As New SoundTag

    Public SoundChunk As Short
    ''' <summary>
    ''' H2DependancyCount starts at 1, not zero.
    ''' </summary>
    Public H2DependancyCount As Integer = 1
#End Region

    ''' <summary>
    ''' plugin_struct is Nothing until it is assigned, so any loop over it needs a null check or
    ''' must run after it is filled.
    ''' </summary>
    Public plugin_struct() As TAG_STRUCT

    ' Dependancy tab variables
    Public autoUpdate As Boolean = False

    ''' <summary>
    ''' With no initializer, this Boolean starts as False.
    ''' </summary>
    Public userDidIt As Boolean

    ''' <summary>
    ''' Before this body runs, Visual Basic runs every field initializer above, including the
    ''' dialogs, the strings and Sound. No control field may be used until InitializeComponent has
    ''' returned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
