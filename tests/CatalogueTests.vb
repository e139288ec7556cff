Imports System.Text.RegularExpressions

Public Class CatalogueTests

  <Fact>
  Public Sub GenerateWritesPreviewsAndPageAndReplacesIt()
    Dim sRoot As String = NewFolder()
    Dim sPreviews As String = Directory.CreateDirectory(sRoot & "/cat/png").FullName
    Directory.CreateDirectory(sRoot & "/drawings/old")
    MakeDrawing(sRoot & "/drawings/Door.DWG")
    MakeDrawing(sRoot & "/drawings/old/Door.DWG")
    MakeDrawing(sRoot & "/drawings/window.dwg")
    MakeDrawing(sRoot & "/drawings/empty.dwg", False)
    Using frmMain As Form1 = ShowForm1()
      ' Items carry the file name as text and the full path in Tag, as the add buttons leave them;
      ' two of them share the name Door.DWG.
      For Each sName As String In New String() {"Door.DWG", "window.dwg", "empty.dwg", "old/Door.DWG"}
        frmMain.lvwDrawings.Items.Add(New ListViewItem(Path.GetFileName(sName)) With {.Tag = sRoot & "/drawings/" & sName})
      Next
      frmMain.txtImagesFolder.Text = sPreviews
      frmMain.txtHTMLFilePath.Text = sRoot & "/cat/page.htm"
      frmMain.nudColumns.Value = 3
      frmMain.btnGenerate.PerformClick()

      Dim sHTML As String = File.ReadAllText(sRoot & "/cat/page.htm")
      Assert.Equal("Done!", frmMain.lblProgress.Text)
      ' Every drawing gets a cell, even the one without a preview, and three columns make two
      ' rows, 3 + 1.
      Assert.Equal(4, Regex.Matches(sHTML, "<td align=center valign=top>\r\n").Count)
      Assert.Equal(2, Regex.Matches(sHTML, "<tr>\r\n<td align=center valign=top>\r\n").Count)
      ' Links are relative to the page's folder: the drawing climbs to ..\drawings while the
      ' preview stays below it, and preview names are lower-cased.
      Assert.Contains("<a href=""..\drawings\Door.DWG""><img border=0 src=""png\door.png"">", sHTML)
      ' The second Door.DWG gets a preview of its own.
      Assert.Contains("<a href=""..\drawings\old\Door.DWG""><img border=0 src=""png\door_3.png"">", sHTML)
      Assert.True(File.Exists(sPreviews & "/door.png") AndAlso File.Exists(sPreviews & "/door_3.png") AndAlso File.Exists(sPreviews & "/window.png"))
      Assert.False(File.Exists(sPreviews & "/empty.png"))

      ' Absolute links with a previews folder that shares no base with the page, and Clear pressed
      ' while the page is built.
      frmMain.chkRelativePaths.Checked = False
      ' With sRoot current, the relative cat\png names the same folder as before.
      Environment.CurrentDirectory = sRoot
      frmMain.txtImagesFolder.Text = "cat\png"
      Dim bPressed As Boolean = False
      ' A form timer ticks only while messages are pumped, and Sleep has let its 1 ms pass, so the
      ' tick fires inside Generate's click. bPressed proves Clear came mid-build, and the four
      ' items and cells afterwards show the press emptied nothing.
      Using tmrClear As New Timer With {.Interval = 1}
        AddHandler tmrClear.Tick, Sub()
                                    tmrClear.Stop()
                                    bPressed = True
                                    frmMain.btnClear.PerformClick()
                                  End Sub
        tmrClear.Start()
        Threading.Thread.Sleep(10)
        frmMain.btnGenerate.PerformClick()
      End Using
      sHTML = File.ReadAllText(sRoot & "/cat/page.htm")
      Assert.True(bPressed)
      Assert.Equal(4, frmMain.lvwDrawings.Items.Count)
      Assert.Equal(4, Regex.Matches(sHTML, "<td align=center valign=top>\r\n").Count)
      ' Absolute links are file:\\ plus each path as held: the Tag with its forward slashes, and
      ' the previews folder as typed.
      Assert.Contains("<a href=""file:\\" & sRoot & "/drawings/Door.DWG""><img border=0 src=""file:\\cat\png\door.png"">", sHTML)
      Assert.DoesNotContain("..\drawings", sHTML)
    End Using
  End Sub

  <Fact>
  Public Sub DwgPreviewAsFileWritesTheBitmapWithItsPixelsAtTheGivenOffset()
    Dim sDir As String = NewFolder()
    Dim bytPixels As Byte() = MakeDrawing(sDir & "/a.dwg")
    MakeDrawing(sDir & "/none.dwg", False)
    ' Gives 2 for a drawing with a preview, and 0 for one without it (writing no file) or for a
    ' missing one.
    Assert.Equal(2S, clsDwgThumbnail.DwgPreviewAsFile(sDir & "/a.dwg", sDir & "/a.bmp"))
    Dim bytBitmap As Byte() = File.ReadAllBytes(sDir & "/a.bmp")
    ' Bytes 10 to 13 of a BMP give its pixel-data offset; 32 × 16 one-byte pixels make 512 bytes,
    ' which must equal the drawing's.
    Assert.Equal(bytPixels, bytBitmap.Skip(BitConverter.ToInt32(bytBitmap, 10)).Take(512).ToArray)
    Assert.Equal(0S, clsDwgThumbnail.DwgPreviewAsFile(sDir & "/none.dwg", sDir & "/none.bmp"))
    Assert.False(File.Exists(sDir & "/none.bmp"))
    Assert.Equal(0S, clsDwgThumbnail.DwgPreviewAsFile(sDir & "/missing.dwg", sDir & "/missing.bmp"))
  End Sub

  <Fact>
  Public Sub DwgPreviewAsImageGivesThePreviewOrNothing()
    Dim sDir As String = NewFolder()
    MakeDrawing(sDir & "/a.dwg")
    MakeDrawing(sDir & "/none.dwg", False)
    Using bmpPreview As Bitmap = clsDwgThumbnail.DwgPreviewAsImage(sDir & "/a.dwg")
      ' Palette entry 1 fills the left half and entry 2 the right, so the corners read red and
      ' blue.
      Assert.Equal(New Size(32, 16), bmpPreview.Size)
      Assert.Equal(Color.Red.ToArgb, bmpPreview.GetPixel(0, 0).ToArgb)
      Assert.Equal(Color.Blue.ToArgb, bmpPreview.GetPixel(31, 15).ToArgb)
    End Using
    Assert.Null(clsDwgThumbnail.DwgPreviewAsImage(sDir & "/none.dwg"))
    Assert.Null(clsDwgThumbnail.DwgPreviewAsImage(sDir & "/missing.dwg"))
  End Sub

  <Theory>
  <InlineData("/data/cat", "/data/cat/png\door.png", "png\door.png")>
  <InlineData("/data/cat", "/data/drawings/Door.DWG", "..\drawings\Door.DWG")>
  <InlineData("C:\Cat\html\", "C:\Cat\png\a.png", "..\png\a.png")>
  Public Sub GetRelativePathClimbsFromTheCommonBase(ByVal sFrom As String, ByVal sTo As String, ByVal sRelative As String)
    Using frmMain As New Form1
      Assert.Equal(sRelative, frmMain.GetRelativePath(sFrom, sTo))
      ' Paths on different drives share no base and raise ArgumentException.
      Assert.Throws(Of ArgumentException)(Function() frmMain.GetRelativePath("C:\Cat", "D:\Cat\a.png"))
    End Using
  End Sub

End Class
