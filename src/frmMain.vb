''' <summary>
''' Passes the file, folder and password text boxes to AESCrypto and reports the outcome in the
''' Comment label. Decryption reads the restored path from the shared DecryptFl field after the call
''' returns; on failure, decrypt and name lookup show ErrMsg when it is non-empty, else the
''' exception message.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' 対象ファイルを処理先フォルダに暗号化します。
    ''' </summary>
    Private Sub btnEncrypt_Click(sender As Object, e As EventArgs) Handles btnEncrypt.Click
        Try
            ' Keeps the full source name and appends .enc: C:\in\a.txt with folder C:\out gives
            ' C:\out\a.txt.enc.
            Dim outputPath As String = Path.Combine(txtFolder.Text, Path.GetFileName(txtFile.Text) & ".enc")
            Comment.Text = AESCrypto.EncryptFile(txtFile.Text, outputPath, txtPassword.Text) & " に暗号化しました."
        Catch ex As Exception
            Comment.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' 暗号ファイルを処理先フォルダに元のファイル名で復号化します。
    ''' </summary>
    Private Sub btnDecrypt_Click(sender As Object, e As EventArgs) Handles btnDecrypt.Click
        Try
            AESCrypto.DecryptFile(txtFile.Text, txtFolder.Text, txtPassword.Text)
            Comment.Text = DecryptFl & " に復号化しました."
        Catch ex As Exception
            Comment.Text = If(ErrMsg = "", ex.Message, ErrMsg)
        End Try
    End Sub

    ''' <summary>
    ''' 暗号ファイルに保存された元のファイル名を表示します。
    ''' </summary>
    Private Sub btnOrgName_Click(sender As Object, e As EventArgs) Handles btnOrgName.Click
        Try
            Comment.Text = "元ファイル名: " & AESCrypto.GetOriginalFileName(txtFile.Text, txtPassword.Text)
        Catch ex As Exception
            Comment.Text = If(ErrMsg = "", ex.Message, ErrMsg)
        End Try
    End Sub

End Class
