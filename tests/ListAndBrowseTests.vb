''' <summary>
''' Drives the list's buttons, drag and drop, and the two browse buttons through the shown form,
''' answering each dialog from a timer started before the click. Each dialog test first cancels and
''' asserts that nothing changed, then accepts and asserts that the list or text box took the
''' choice. Items are compared as sorted texts, so the order the form adds them in does not matter.
''' Drawings come from chosen files, from a folder searched with its subfolders for .dwg files only,
''' and from dropped files matched on extension in any case.
''' </summary>
Public Class ListAndBrowseTests

  <Fact>
  Public Sub ClearEmptiesTheList()
    Using frmMain As Form1 = ShowForm1()
      frmMain.lvwDrawings.Items.Add("a.dwg")
      frmMain.btnClear.PerformClick()
      Assert.Empty(frmMain.lvwDrawings.Items)
    End Using
  End Sub

  <Fact>
  Public Sub AddFilesAddsTheChosenDrawings()
    Dim sDir As String = NewFolder()
    File.WriteAllText(sDir & "/a.dwg", "")
    File.WriteAllText(sDir & "/b.dwg", "")
    Using frmMain As Form1 = ShowForm1()
      ' Disposing the timer at End Using drops the answer if the click opened no dialog, so it
      ' cannot answer a later one.
      Using AnswerNext(Sub(frm) Press(frm, "Cancel"))
        frmMain.btnAddFiles.PerformClick()
      End Using
      Assert.Empty(frmMain.lvwDrawings.Items)
      ' Two quoted names in the file box select both files at once.
      Using AnswerNext(Sub(frm) ChooseFile(frm, """" & sDir & "/a.dwg"" """ & sDir & "/b.dwg""", "Open"))
        frmMain.btnAddFiles.PerformClick()
      End Using
      Assert.Equal({"a.dwg", "b.dwg"}, ItemTexts(frmMain))
      Assert.Equal({sDir & "/a.dwg", sDir & "/b.dwg"}, frmMain.lvwDrawings.Items.Cast(Of ListViewItem).Select(Function(i) CStr(i.Tag)).OrderBy(Function(s) s))
    End Using
  End Sub

  <Fact>
  Public Sub AddFolderAddsEveryDrawingBelowIt()
    Dim sDir As String = NewFolder()
    Directory.CreateDirectory(sDir & "/sub")
    File.WriteAllText(sDir & "/a.dwg", "")
    File.WriteAllText(sDir & "/sub/b.dwg", "")
    File.WriteAllText(sDir & "/notes.txt", "")
    Using frmMain As Form1 = ShowForm1()
      ' The folder is preset, so pressing OK accepts it without navigating.
      frmMain.FolderBrowserDialog1.SelectedPath = sDir
      Using AnswerNext(Sub(frm) Press(frm, "Cancel"))
        frmMain.btnAddFolders.PerformClick()
      End Using
      Assert.Empty(frmMain.lvwDrawings.Items)
      Using AnswerNext(Sub(frm) Press(frm, "OK"))
        frmMain.btnAddFolders.PerformClick()
      End Using
      Assert.Equal({"a.dwg", "b.dwg"}, ItemTexts(frmMain))
    End Using
  End Sub

  <Fact>
  Public Sub DroppedDrawingsAreAddedInAnyCase()
    Dim doFiles As New DataObject(DataFormats.FileDrop, New String() {"/tmp/a.dwg", "/tmp/B.DWG", "/tmp/c.txt"})
    Using frmMain As Form1 = ShowForm1()
      ' Dragged file names are offered Copy and plain text None; on drop only .dwg names are kept,
      ' B.DWG included and c.txt left out.
      Assert.Equal(DragDropEffects.Copy, Drag(frmMain.lvwDrawings, "DragEnter", doFiles).Effect)
      Assert.Equal(DragDropEffects.None, Drag(frmMain.lvwDrawings, "DragEnter", New DataObject(DataFormats.Text, "a.dwg")).Effect)
      Drag(frmMain.lvwDrawings, "DragDrop", doFiles)
      Assert.Equal({"a.dwg", "B.DWG"}, ItemTexts(frmMain))
    End Using
  End Sub

  <Fact>
  Public Sub BrowseImagesSetsThePreviewsFolder()
    Dim sDir As String = NewFolder()
    Using frmMain As Form1 = ShowForm1()
      Dim sDefault As String = frmMain.txtImagesFolder.Text
      frmMain.FolderBrowserDialog1.SelectedPath = sDir
      Using AnswerNext(Sub(frm) Press(frm, "Cancel"))
        frmMain.btnBrowseImages.PerformClick()
      End Using
      Assert.Equal(sDefault, frmMain.txtImagesFolder.Text)
      Using AnswerNext(Sub(frm) Press(frm, "OK"))
        frmMain.btnBrowseImages.PerformClick()
      End Using
      Assert.Equal(sDir, frmMain.txtImagesFolder.Text)
    End Using
  End Sub

  <Fact>
  Public Sub BrowseHTMLPathSetsThePageFile()
    Dim sDir As String = NewFolder()
    Using frmMain As Form1 = ShowForm1()
      Dim sDefault As String = frmMain.txtHTMLFilePath.Text
      Using AnswerNext(Sub(frm) Press(frm, "Cancel"))
        frmMain.btnBrowseHTMLPath.PerformClick()
      End Using
      Assert.Equal(sDefault, frmMain.txtHTMLFilePath.Text)
      Using AnswerNext(Sub(frm) ChooseFile(frm, sDir & "/cat.htm", "Save"))
        frmMain.btnBrowseHTMLPath.PerformClick()
      End Using
      Assert.Equal(sDir & "/cat.htm", frmMain.txtHTMLFilePath.Text)
    End Using
  End Sub

End Class
