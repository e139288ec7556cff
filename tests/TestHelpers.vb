Imports System.Reflection

''' <summary>
''' Shared pieces of the tests: the trial's registry value, Form1 shown as the program shows it,
''' answers to Mono's dialogs, and test drawings.
''' </summary>
Public Module TestHelpers

  ' Stores "Installed" as Form1 does, iDaysAgo days back; -1 removes it, as before a first start.
  Public Sub SetInstalled(ByVal iDaysAgo As Integer)
    Using rkTrial = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\DWG Cataloger")
      If iDaysAgo < 0 Then
        rkTrial.DeleteValue("Installed", False)
      Else
        rkTrial.SetValue("Installed", Encrypt(Date.Now.AddDays(-iDaysAgo).ToShortDateString, passPhrase, saltValue, hashAlgorithm, passwordIterations, initVector, keySize))
      End If
    End Using
  End Sub

  Public Function GetInstalled() As String
    Using rkTrial = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\DWG Cataloger")
      Return If(rkTrial Is Nothing, Nothing, rkTrial.GetValue("Installed"))
    End Using
  End Function

  ' Form1 loaded and shown inside its trial.
  Public Function ShowForm1() As Form1
    SetInstalled(0)
    Dim frmMain As New Form1
    frmMain.Show()
    Return frmMain
  End Function

  Public Function ItemTexts(ByVal frmMain As Form1) As IEnumerable(Of String)
    Return frmMain.lvwDrawings.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(s) s)
  End Function

  ' Answers the newest form that opens (a dialog or a message box) from a timer started before the
  ' click that opens it; disposing the timer drops an answer that was not needed.
  Public Function AnswerNext(ByVal actAnswer As Action(Of Form)) As Timer
    Dim lstOpen As New List(Of Form)(Application.OpenForms.Cast(Of Form))
    Dim tmrAnswer As New Timer With {.Interval = 200}
    AddHandler tmrAnswer.Tick, Sub()
                                 Dim frmNew = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso Not lstOpen.Contains(f))
                                 If frmNew IsNot Nothing Then
                                   tmrAnswer.Dispose()
                                   actAnswer(frmNew)
                                 End If
                               End Sub
    tmrAnswer.Start()
    Return tmrAnswer
  End Function

  Public Sub Press(ByVal frmDialog As Form, ByVal sButton As String)
    frmDialog.Controls.OfType(Of Button).First(Function(b) b.Text = sButton).PerformClick()
  End Sub

  ' Types sFileName into an open or save dialog and presses its sButton ("Open" or "Save").
  Public Sub ChooseFile(ByVal frmDialog As Form, ByVal sFileName As String, ByVal sButton As String)
    frmDialog.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = sFileName
    Press(frmDialog, sButton)
  End Sub

  ' Raises a control's drag event as a drag from another program would.
  Public Function Drag(ByVal ctlTarget As Control, ByVal sEvent As String, ByVal oData As DataObject) As DragEventArgs
    Dim deArgs As New DragEventArgs(oData, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
    GetType(Control).GetMethod("On" & sEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctlTarget, New Object() {deArgs})
    Return deArgs
  End Function

  Public Function NewFolder() As String
    Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "dwgcat-" & Guid.NewGuid.ToString("N"))).FullName
  End Function

  ''' <summary>
  ''' Writes a drawing laid out as the preview code reads it, and returns the preview's pixels: a
  ''' 32x16 8-bit bitmap at offset 80 whose left half is palette entry 1 (red) and right half entry
  ''' 2 (blue). Without a preview the count byte is 0.
  ''' </summary>
  Public Function MakeDrawing(ByVal sPath As String, Optional ByVal bPreview As Boolean = True) As Byte()
    Dim bytPixels(511) As Byte
    For i As Integer = 0 To 511
      bytPixels(i) = If(i Mod 32 < 16, 1, 2)
    Next
    Using bwDrawing As New BinaryWriter(File.Create(sPath))
      bwDrawing.Write(New Byte(12) {})
      bwDrawing.Write(32)
      bwDrawing.Write(New Byte(34) {})
      bwDrawing.Write(CByte(If(bPreview, 2, 0)))
      bwDrawing.Write(New Byte(8) {})
      bwDrawing.Write(CByte(2))
      bwDrawing.Write(80)
      bwDrawing.Write(40 + 1024 + 512)
      bwDrawing.Write(New Byte(8) {})
      For Each iField As Integer In New Integer() {40, 32, 16, &H80001, 0, 512, 0, 0, 256, 0}
        bwDrawing.Write(iField)
      Next
      For i As Integer = 0 To 255
        bwDrawing.Write(If(i = 1, &HFF0000, If(i = 2, &HFF, 0)))
      Next
      bwDrawing.Write(bytPixels)
      bwDrawing.Write(CByte(0))
    End Using
    Return bytPixels
  End Function

End Module
