' Copies a tag's meta out of the open map file into a raw .meta file and a companion .xml file,
' and writes such a pair back over a tag. Extraction reads the tag's words at its metaOffset,
' writes them unchanged, then sorts each word into an internal pointer (Reflexive), a reference to
' another tag (Dependency or LoneID), or plain data. In recursive mode the XML just written is
' loaded again and each referenced tag is extracted depth-first into a folder tree that mirrors
' the tag paths, with prevExtractedTag recording what is already done. Injection reverses this:
' every recorded location is patched with a pointer rebased on the target tag, or with the
' identifier found by class and path, before the bytes overwrite the tag's meta in the map.
Imports System.IO
Imports System.Xml

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Extraction Junk"
    ''' <summary>
    ''' Entry point for the extract command. It picks a single output file or an output folder
    ''' depending on cbxRecursive, opens the map file, and hands the stream to ExtractMeta.
    ''' </summary>
    Public Function StartExtractMeta()
        ' Tag indices start at 1, as the lookup loops below show, so a value under 1 means no tag
        ' is selected.
        If curPosition < 1 Then MsgBox("You must select a tag to start from", MsgBoxStyle.Information, "Extract Meta") : Exit Function
        Dim filePath As String
        ' Keeps only the part of the tag path after the last backslash. A path with no backslash
        ' gives LastIndexOf -1, so the whole path is kept.
        Dim fileName As String = HaloMap.tag(curPosition).filePath.Substring(HaloMap.tag(curPosition).filePath.LastIndexOf("\") + 1)
        Dim strExt As String = HaloMap.tag(curPosition).tagClass
        ' Some class names are replaced so that they can be part of a file name; '<' and '>' are
        ' not allowed in Windows file names.
        If strExt = "<fx>" Then strExt = "-fx-"
        If strExt = "sfx+" Then strExt = "sfx-"
        If cbxRecursive.Checked = False Then
            SFD.Title = "Save Meta"
            SFD.FileName = fileName & "." & strExt & ".meta"
            SFD.Filter = "Binary Metadata|*.meta|All Files|*.*"
            Dim DResult As DialogResult = SFD.ShowDialog
            If DResult = Windows.Forms.DialogResult.Cancel Then Exit Function
            If SFD.FileName = "" Then Exit Function
            filePath = SFD.FileName
            Dim FS As FileStream
            Dim BR As BinaryReader
            ' The map is opened for both reading and writing. ExtractMeta reads from this same
            ' stream and passes it on through every recursive call.
            FS = New FileStream(HaloMap.mapSelection, FileMode.Open)
            BR = New BinaryReader(FS)
            StatusLabel.Text = "Status: Extracting Meta"
            Application.DoEvents()
            Try
                Call ExtractMeta(curPosition, filePath, fileName, False, FS, False)
                StatusLabel.Text = "Status:"
            Finally
                FS.Close() : FS = Nothing
                BR.Close() : BR = Nothing
            End Try
            MsgBox("Done Writing Meta", MsgBoxStyle.Information, "Extract Meta")
        End If
        If cbxRecursive.Checked = True Then
            FBD.Description = "Save Meta Recursively"
            Dim DResult As DialogResult = FBD.ShowDialog
            If DResult = Windows.Forms.DialogResult.Cancel Then Exit Function
            If FBD.SelectedPath = "" Then Exit Function
            filePath = FBD.SelectedPath
            ' In recursive mode the dialog supplies only a folder, so the extension is built here.
            ' The non-recursive branch takes its full path from the save dialog instead.
            fileName = fileName & "." & strExt & ".meta"
            Dim FS As FileStream
            Dim BR As BinaryReader
            FS = New FileStream(HaloMap.mapSelection, FileMode.Open)
            BR = New BinaryReader(FS)
            StatusLabel.Text = "Status: Extracting Meta"
            Application.DoEvents()
            ' Starts the visited list with the tag itself and one empty slot. That slot is filled
            ' and the list grown at each recursive step.
            ReDim prevExtractedTag(0)
            ' Keys take the form "path.class" with the raw class name, the same form that
            ' ExtractMeta builds before calling RecursiveDuplicate.
            prevExtractedTag(0) = HaloMap.tag(curPosition).filePath & "." & HaloMap.tag(curPosition).tagClass
            ReDim Preserve prevExtractedTag(1)
            Try
                Call ExtractMeta(curPosition, filePath, fileName, True, FS, False)
                StatusLabel.Text = "Status:"
            Finally
                FS.Close() : FS = Nothing
                BR.Close() : BR = Nothing
            End Try
            MsgBox("Done Writing Meta", MsgBoxStyle.Information, "Extract Meta Recursively")
        End If
    End Function
    ''' <summary>
    ''' Writes the tag at curPos as raw words plus an XML map of its pointers and tag references.
    ''' When recursive is set it then calls itself for each referenced tag not yet listed in
    ''' prevExtractedTag. savedFile is the chosen file in single mode and the root folder otherwise.
    ''' </summary>
    Public Function ExtractMeta(ByVal curPos As Integer, ByVal savedFile As String, ByVal tagFileName As String, ByVal recursive As Boolean, ByVal FS As FileStream, ByVal batchExtract As Boolean)
        Dim MetaArray() As String
        Dim BR As New BinaryReader(FS)
        BR.BaseStream.Position = HaloMap.tag(curPos).metaOffset
        Dim BW As BinaryWriter
        ' Meta is handled as 32-bit words. For example, a metaSize of 100 bytes gives 25 words,
        ' indices 0 to 24.
        Dim tagSize As Long = HaloMap.tag(curPos).metaSize / 4
        ReDim MetaArray(tagSize - 1)
        Dim fileOffset As Long
        Dim xmlWriter As XmlTextWriter
        Dim savedLocation As String
        Dim classText As String
        ' For the selected tag, and when the length of curOpenMeta matches the compared value, the
        ' words already held in curOpenMeta are used instead of being read from the map.
        If curPos = curPosition And curOpenMeta.Length = tagSize - 1 Then
            For ints As Integer = 0 To tagSize - 1
                MetaArray(ints) = curOpenMeta(ints)
            Next
        Else
            For ints As Integer = 0 To tagSize - 1
                MetaArray(ints) = BR.ReadInt32
            Next
        End If
        If recursive = False And batchExtract = False Then
            savedLocation = savedFile
        Else
            ' Rebuilds the tag's folder under savedFile. For example, "objects\weapons\rifle"
            ' gives the locator "\objects\weapons"; the leading backslash is removed, and the file
            ' goes to savedFile\objects\weapons\ plus tagFileName.
            Dim tagPath() As String = Split(HaloMap.tag(curPos).filePath, "\")
            Dim locator As String
            For i = LBound(tagPath) To UBound(tagPath) - 1
                locator = locator & "\" & tagPath(i)
            Next
            Dim rootPath As String
            Dim midPath As String
            ' A path without a backslash splits into a single piece equal to the whole path, so
            ' the file goes straight into the root folder.
            If tagPath(0) = HaloMap.tag(curPos).filePath Then
                rootPath = savedFile
            Else
                locator = locator.Remove(0, 1)
                midPath = Replace(locator & "\", "\\", "\")
                rootPath = savedFile & "\" & midPath
            End If
            savedLocation = rootPath & "\" & tagFileName
            ' The output is skipped unless the resolved path stays inside the chosen root folder.
            If Not IsUnderFolder(savedFile, savedLocation) Then Exit Function
            If Directory.Exists(rootPath) = False Then
                MkDir(rootPath)
            End If
        End If
        ' Collapses the doubled separator left by adding a trailing "\" to midPath and then
        ' another "\" before the file name.
        savedLocation = Replace(savedLocation, "\\", "\")
        Try
            BW = New BinaryWriter(New FileStream(savedLocation, FileMode.Create))
            For index = 0 To MetaArray.Length - 1
                ' Each word is written as a 4-byte little-endian integer, so the .meta file is
                ' byte-for-byte the tag's meta.
                BW.Write(CInt(MetaArray(index)))
            Next
            BW.Close()
            BW = Nothing
            ' The XML file sits beside the .meta file under the same name plus ".xml". InjectMeta
            ' looks for exactly this name.
            xmlWriter = New XmlTextWriter(savedLocation & ".xml", Nothing)
            xmlWriter.Formatting = Formatting.Indented
            xmlWriter.WriteStartDocument()
            xmlWriter.WriteComment("Meta Extracted With Project X")
            xmlWriter.WriteStartElement("Data")
            xmlWriter.WriteElementString("MapName", HaloMap.mapName)
            xmlWriter.WriteElementString("MapVersion", HaloMap.version)
            ' Version 8 maps record one class; any other version records three class fields.
            If HaloMap.version = 8 Then
                xmlWriter.WriteElementString("TagClass", HaloMap.tag(curPos).tagClass)
            Else
                xmlWriter.WriteElementString("TagClass1", HaloMap.tag(curPos).tagClass)
                xmlWriter.WriteElementString("TagClass2", HaloMap.tag(curPos).tagClass2)
                xmlWriter.WriteElementString("TagClass3", HaloMap.tag(curPos).tagClass3)
            End If
            xmlWriter.WriteElementString("Filename", HaloMap.tag(curPos).filePath)
            ' Each nonzero word is tested. If it lands inside this tag's own meta once mapMagic is
            ' subtracted, it is recorded as a Reflexive. Otherwise, if it is a known tag ID, it is
            ' recorded as a reference.
            For index = 0 To MetaArray.Length - 1 '--> Dependency test
                If HaloMap.version = 8 Then
                    If MetaArray(index) <> 0 And MetaArray(index) <> -1 And MetaArray(index) <> -892679478 Then                  'Metas are arrays of signed longs.
                        ' Turns the stored pointer into a file offset. For example, 0x40440100
                        ' minus a mapMagic of 0x40000000 gives 0x440100.
                        fileOffset = MetaArray(index) - HaloMap.mapMagic 'Because data can very easily be very large, conversion to sign magnitude is needed
                        If FindIfOffset(MetaArray(index)) = True Then
                            ' Both ends of the range are inclusive, so a pointer to the byte just
                            ' past the meta still counts as internal.
                            If fileOffset >= HaloMap.tag(curPos).metaOffset And fileOffset <= HaloMap.tag(curPos).metaOffset + HaloMap.tag(curPos).metaSize Then
                                xmlWriter.WriteStartElement("Reflexive")
                                xmlWriter.WriteElementString("Location", "0x" & Hex(index * 4))
                                ' The offset is stored relative to the tag's start, so injection
                                ' can rebase it onto a tag at another offset.
                                Dim translation As Integer = fileOffset - HaloMap.tag(curPos).metaOffset
                                xmlWriter.WriteElementString("Translation", "0x" & Hex(translation))
                                ' The chunk count is the word just before the pointer; the first word
                                ' has none before it, so "0" is written.
                                xmlWriter.WriteElementString("ChunkCount", If(index > 0, MetaArray(index - 1), "0"))
                                xmlWriter.WriteEndElement()
                            End If
                        Else
                            If IsIDPresent(MetaArray(index)) Then
                                If index > 0 Then
                                    ' In version 8 the word just before an ID is read as a class
                                    ' name. If HaloMap.IsTag accepts it, the reference is a
                                    ' Dependency; otherwise it is a LoneID.
                                    classText = ConvertToString(MetaArray(index - 1))
                                Else
                                    classText = 0                   ' Terrible work Around.
                                End If
                                If HaloMap.IsTag(classText) Then
                                    xmlWriter.WriteStartElement("Dependency")
                                    xmlWriter.WriteElementString("Location", "0x" & Hex(index * 4))
                                    ' LocateID maps the ID back to a tag index, so the XML stores
                                    ' the class and path instead of the ID. At injection the ID is
                                    ' looked up again in the target map.
                                    xmlWriter.WriteElementString("Tagclass", HaloMap.tag(LocateID(MetaArray(index))).tagClass)
                                    xmlWriter.WriteElementString("Filename", HaloMap.tag(LocateID(MetaArray(index))).filePath)
                                    xmlWriter.WriteEndElement()
                                Else
                                    xmlWriter.WriteStartElement("LoneID")
                                    xmlWriter.WriteElementString("Location", "0x" & Hex(index * 4))
                                    xmlWriter.WriteElementString("Tagclass", HaloMap.tag(LocateID(MetaArray(index))).tagClass)
                                    xmlWriter.WriteElementString("Filename", HaloMap.tag(LocateID(MetaArray(index))).filePath)
                                    xmlWriter.WriteEndElement()
                                End If
                            End If
                        End If
                    End If
                Else
                    If MetaArray(index) <> 0 And MetaArray(index) <> -1 And MetaArray(index) <> -892679478 Then                  'Metas are arrays of signed longs.
                        fileOffset = MetaArray(index) - HaloMap.mapMagic 'Because data can very easily be very large, conversion to sign magnitude is needed
                        If FindIfOffset(MetaArray(index)) = True Then
                            If fileOffset >= HaloMap.tag(curPos).metaOffset And fileOffset <= HaloMap.tag(curPos).metaOffset + HaloMap.tag(curPos).metaSize Then
                                xmlWriter.WriteStartElement("Reflexive")
                                xmlWriter.WriteElementString("Location", "0x" & Hex(index * 4))
                                Dim translation As Integer = fileOffset - HaloMap.tag(curPos).metaOffset
                                xmlWriter.WriteElementString("Translation", "0x" & Hex(translation))
                                xmlWriter.WriteElementString("ChunkCount", If(index > 0, MetaArray(index - 1), "0"))
                                xmlWriter.WriteEndElement()
                            End If
                        Else
                            If IsIDPresent(MetaArray(index)) Then
                                ' In other versions the class is taken from three words before the
                                ' ID. Words at indices 0 to 2 have no such word, so "0" is used.
                                classText = If(index >= 3, MetaArray(index - 3), "0")
                                If HaloMap.IsTag(ConvertToString(classText)) Then
                                    xmlWriter.WriteStartElement("Dependency")
                                    xmlWriter.WriteElementString("Location", "0x" & Hex(index * 4))
                                    xmlWriter.WriteElementString("Tagclass", HaloMap.tag(LocateID(MetaArray(index))).tagClass)
                                    xmlWriter.WriteElementString("Filename", HaloMap.tag(LocateID(MetaArray(index))).filePath)
                                    xmlWriter.WriteEndElement()
                                Else
                                    xmlWriter.WriteStartElement("LoneID")
                                    xmlWriter.WriteElementString("Location", "0x" & Hex(index * 4))
                                    xmlWriter.WriteElementString("Tagclass", HaloMap.tag(LocateID(MetaArray(index))).tagClass)
                                    xmlWriter.WriteElementString("Filename", HaloMap.tag(LocateID(MetaArray(index))).filePath)
                                    xmlWriter.WriteEndElement()
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' Child order inside each element (Location, then Tagclass, then Filename) is relied
            ' on by ChildNodes(1) and ChildNodes(2) in the recursive pass and in InjectMeta.
            xmlWriter.WriteEndElement()
            xmlWriter.WriteEndDocument()
            xmlWriter.Close()
            xmlWriter = Nothing
        Finally
            ' An error while writing still closes both files; on success they are closed above.
            If BW IsNot Nothing Then BW.Close()
            If xmlWriter IsNot Nothing Then xmlWriter.Close()
        End Try
        If recursive = True Then
            Dim xmlReader As New XmlDocument
            ' The recursive pass reads the references back from the XML just written rather than
            ' from MetaArray.
            xmlReader.Load(savedLocation & ".xml")
            Dim xmlNodes As XmlNodeList = xmlReader.SelectNodes("/Data/*")
            For Each node As XmlNode In xmlNodes
                Application.DoEvents()
                If node.Name = "Dependency" Or node.Name = "LoneID" Then
                    Dim tagClass As String = node.ChildNodes(1).InnerText
                    Dim depFileName As String = node.ChildNodes(2).InnerText
                    If depFileName = "objects\bitmaps\reflection_maps\masterchief_armor" Then
                        MsgBox(depFileName & "." & tagClass)
                    End If
                    Dim foundLocation As Integer = LocateTagClassName(tagClass, depFileName)
                    ' LocateTagClassName returns -1 when no tag matches, and a valid index is 1 or
                    ' more. The duplicate check stops tags that refer to each other from recursing
                    ' without end.
                    If foundLocation > 0 And RecursiveDuplicate(depFileName & "." & tagClass) = False Then
                        ' The last slot of prevExtractedTag is always the empty one. It is filled
                        ' here and a new empty slot is added.
                        prevExtractedTag(prevExtractedTag.Length - 1) = depFileName & "." & tagClass
                        ReDim Preserve prevExtractedTag(prevExtractedTag.Length)
                        ' The name is built from the tag's own path and class, so it overrides the
                        ' tagFileName passed in for the child call.
                        tagFileName = HaloMap.tag(foundLocation).filePath.Substring(HaloMap.tag(foundLocation).filePath.LastIndexOf("\") + 1) & "." & HaloMap.tag(foundLocation).tagClass & ".meta"
                        ExtractMeta(foundLocation, savedFile, tagFileName, True, FS, False)
                    End If
                End If
            Next
            xmlReader = Nothing
        End If
    End Function
    ''' <summary>
    ''' Resolves both paths to full form before comparing. The trailing separator on the base keeps
    ''' "C:\out" from matching "C:\outside\x". An empty base is taken as the current directory, and
    ''' letter case is ignored.
    ''' </summary>
    Private Function IsUnderFolder(ByVal baseFolder As String, ByVal candidate As String) As Boolean
        If String.IsNullOrEmpty(baseFolder) Then baseFolder = "."
        Dim basePath As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim fullPath As String = Path.GetFullPath(candidate)
        Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>
    ''' Linear search over tags 1 to tagCount; the first tag matching both class and path wins.
    ''' </summary>
    Function LocateTagClassName(ByVal tagClass As String, ByVal fileName As String) As Integer
        For index As Integer = 1 To HaloMap.tagCount
            If HaloMap.tag(index).tagClass = tagClass And HaloMap.tag(index).filePath = fileName Then
                Return index
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Scans the whole list, including the empty last slot, which never equals a real key.
    ''' </summary>
    Function RecursiveDuplicate(ByVal strFilename As String) As Boolean
        Dim blnResult As Boolean = False
        For i = 0 To prevExtractedTag.Length - 1
            If prevExtractedTag(i) = strFilename Then blnResult = True
        Next
        Return blnResult
    End Function
#End Region

#Region "Injection Junk"
    ''' <summary>
    ''' Entry point for the inject command. It asks for a .meta file and writes it over the selected
    ''' tag. changesMade is set only when InjectMeta reports success.
    ''' </summary>
    Public Function StartInjectMeta()
        If curPosition < 1 Then MsgBox("You must select a tag to inject over", MsgBoxStyle.Information, "Inject Meta") : Exit Function
        OFD.Title = "Inject Meta"
        OFD.Filter = "Binary Metadata|*.meta|All Files|*.*"
        OFD.FileName = "*.meta"
        Dim DResult As DialogResult = OFD.ShowDialog
        If DResult = Windows.Forms.DialogResult.Cancel Then Exit Function
        StatusLabel.Text = "Status: Injecting Meta"
        Application.DoEvents()
        Dim result As Boolean = InjectMeta(curPosition, OFD.FileName)
        If result = True Then MsgBox("Done injecting meta", MsgBoxStyle.Information, "Inject Meta") : changesMade = True
        StatusLabel.Text = "Status:"
    End Function
    ''' <summary>
    ''' Loads the whole .meta file into memory and, if the matching .xml file exists, patches the
    ''' recorded locations. The bytes are then written at the tag's metaOffset, but only if they fit
    ''' within its metaSize.
    ''' </summary>
    Public Function InjectMeta(ByVal tag As Integer, ByVal fileName As String) As Boolean
        Dim BR As New BinaryReader(New FileStream(fileName, FileMode.Open))
        Dim FS As FileStream = Nothing
        Dim BW As BinaryWriter = Nothing
        Try
            FS = New FileStream(HaloMap.mapSelection, FileMode.Open)
            BW = New BinaryWriter(FS)
            ' The whole file is read in one call, so later patches are applied to this byte array
            ' before anything touches the map.
            Dim metaInBytes() As Byte = BR.ReadBytes(BR.BaseStream.Length)
            Dim success As Boolean
            If File.Exists(fileName & ".xml") Then
                Dim xmlReader As New XmlDocument
                Dim xmlNode As XmlNode
                Dim injectLocation As Integer                           'Location to inject in bytes to cast signed long to byte
                Dim translationOffset As Integer                        'Location from inside map in bytes to cast signed long to byte
                Dim strDependencyIdentifier As String                   'Dependency TagID
                Dim strDependencyFilename As String                     'Dependency Filename
                Dim strDependencyTagclass As String                     'Dependency Tag Class
                Dim pointerHex As String                                'Null string made for storing injection offsets
                xmlReader.Load(fileName & ".xml")
                For Each xmlNode In xmlReader.SelectNodes("/Data/*")
                    Select Case xmlNode.Name
                        Case "Reflexive"
                            ' Locations in the XML are byte offsets written as "0x" hex, for
                            ' example "0x1C" becomes 28.
                            injectLocation = HexToDec(xmlNode.ChildNodes(0).InnerText)
                            translationOffset = HexToDec(xmlNode.ChildNodes(1).InnerText)
                            ' Reverses extraction. For example, a target metaOffset of 0x500000
                            ' plus a Translation of 0x40 plus a mapMagic of 0x40000000 gives the
                            ' pointer 0x40500040.
                            pointerHex = Hex(Unsigned(HaloMap.tag(tag).metaOffset + translationOffset + HaloMap.mapMagic)).PadLeft(8, "0"c)
                            ' The hex string is padded to eight digits, so characters 7-8 are the low byte.
                            ' "1A2B3C4D" is stored as 4D 3C 2B 1A, the same little-endian order
                            ' BinaryWriter used at extraction.
                            metaInBytes(injectLocation) = Val("&H" & Mid(pointerHex, 7, 2))
                            metaInBytes(injectLocation + 1) = Val("&H" & Mid(pointerHex, 5, 2))
                            metaInBytes(injectLocation + 2) = Val("&H" & Mid(pointerHex, 3, 2))
                            metaInBytes(injectLocation + 3) = Val("&H" & Mid(pointerHex, 1, 2))
                        Case "Dependency", "LoneID"
                            injectLocation = HexToDec(xmlNode.ChildNodes(0).InnerText)
                            strDependencyTagclass = xmlNode.ChildNodes(1).InnerText
                            strDependencyFilename = xmlNode.ChildNodes(2).InnerText
                            ' When no tag matches, LocateIDByClassAndPath returns -1, and Hex(-1)
                            ' gives "FFFFFFFF", so all four bytes become FF.
                            strDependencyIdentifier = Hex(LocateIDByClassAndPath(strDependencyTagclass, strDependencyFilename)).PadLeft(8, "0"c)
                            metaInBytes(injectLocation) = Val("&H" & Mid(strDependencyIdentifier, 7, 2))
                            metaInBytes(injectLocation + 1) = Val("&H" & Mid(strDependencyIdentifier, 5, 2))
                            metaInBytes(injectLocation + 2) = Val("&H" & Mid(strDependencyIdentifier, 3, 2))
                            metaInBytes(injectLocation + 3) = Val("&H" & Mid(strDependencyIdentifier, 1, 2))
                    End Select
                Next
            End If
            ' Oversized meta is refused before any byte reaches the map.
            If metaInBytes.Length > HaloMap.tag(tag).metaSize Then 'Check if new data is bigger than allocated data.
                MsgBox("The meta being injected is bigger than the orriginal meta", MsgBoxStyle.Information, "Inject Meta")
                success = False
            Else
                Dim zeroByte As Byte = &H0
                BW.Seek(HaloMap.tag(tag).metaOffset, SeekOrigin.Begin)
                BW.Write(metaInBytes, 0, metaInBytes.Length)
                ' A shorter meta is followed by zero bytes up to metaSize, so no old data is left
                ' in the tag's space.
                If metaInBytes.Length < HaloMap.tag(tag).metaSize Then
                    For index As Integer = 1 To HaloMap.tag(tag).metaSize - metaInBytes.Length
                        BW.Write(zeroByte)
                    Next
                End If
                success = True
            End If
            Return success
        Finally
            If FS IsNot Nothing Then FS.Close() : FS = Nothing
            BR.Close() : BR = Nothing
            If BW IsNot Nothing Then BW.Close() : BW = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Expects a two-character prefix such as "0x", which is removed before parsing. For example,
    ''' "0x1A4" gives 420.
    ''' </summary>
    Function HexToDec(ByVal strHex As String) As Long
        strHex = strHex.Remove(0, 2)
        Return Convert.ToInt64(strHex, 16)
    End Function
    ''' <summary>
    ''' Returns the identifier of the first tag matching both class and path, or -1 when none does.
    ''' </summary>
    Function LocateIDByClassAndPath(ByVal strDependencyTagClass As String, ByVal strDependencyFilename As String) As Integer
        For index As Integer = 1 To HaloMap.tagCount
            If HaloMap.tag(index).tagClass = strDependencyTagClass And HaloMap.tag(index).filePath = strDependencyFilename Then
                Return HaloMap.tag(index).identifier
            End If
        Next
        Return -1
    End Function
#End Region

End Class
