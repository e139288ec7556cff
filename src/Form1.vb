' A Windows Forms window that gathers .dwg file paths into a list view and writes an HTML
' catalogue page that shows a preview image and a link for each drawing. Drawings come in three
' ways: from a file dialog, from a search of a whole folder tree, or by drag and drop. Each list
' item keeps the display name in Text and the full path in Tag, and both are read back when images
' and links are made. Generating the page sets sImagesFolder, sorts the list and empties the
' output file, then appends what BuildHTMLFileContent returns. On load, a key file beside the
' executable, or a first-run date stored in the registry, decides whether the trial message is
' shown.
Imports System.Text

Public Class Form1

  ''' <summary>
  ''' Holds the images folder with a trailing backslash. It is set in btnGenerate_Click before
  ''' BuildHTMLFileContent joins image names onto it, so that order must be kept.
  ''' </summary>
  Private sImagesFolder As String

  Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.Text = My.Application.Info.Title & "  " & String.Format("v. {0}", My.Application.Info.Version)
    Me.txtImagesFolder.Text = My.Computer.FileSystem.SpecialDirectories.MyPictures & "\block library"
    Me.txtHTMLFilePath.Text = My.Computer.FileSystem.SpecialDirectories.Desktop & "\untitled.htm"
    
    Dim sData As String = Nothing
    ' The key file is looked for beside the executable, and the trial check is skipped only when
    ' its decrypted text equals "fullversion". The same Decrypt parameters are used by
    ' IsInTrialPeriod when it reads the registry value.
    If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\key.txt") Then
      sData = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\key.txt")
      If Decrypt(sData, passPhrase _
                        , saltValue _
                        , hashAlgorithm _
                        , passwordIterations _
                        , initVector _
                        , keySize) = "fullversion" Then
      Else
        ' When a key file exists but does not unlock the full version, the message is shown and
        ' the form stays open.
        If IsInTrialPeriod() = False Then
          MsgBox("DWG Cataloger trial period has expired. Please purchase software at www.blockcatalog.example", MsgBoxStyle.Information)
        End If
      End If
    Else
      ' When there is no key file, an expired trial closes the form straight after the message.
      If IsInTrialPeriod() = False Then
        MsgBox("DWG Cataloger trial period has expired. Please purchase software at www.blockcatalog.example", MsgBoxStyle.Information)
        Me.Close()
      End If
    End If
  End Sub

  Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
    Me.lvwDrawings.Items.Clear()
  End Sub

  Private Sub btnAddFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFiles.Click
    ' Items are added without checking for duplicates. BuildHTMLFileContent gives repeated paths,
    ' matched by Tag, one shared image name.
    With Me.OpenFileDialog1
      .Multiselect = True
      .Title = "Select DWG files"
      .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
      .FileName = Nothing
      .DefaultExt = "DWG"
      .Filter = "DWG files (*.dwg)|*.dwg"
      If .ShowDialog = Windows.Forms.DialogResult.OK Then
        Dim sFiles() As String = .FileNames
        Dim iLoop As Integer = 0
        Do While iLoop < sFiles.Length
          Dim fiDrawing As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(sFiles(iLoop))
          Dim lviDrawing As New Windows.Forms.ListViewItem
          lviDrawing.Text = fiDrawing.Name
          lviDrawing.Tag = fiDrawing.FullName
          Me.lvwDrawings.Items.Add(lviDrawing)
          iLoop = iLoop + 1
        Loop
      Else
        Exit Sub
      End If
    End With
  End Sub

  Private Sub btnAddFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFolders.Click
    With Me.FolderBrowserDialog1
      .RootFolder = Environment.SpecialFolder.Desktop
      .Description = "Select DWG folder"
      If .ShowDialog = Windows.Forms.DialogResult.OK Then
        ' SearchAllSubDirectories walks the whole tree under the chosen folder, and the "*.dwg"
        ' pattern limits it to drawing files.
        Dim filenames As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(.SelectedPath, FileIO.SearchOption.SearchAllSubDirectories, "*.dwg")
        For i As Integer = 0 To filenames.Count - 1
          Dim drawing As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(filenames(i))
          Dim lviDrawing As New Windows.Forms.ListViewItem
          lviDrawing.Text = drawing.Name
          lviDrawing.Tag = drawing.FullName
          Me.lvwDrawings.Items.Add(lviDrawing)
        Next
      Else
        Exit Sub
      End If
    End With
  End Sub

  Private Sub lvwDrawings_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvwDrawings.DragDrop
    ' The FileDrop data is an array of path strings, and it is fetched again on each pass. Dropped
    ' folders and files of other types have no ".dwg" extension, so they are skipped.
    For i As Integer = 0 To CType(e.Data.GetData(DataFormats.FileDrop), Array).Length - 1
      Dim fiDrawing As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(CType(e.Data.GetData(DataFormats.FileDrop), Array).GetValue(i).ToString)
      If fiDrawing.Extension.ToLower = ".dwg" Then
        Dim lviDrawing As New Windows.Forms.ListViewItem
        lviDrawing.Text = fiDrawing.Name
        lviDrawing.Tag = fiDrawing.FullName
        Me.lvwDrawings.Items.Add(lviDrawing)
      End If
    Next

  End Sub

  Private Sub lvwDrawings_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvwDrawings.DragEnter
    ' Only file drops get the Copy effect. Any other data keeps the default effect of None, so it
    ' is not dropped.
    If e.Data.GetDataPresent(DataFormats.FileDrop) Then
      e.Effect = DragDropEffects.Copy
    End If
  End Sub

  Private Sub btnBrowseImages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseImages.Click
    With Me.FolderBrowserDialog1
      .RootFolder = Environment.SpecialFolder.Desktop
      .Description = "Select folder to save preview images"
      If .ShowDialog = Windows.Forms.DialogResult.OK Then
        Me.txtImagesFolder.Text = .SelectedPath
      Else
        Exit Sub
      End If
    End With
  End Sub

  Private Sub btnBrowseHTMLPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseHTMLPath.Click
    With Me.SaveFileDialog1
      .Title = "Save HTML file"
      .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
      .FileName = "untitled"
      .DefaultExt = "htm"
      .Filter = "HTML files (*.htm)|*.htm"
      If .ShowDialog = Windows.Forms.DialogResult.OK Then
        Me.txtHTMLFilePath.Text = .FileName
      End If
    End With
  End Sub

  Private Sub btnGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerate.Click
    ' Maximum is one more than the item count, and the bar is advanced once per drawing. With 4
    ' drawings it stops at 4 of 5 before BuildHTMLFileContent resets it to 0.
    Me.ProgressBar1.Maximum = Me.lvwDrawings.Items.Count + 1
    Me.ProgressBar1.Value = 0
    ' The trailing backslash lets an image name be joined on directly, as in "C:\Pics\" &
    ' "door.png".
    If Me.txtImagesFolder.Text.EndsWith("\") Then
      sImagesFolder = Me.txtImagesFolder.Text
    Else
      sImagesFolder = Me.txtImagesFolder.Text & "\"
    End If
    'sort listview
    Me.lvwDrawings.Sort()

    ' With AllDialogs the user may be asked to confirm; cancelling that dialog throws
    ' OperationCanceledException, and the page is left as it is.
    If My.Computer.FileSystem.FileExists(Me.txtHTMLFilePath.Text) Then
      Try
        FileIO.FileSystem.DeleteFile(Me.txtHTMLFilePath.Text, _
                                     FileIO.UIOption.AllDialogs, _
                                     FileIO.RecycleOption.SendToRecycleBin)
      Catch exCancel As OperationCanceledException
        Exit Sub
      End Try
    End If
    
    ' Its DirectoryName is the base for relative links.
    Dim fiHTM As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(Me.txtHTMLFilePath.Text)
    'create file
    My.Computer.FileSystem.WriteAllText(Me.txtHTMLFilePath.Text, String.Empty, False)
    
    'generate code for html file; the form takes no clicks meanwhile, as the list must stay as it is
    Me.Enabled = False
    ' nudColumns.Value is a Decimal and is converted to the Integer columns parameter here.
    My.Computer.FileSystem.WriteAllText(Me.txtHTMLFilePath.Text, BuildHTMLFileContent(Me.nudColumns.Value, fiHTM.DirectoryName), True)
    Me.Enabled = True

    'open the html file (on Unix through xdg-open, given the real path of the written page)
    If Environment.OSVersion.Platform = PlatformID.Unix Then
      ' The path is wrapped in quotes so that a path with spaces reaches xdg-open as one argument.
      System.Diagnostics.Process.Start("xdg-open", """" & fiHTM.FullName & """")
    Else
      System.Diagnostics.Process.Start(Me.txtHTMLFilePath.Text)
    End If
  End Sub

  ''' <summary>
  ''' Writes each drawing's preview image, then wraps it and a name link in a small inner table
  ''' inside one cell of the outer table. A new row starts every columns cells. HTMLPath is only
  ''' used when relative links are chosen.
  ''' </summary>
  Private Function BuildHTMLFileContent(ByVal columns As Integer, Optional ByVal HTMLPath As String = Nothing) As String
    Dim sbHTML As New StringBuilder
    'basic html file...
    sbHTML.Append("<html>" & vbCrLf)
    sbHTML.Append("<head>" & vbCrLf)
    sbHTML.Append("<title>DWG Cataloger Generated Web Page</title>" & vbCrLf)
    ' Me.Text holds the title and version set in Form1_Load, so they end up in the GENERATOR meta
    ' value.
    sbHTML.Append("<meta name=GENERATOR content=" & Me.Text & ">" & vbCrLf)
    sbHTML.Append("</head>" & vbCrLf)
    sbHTML.Append("<body>" & vbCrLf)
    sbHTML.Append("<table border=1 cellpadding=3 cellspacing=0>" & vbCrLf)
    sbHTML.Append("<tbody>" & vbCrLf)

    ' iCount is the 1-based column of the next cell. A row is opened when it is 1 and closed when
    ' it reaches columns.
    Dim iCount As Integer = 1
    ' Each image name given so far, with the drawing it was given to.
    Dim dicImageNames As New Dictionary(Of String, String)

    For i As Integer = 0 To Me.lvwDrawings.Items.Count - 1
      ' The image name is the lowercased drawing name with "dwg" replaced, so "Door.DWG" becomes
      ' "door.png" in sImagesFolder. A name given to another drawing gets the list index added, so
      ' a second "Door.DWG" at index 3 gets "door_3.png".
      Dim sImageName As String = Me.lvwDrawings.Items(i).Text.ToLower.Replace("dwg", "png")
      ' The same drawing path keeps its own name, so an item listed twice reuses one image. A
      ' suffixed name can itself be taken: "door_3.png" held by another drawing becomes
      ' "door_3_3.png". Replace acts anywhere in the name, so "dwgplan.dwg" becomes "pngplan.png".
      Do While dicImageNames.ContainsKey(sImageName) AndAlso dicImageNames(sImageName) <> Me.lvwDrawings.Items(i).Tag
        sImageName = IO.Path.GetFileNameWithoutExtension(sImageName) & "_" & i & ".png"
      Loop
      dicImageNames(sImageName) = Me.lvwDrawings.Items(i).Tag
      Dim sImagePath As String = Me.sImagesFolder & sImageName
      ' The preview is written to disk before the cell that points to it is added.
      clsDwgThumbnail.DwgPreviewAsFile(Me.lvwDrawings.Items(i).Tag, sImagePath)

      If iCount = 1 Then sbHTML.Append("<tr>" & vbCrLf)
      sbHTML.Append("<td align=center valign=top>" & vbCrLf)
      sbHTML.Append("<table border=0 cellpadding=3 cellspacing=0>" & vbCrLf)
      If Me.chkRelativePaths.Checked Then
        ' Worked out here only, as absolute links may lie on another drive, where GetRelativePath
        ' throws.
        Dim sRelativeImagePath = GetRelativePath(HTMLPath, sImagePath)
        Dim sRelativeDrawingPath = GetRelativePath(HTMLPath, Me.lvwDrawings.Items(i).Tag)
        sbHTML.Append("<tr>" & vbCrLf)
        ' Both links are relative to the page's folder, so the page, images and drawings can be
        ' moved together.
        sbHTML.Append("<td align=center valign=top colspan=2><a href=""" & sRelativeDrawingPath & """><img border=0 src=""" & sRelativeImagePath & """></td>" & vbCrLf)
        sbHTML.Append("</tr>" & vbCrLf)
        sbHTML.Append("<tr>" & vbCrLf)
        sbHTML.Append("<td align=right valign=top><font face=Arial size=3>DWG File:</font></td>" & vbCrLf)
        sbHTML.Append("<td align=left valign=top><font face=Arial size=3><a href=""" & sRelativeDrawingPath & """>" & Me.lvwDrawings.Items(i).Text & "</font></td>" & vbCrLf)
        sbHTML.Append("</tr>" & vbCrLf)
      Else
        sbHTML.Append("<tr>" & vbCrLf)
        ' Absolute links are the full paths prefixed with "file:\\".
        sbHTML.Append("<td align=center valign=top colspan=2><a href=""file:\\" & Me.lvwDrawings.Items(i).Tag & """><img border=0 src=""file:\\" & sImagePath & """></td>" & vbCrLf)
        sbHTML.Append("</tr>" & vbCrLf)
        sbHTML.Append("<tr>" & vbCrLf)
        sbHTML.Append("<td align=right valign=top><font face=Arial size=3>DWG File:</font></td>" & vbCrLf)
        sbHTML.Append("<td align=left valign=top><font face=Arial size=3><a href=""file:\\" & Me.lvwDrawings.Items(i).Tag & """>" & Me.lvwDrawings.Items(i).Text & "</font></td>" & vbCrLf)
        sbHTML.Append("</tr>" & vbCrLf)
      End If
      sbHTML.Append("</table>" & vbCrLf)
      sbHTML.Append("</td>" & vbCrLf)
      ' With columns 3, cells 1 and 2 only step iCount on, cell 3 closes the row, and iCount goes
      ' back to 1.
      If iCount = columns Then sbHTML.Append("</tr>" & vbCrLf)
      If iCount < columns Then
        iCount = iCount + 1
      ElseIf iCount = columns Then
        iCount = 1
      End If


      Me.ProgressBar1.Value = Me.ProgressBar1.Value + 1
      Me.lblProgress.Text = Me.lvwDrawings.Items(i).Text

      ' Lets the bar and label repaint during the loop. The caller has disabled the form, so
      ' clicks made meanwhile are not acted on.
      Application.DoEvents()
    Next

    Me.ProgressBar1.Value = 0
    Me.lblProgress.Text = "Done!"
    
    sbHTML.Append("</tbody>" & vbCrLf)
    sbHTML.Append("</table>" & vbCrLf)
    sbHTML.Append("</body>" & vbCrLf)
    sbHTML.Append("</html>" & vbCrLf)

    Return sbHTML.ToString
  End Function

  ''' <summary>
  ''' Gets the relative path from one file or folder to another.
  ''' </summary>
  ''' <param name="fromPath">The source path the output is relative to.</param>
  ''' <param name="toPath">The fully qualified target path.</param>
  ''' <returns>The relative path.</returns>
  ''' <example>String s = GetRelativePath(@"C:\Absolute\Source", "C:\Absolute\Target");
  ''' Assert.AreEqual(s, @"..\Target");</example>
  Public Function GetRelativePath(ByVal fromPath As String, _
                                  ByVal toPath As String) As String

    ' There are various options.
    ' 1. A fully qualified drive path, such as "C:\Files\".
    ' 2. A UNC server path such as "\\myserver\files\".

    Dim sources As String() = fromPath.Split("\"c, "/"c)
    ' Both paths are split on either slash, so mixed separators compare segment by segment.
    Dim targets As String() = toPath.Split("\"c, "/"c)

    ' You have the option of comparing the drive letter or server portion
    ' case insensitively, here.
    ' I'll assume you don't want to do a case insentive compare on the whole
    ' path just the drive letter or server name
    Dim level As Integer

    ' Segments are compared with "=", so case matters. Example: fromPath "C:\Cat\html", toPath
    ' "C:\Cat\png\a.png" share "C:" and "Cat", so level is 1 and the result is "..\png\a.png".
    Dim maxLevel = IIf(sources.Length < targets.Length, sources.Length, targets.Length)

    ' A level of -1 means not even the first segment, such as the drive "C:", is shared.
    level = -1
    For i As Integer = 0 To maxLevel - 1
      If (sources(i) = targets(i)) Then
        level = i
      Else
        Exit For
      End If
    Next

    If (level = -1) Then
      Throw New ArgumentException("Paths do not have a common base")
    End If

    Dim relativePath As New Text.StringBuilder()

    ' Each non-empty source segment after the shared part adds one "..\". The empty segment from a
    ' trailing slash is skipped, so "C:\Cat\html\" and "C:\Cat\html" give the same result.
    For i As Integer = level + 1 To sources.Length - 1
      If (sources(i).Length > 0) Then
        relativePath.Append("..\")
      End If
    Next

    ' Target segments between the shared part and the last one are copied as folders. With
    ' fromPath "C:\Cat" and toPath "C:\Cat\a.png", no ".." or folder is added, and the result is
    ' "a.png".
    For i As Integer = level + 1 To targets.Length - 2
      relativePath.Append(targets(i) & "\")
    Next

    relativePath.Append(targets(targets.Length - 1))

    Return relativePath.ToString()
  End Function

  ''' <summary>
  ''' The "Installed" value under the current user's key holds the encrypted short date of the first
  ''' run. The trial ends once more than 30 days have passed since then.
  ''' </summary>
  Private Function IsInTrialPeriod() As Boolean
    Dim bTest As Boolean = True
    Dim sDate As String = Nothing

    Try
      If My.Computer.Registry.CurrentUser.OpenSubKey("Software\DWG Cataloger") IsNot Nothing Then
        sDate = My.Computer.Registry.CurrentUser.OpenSubKey("Software\DWG Cataloger").GetValue("Installed")
      Else
        ' The key is created on the first run, so the writable OpenSubKey below finds it.
        My.Computer.Registry.CurrentUser.CreateSubKey("Software\DWG Cataloger")
      End If

      ' sDate is Nothing when the key was just created or the value is missing. The current date
      ' is then stored and the trial counts as active.
      If sDate = Nothing Then
        My.Computer.Registry.CurrentUser.OpenSubKey("Software\DWG Cataloger", True).SetValue("Installed", Encrypt(Date.Now.ToShortDateString, passPhrase, saltValue, hashAlgorithm, passwordIterations, initVector, keySize), Microsoft.Win32.RegistryValueKind.String)
        bTest = True
      Else
        ' CDate parses the decrypted short date with the current culture, which is the same
        ' culture ToShortDateString used if it has not been changed.
        Dim dtLastLaunch As Date = CDate(Decrypt(sDate, passPhrase, saltValue, hashAlgorithm, passwordIterations, initVector, keySize))
        ' The stored date has no time part, so iDays is the number of whole days since it. The
        ' 31st day after the first run is the first to return False.
        Dim iDays As Long = DateDiff(DateInterval.Day, dtLastLaunch, Date.Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        If iDays > 30 Then
          bTest = False
        Else
          bTest = True
        End If
      End If
    Finally
      ' This runs on every path. The Try has no Catch, so registry or decryption errors still
      ' reach Form1_Load.
      My.Computer.Registry.CurrentUser.Close()
    End Try

    Return bTest

  End Function

End Class
