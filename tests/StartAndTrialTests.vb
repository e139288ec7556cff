''' <summary>
''' Checks start-up: the title with the assembly version, the default previews folder and page path,
''' and the trial held in the registry as an encrypted Installed date. A first start with no value
''' stores today's date. Up to 30 days after it the form stays open; past that the expiry message
''' shows, and the form then closes unless key.txt exists, which any content used in these cases is
''' enough for.
''' </summary>
Public Class StartAndTrialTests

  Private Shared ReadOnly sKeyFile As String = Path.Combine(Path.GetDirectoryName(GetType(Form1).Assembly.Location), "key.txt")
  Private Const sExpired As String = "DWG Cataloger trial period has expired. Please purchase software at www.blockcatalog.example"

  <Fact>
  Public Sub StartOpensForm1WithTitleAndDefaultPaths()
    SetInstalled(0)
    Dim sTitle As String = Nothing, sImages As String = Nothing, sHTML As String = Nothing
    AnswerNext(Sub(frm)
                 sTitle = frm.Text
                 sImages = CType(frm, Form1).txtImagesFolder.Text
                 sHTML = CType(frm, Form1).txtHTMLFilePath.Text
                 frm.Close()
               End Sub)
    ' Runs the application object as the program starts it; the answer closes the form, which ends
    ' Run.
    Call New Global.DWGCataloger.My.MyApplication().Run(New String() {})
    Assert.Equal("DWG Cataloger  v. " & GetType(Form1).Assembly.GetName.Version.ToString, sTitle)
    Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) & "\block library", sImages)
    Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\untitled.htm", sHTML)
  End Sub

  <Fact>
  Public Sub FirstStartStoresInstalledAndStaysOpen()
    SetInstalled(-1)
    Using frmMain As New Form1
      frmMain.Show()
      Assert.True(frmMain.Visible)
      Assert.Equal(Date.Today.ToShortDateString, Decrypt(GetInstalled(), passPhrase, saltValue, hashAlgorithm, passwordIterations, initVector, keySize))
    End Using
  End Sub

  <Theory>
  <InlineData(30, Nothing, True)>
  <InlineData(31, Nothing, False)>
  <InlineData(31, "not a key", True)>
  <InlineData(31, "AAAAAAAAAAAAAAAAAAAAAA==", True)>
  Public Sub TrialDecidesWhetherTheFormOpens(ByVal iDaysAgo As Integer, ByVal sKey As String, ByVal bStaysOpen As Boolean)
    SetInstalled(iDaysAgo)
    If sKey IsNot Nothing Then File.WriteAllText(sKeyFile, sKey)
    Dim sMessage As String = Nothing
    Using tmrAnswer = AnswerNext(Sub(frm)
                                   sMessage = frm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)
                                   Press(frm, "OK")
                                 End Sub)
      Dim frmMain As New Form1
      frmMain.Show()
      ' The key file is removed right after Show and before the asserts, so a failing case leaves
      ' none for the next.
      File.Delete(sKeyFile)
      Assert.Equal(bStaysOpen, frmMain.Visible AndAlso Not frmMain.IsDisposed)
      Assert.Equal(If(iDaysAgo > 30, sExpired, Nothing), sMessage)
      frmMain.Dispose()
    End Using
  End Sub

End Class
