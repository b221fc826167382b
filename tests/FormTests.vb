''' <summary>
''' frmMain の各ボタンのテスト (プログラムと同じく既定のインスタンスを使います)
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own randomly named temp folder, created here and removed with
    ''' its contents in Dispose.
    ''' </summary>
    Private ReadOnly dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ''' <summary>
    ''' The default instance is one shared form, so text box values persist between tests; Click
    ''' therefore sets all three inputs every time.
    ''' </summary>
    Private ReadOnly f As quabeNo.frmMain = quabeNo.My.MyProject.Forms.frmMain

    Public Sub New()
        ' Showing the form lets PerformClick raise Click; clearing Comment stops an earlier test's
        ' message being read as this one's.
        f.Show()
        f.Comment.Text = ""
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    Private Function Click(button As Button, file As String, folder As String, password As String) As String
        f.txtFile.Text = file
        f.txtFolder.Text = folder
        f.txtPassword.Text = password
        button.PerformClick()
        Return f.Comment.Text
    End Function

    ''' <summary>
    ''' dir にファイルを作り、フォームで dir\enc に暗号化して .enc のパスを返します。
    ''' </summary>
    Private Function Encrypt(name As String, text As String) As String
        File.WriteAllText(Path.Combine(dir, name), text)
        ' A fixed timestamp lets EncryptWritesEncFile check that the .enc file carries the
        ' source's last write time.
        File.SetLastWriteTime(Path.Combine(dir, name), New DateTime(2020, 1, 2, 3, 4, 5))
        Click(f.btnEncrypt, Path.Combine(dir, name), Directory.CreateDirectory(Path.Combine(dir, "enc")).FullName, "pw")
        Return Path.Combine(dir, "enc", name & ".enc")
    End Function

    <Fact>
    Public Sub EncryptWritesEncFile()
        Dim enc = Encrypt("a.txt", "first line" & vbLf & "second line" & vbLf & "third line")
        Assert.Equal(enc & " に暗号化しました.", f.Comment.Text)
        Dim data = File.ReadAllBytes(enc)
        ' The first 13 bytes must be the fixed ASCII header, and the plain text must not appear
        ' anywhere.
        Assert.Equal("zenlarelHome1", Encoding.ASCII.GetString(data, 0, 13))
        Assert.DoesNotContain("second line", Encoding.ASCII.GetString(data))
        Assert.Equal(New DateTime(2020, 1, 2, 3, 4, 5), File.GetLastWriteTime(enc))
    End Sub

    <Fact>
    Public Sub EncryptEmptyTargetShowsError()
        Assert.NotEqual("", Click(f.btnEncrypt, "", dir, "pw"))
        ' GetFiles looks only at the top level, where nothing may have been written.
        Assert.Empty(Directory.GetFiles(dir))
    End Sub

    <Fact>
    Public Sub DecryptRestoresOriginal()
        Dim enc = Encrypt("b.txt", "The quick brown fox jumps over the lazy dog.")
        Dim restored = Path.Combine(Directory.CreateDirectory(Path.Combine(dir, "dec")).FullName, "b.txt")
        Assert.Equal(restored & " に復号化しました.", Click(f.btnDecrypt, enc, Path.Combine(dir, "dec"), "pw"))
        Assert.Equal(File.ReadAllBytes(Path.Combine(dir, "b.txt")), File.ReadAllBytes(restored))
    End Sub

    <Fact>
    Public Sub DecryptErrorsShowMessage()
        Dim enc = Encrypt("c.txt", "The quick brown fox jumps over the lazy dog.")
        ' Wrong password, then a plain file, then the right password into dir, where c.txt already
        ' exists and must stay unchanged.
        Assert.Equal("パスワードが違います.", Click(f.btnDecrypt, enc, dir, "wrong"))
        Assert.Equal("暗号ファイルではありません.", Click(f.btnDecrypt, Path.Combine(dir, "c.txt"), dir, "pw"))
        Assert.Equal("処理先に復号化後の同名ファイルが存在します.", Click(f.btnDecrypt, enc, dir, "pw"))
        Assert.Equal("The quick brown fox jumps over the lazy dog.", File.ReadAllText(Path.Combine(dir, "c.txt")))
    End Sub

    <Fact>
    Public Sub OriginalNameShown()
        ' A non-ASCII name must survive the round trip; the folder is empty because the name
        ' lookup ignores it.
        Dim enc = Encrypt("報告書.txt", "本文")
        Assert.Equal("元ファイル名: 報告書.txt", Click(f.btnOrgName, enc, "", "pw"))
        Assert.Equal("パスワードが違います.", Click(f.btnOrgName, enc, "", "wrong"))
    End Sub

End Class
