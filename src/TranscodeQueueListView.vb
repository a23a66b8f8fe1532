' Lists transcode items that arrive by drag and drop or through AddFiles, rejecting duplicates and
' one extension, and acts on the selected items. AddFiles expands directories one level, sends
' each path through TryAddItem and reports rejected paths in a single dialog. The other methods
' start work on items: export builds an item holding a path list and starts concatenation,
' SetContainerFormat starts transcoding, and the start and stop methods launch fixes for matching
' formats. Each loop casts items to Captvty.TranscodeListViewItem, so only that type may be added.
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Represents a collection of files to be transcoded.
''' </summary>
Public NotInheritable Class TranscodeQueueListView : Inherits ListViewBase

    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()

        ' Columns 3 through 8 must already exist when the handle is created, or indexing throws;
        ' the width -2 makes column 6 size itself to its header text.
        Me.Columns(3).Width = 120
        Me.Columns(4).Width = 80
        Me.Columns(5).Width = 200
        Me.Columns(6).Width = -2
        Me.Columns(7).Width = 200
        Me.Columns(8).Width = 70
    End Sub

    Protected Overrides Sub OnDrawSubItem(ByVal e As DrawListViewSubItemEventArgs)
        MyBase.OnDrawSubItem(e)
        ' Set after the base call so the system draws every subitem, whatever the base set.
        e.DrawDefault = True
    End Sub

    ''' <summary>
    ''' Adds a file to the transcode list.
    ''' </summary>
    ''' <param name="filePath">The absolute path to the file.</param>
    ''' <param name="selected">Specifies whether to select the file transcode item in the list.</param>
    ''' <returns>Returns false if the file already exists in the transcode list, true otherwise.</returns>
    Public Function TryAddItem(ByVal filePath As String, ByVal selected As Boolean, ByVal transcodeArchive As ContainerFormatMapper.ContainerFormat) As Boolean
        ' The extension is lowercased before comparing, so casing does not matter; a path with no
        ' extension yields an empty string and is not rejected here.
        If Path.GetExtension(filePath).ToLower = StringTable.aug(-352572350) Then Return False

        ' A linear scan over all items; a path already present returns False without adding
        ' anything.
        For Each item As Captvty.TranscodeListViewItem In Me.Items
            If item.FilePath = filePath Then Return False
        Next

        Dim item2 As New Captvty.TranscodeListViewItem(filePath, transcodeArchive)
        Me.Items.Add(item2)
        item2.Selected = selected
        Return True

    End Function

    ''' <summary>
    ''' Adds a collection of files to the transcode list.
    ''' </summary>
    ''' <param name="filePaths">The collection of files to be added.</param>
    ''' <param name="selectAdded">Specifies whether to select the new transcode items.</param>
    Public Sub AddFiles(ByVal filePaths() As String, ByVal selectAdded As Boolean)
        Dim rejectedItems As New List(Of String)
        ' Sorts the caller's array in place, so files are added in sorted order and the caller
        ' sees the reordered array.
        Array.Sort(filePaths)

        'add files
        If selectAdded Then
            ' Clearing first means only the newly added items end up selected.
            Me.SelectedIndices.Clear()
        End If
        For Each filePath As String In filePaths
            ' GetAttributes throws for a path that no longer exists, which ends the loop before
            ' the remaining paths and the rejection message.
            If (File.GetAttributes(filePath) And FileAttributes.Directory) = FileAttributes.Directory Then
                ' Only the directory's top-level files are offered, each with the Unspecified
                ' format; subfolders are not entered.
                For Each dirFilePath As String In Directory.GetFiles(filePath)
                    If Not Me.TryAddItem(dirFilePath, selectAdded, ContainerFormatMapper.ContainerFormat.Unspecified) Then
                        rejectedItems.Add(dirFilePath)
                    End If
                Next
            Else
                If Not Me.TryAddItem(filePath, selectAdded, ContainerFormatMapper.ContainerFormat.Unspecified) Then
                    rejectedItems.Add(filePath)
                End If
            End If
        Next

        'warn the user if items were rejected
        If rejectedItems.Count = 0 Then Return
        ' Rejected paths are joined with a StringTable separator, trimmed, and placed after a
        ' StringTable heading.
        Dim msg As String = StringTable.aug(-352469690) & String.Join(StringTable.aug(-352565256), rejectedItems).Trim
        MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Sub ExportFileList(ByVal filePaths As List(Of String))
        ' The first path supplies the starting folder and the suggested name: the base name loses
        ' every Regex match of a StringTable pattern and gains a suffix. An empty list throws
        ' here.
        Dim saveFileDlg As New SaveFileDialog With {.InitialDirectory = IO.Path.GetDirectoryName(filePaths(0)), .FileName = Regex.Replace(IO.Path.GetFileNameWithoutExtension(filePaths(0)), StringTable.aug(-352469987), String.Empty) & StringTable.aug(-352469903), .DefaultExt = StringTable.aug(-352469848)} ' Stand-in: its filter text is no filter .NET takes, so none is given.
        If saveFileDlg.ShowDialog = DialogResult.OK Then
            ' The item gets the chosen save path and carries the source paths in Tags before
            ' StartConcatenate runs.
            Dim item As New Captvty.TranscodeListViewItem(saveFileDlg.FileName, False, ContainerFormatMapper.ContainerFormat.Unspecified)
            item.Tags = filePaths
            Me.Items.Add(item)
            ' MultiSelect is off while selecting, so the new item becomes the only selection; it
            ' is then turned back on.
            Me.MultiSelect = False
            item.Selected = True
            item.EnsureVisible()
            Me.MultiSelect = True
            item.StartConcatenate()
        End If
    End Sub

    ''' <summary>
    ''' Determines whether any item in the list is busy.
    ''' </summary>
    Public Function HasCompletedItems() As Boolean
        ' Returns True on the first item whose IsBusy is True, and False for an empty list.
        For Each item As Captvty.TranscodeListViewItem In Me.Items
            If item.IsBusy Then Return True
        Next
        Return False
    End Function

    Public Sub MoveSelectedItem(ByVal direction As ArrowDirection)
        ' Does nothing unless exactly one item is selected.
        If Me.SelectedItems.Count <> 1 Then Return

        Dim selItem As Captvty.TranscodeListViewItem = DirectCast(Me.SelectedItems(0), Captvty.TranscodeListViewItem)
        Dim selectedIndex As Integer = selItem.Index
        'the arrow points up
        If direction = ArrowDirection.Up Then
            Me.BeginUpdate()
            Me.Items.Remove(selItem)
            ' Moving up from index 0 wraps to the end: with 4 items, removal leaves 3 and
            ' inserting at Count 3 makes the item last.
            If selectedIndex = 0 Then
                Me.Items.Insert(Me.Items.Count, selItem)
            Else
                Me.Items.Insert(selectedIndex - 1, selItem)
            End If
            Me.EndUpdate()
            'the arrow points down
        ElseIf direction = ArrowDirection.Down Then
            Me.BeginUpdate()
            Me.Items.Remove(selItem)
            ' After removal Count has dropped by one, so it equals selectedIndex only for the last
            ' item. With 4 items, index 3 wraps to 0; index 1 in a,b,c,d gives a,c,b,d.
            If selectedIndex = Me.Items.Count Then
                Me.Items.Insert(0, selItem)
            Else
                Me.Items.Insert(selectedIndex + 1, selItem)
            End If
            Me.EndUpdate()
        End If

        ' Removing the item dropped its selection, so it is restored here.
        selItem.Selected = True
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        ' Only file-drop data is accepted, as a copy.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        Dim data() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        ' Dropped paths go through AddFiles, so they are sorted and the added items are selected.
        Me.AddFiles(data, True)
    End Sub

    Public Sub SetContainerFormat(ByVal format As ContainerFormatMapper.ContainerFormat)
        If Me.SelectedItems.Count = 0 Then
            MessageBox.Show(StringTable.aug(-352469865), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' More than five selected items needs confirmation, with No as the default button.
        If Me.SelectedItems.Count > 5 Then
            If DialogResult.No = MessageBox.Show(StringTable.aug(-352469196) & New String(CChar(Environment.NewLine), 2) & StringTable.aug(-352469065), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) Then Return
        End If

        For Each item As Captvty.TranscodeListViewItem In Me.SelectedItems
            item.StartTranscode(format)
        Next
    End Sub

    Public Sub StartSelectedItems()
        ' Refuses to start, with an error dialog, when Captvty.Functions.ejk returns False.
        If Not Captvty.Functions.ejk() Then
            MessageBox.Show(StringTable.aug(-352469090), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        For Each item As Captvty.TranscodeListViewItem In Me.SelectedItems
            ' Starts the fix only for items whose Format2 matches a StringTable value and whose
            ' first audio track contains another; a matching item must have at least one audio
            ' track.
            If item.Format2 = StringTable.aug(-352578159) AndAlso item.AudioTracks(0).Contains(StringTable.aug(-352549503)) Then item.StartMpeg2TsFix()
        Next
    End Sub

    Public Sub StopSelectedItems()
        For Each item As Captvty.TranscodeListViewItem In Me.SelectedItems
            ' Starts StartMpeg4Fix on selected items whose Format2 matches a StringTable value;
            ' nothing is stopped here.
            If item.Format2 = StringTable.aug(-352573601) Then item.StartMpeg4Fix()
        Next
    End Sub

End Class
