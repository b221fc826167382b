' Encrypts a file with AES under a password and reverses it. The key and IV come from PBKDF2 with
' a random per-file salt. An encrypted file holds a plain ASCII marker and the 16-byte salt, then
' ciphertext. The ciphertext covers a fixed check string, a one-byte name length, the UTF-8
' original file name and the file content. DecryptFile and GetOriginalFileName read this layout in
' the same order that EncryptFile writes it. They report failures by setting the shared ErrMsg and
' throwing, and DecryptFile also stores the output path in DecryptFl.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Public Class AESCrypto

    ''' <summary>
    ''' The check string is written first inside the ciphertext, so a wrong password shows up as a
    ''' mismatch before any output is created. Its characters are ASCII, so its UTF-8 byte count
    ''' equals its Length.
    ''' </summary>
    Private Shared ReadOnly VERIFY_TEXT As String = "AES_OK_VERIFY"

    ''' <summary>
    ''' ファイルを暗号化し、ディスクに保存します。
    ''' </summary>
    ''' <param name="inputPath">コピー元のファイルパス</param>
    ''' <param name="outputPath">コピー先のファイルパス</param>
    ''' <param name="password">パスワード</param>
    Public Shared Function EncryptFile(ByVal inputPath As String, ByVal outputPath As String, ByVal password As String) As String
        ' Only the bare name is kept, so decryption can later rebuild the path under any chosen
        ' folder.
        Dim oldFileName = Path.GetFileName(inputPath)
        Dim nameBuff() As Byte = Encoding.UTF8.GetBytes(oldFileName)
        ' The length is stored in a single byte, so 255 is the limit. For example, "報告.txt" is
        ' 3+3+4 = 10 UTF-8 bytes and is stored as the byte 10.
        If nameBuff.Length > 255 Then
            Throw New Exception("ファイル名が長すぎます")
        End If

        ' ランダムなソルト生成
        Dim salt() As Byte = New Byte(15) {}  ' 16バイト
        ' A fresh salt for each file makes the same password give a different key and IV every
        ' time.
        Using rng As New RNGCryptoServiceProvider()
            rng.GetBytes(salt)
        End Using
        ' キーとIVをパスワード + ソルトから生成
        Dim pdb As New Rfc2898DeriveBytes(password, salt, 100000)
        ' Both values come from one PBKDF2 stream: the first 32 bytes form the AES-256 key and the
        ' next 16 bytes form the IV. The decrypt side must request them in this same order.
        Dim key() As Byte = pdb.GetBytes(32)
        Dim iv() As Byte = pdb.GetBytes(16)
        ' 更新日時取得
        Dim updateDate As DateTime = File.GetLastWriteTime(inputPath)
        ' 暗号化
        Using outputFs As New FileStream(outputPath, FileMode.Create, FileAccess.Write)
            ' 平文ヘッダ書き込み
            outputFs.Write(Encoding.ASCII.GetBytes("zenlarelHome1"), 0, "zenlarelHome1".Length)      ' マジック
            ' The marker and salt are written directly to outputFs, before the CryptoStream
            ' exists, so they stay unencrypted for the reader to derive the key.
            outputFs.Write(salt, 0, salt.Length)   ' ソルト
            Using aesAlg As Aes = Aes.Create()
                aesAlg.Key = key
                aesAlg.IV = iv
                Using cs As New CryptoStream(outputFs, aesAlg.CreateEncryptor(), CryptoStreamMode.Write)
                    ' 検証のための文字列書き込み
                    Dim verifyBuff() As Byte = Encoding.UTF8.GetBytes(VERIFY_TEXT)
                    cs.Write(verifyBuff, 0, verifyBuff.Length)
                    ' 元ファイル名書き込み
                    cs.WriteByte(CType(nameBuff.Length, Byte))
                    cs.Write(nameBuff, 0, nameBuff.Length)
                    ' ファイル本体書き込み
                    Using fs As New FileStream(inputPath, FileMode.Open, FileAccess.Read)
                        ' frmMain.Comment is updated and refreshed before the copy so the message
                        ' is drawn while the long copy blocks.
                        frmMain.Comment.Text = "  処理先フォルダに暗号化したファイルを書込み中です. (少し時間がかかります)"
                        frmMain.Comment.Refresh()
                        ' CopyTo streams the content in chunks. Closing cs at End Using writes the
                        ' final padded block.
                        fs.CopyTo(cs)
                    End Using
                End Using
            End Using
        End Using

        ' 更新日時の復元
        File.SetLastWriteTime(outputPath, updateDate)

        ' The write time is set only after every stream is closed, since a later write would
        ' change it again.
        Return outputPath
    End Function

    ''' <summary>
    ''' 暗号ファイルからオリジナルのファイルを復元します。
    ''' </summary>
    ''' <param name="inputPath">暗号化ファイルのパス</param>
    ''' <param name="outputFolder">出力先フォルダ</param>
    ''' <param name="password">パスワード</param>
    ''' <returns>ErrMsg(Global):  エラーメッセージ</returns>
    ''' <returns>DecryptFl (Global):    処理出来たファイルの場所及びファイル名</returns>
    Public Shared Function DecryptFile(ByVal inputPath As String, ByVal outputFolder As String, ByVal password As String) As String
        ErrMsg = ""
        Dim outputPath As String = ""  ' 出力ファイルのパス
        ' The header must be read in the order EncryptFile wrote it: the marker length, then
        ' exactly 16 salt bytes.
        Using inputFs As New FileStream(inputPath, FileMode.Open, FileAccess.Read)
            Using inputReader As New BinaryReader(inputFs)
                ' プレーンテキストのヘッダ読み込み
                Dim magic As String = Encoding.ASCII.GetString(inputReader.ReadBytes("zenlarelHome1".Length))
                If magic <> "zenlarelHome1" Then
                    ErrMsg = "暗号ファイルではありません."
                    Throw New Exception(ErrMsg)
                End If
                Dim salt() As Byte = inputReader.ReadBytes(16)
                ' キーとIVをパスワード + ソルトから生成
                Dim pdb As New Rfc2898DeriveBytes(password, salt, 100000)
                Dim key() As Byte = pdb.GetBytes(32)
                Dim iv() As Byte = pdb.GetBytes(16)
                ' 元ファイル名取得
                Using aesAlg As Aes = Aes.Create()
                    aesAlg.Key = key
                    aesAlg.IV = iv
                    ' The CryptoStream continues from inputFs right after the salt, so decryption
                    ' starts at the first ciphertext byte.
                    Using cs As New CryptoStream(inputFs, aesAlg.CreateDecryptor(), CryptoStreamMode.Read)
                        Using reader As New BinaryReader(cs)
                            ' 検証用文字列の読み込み
                            Dim verifyBuff() As Byte = reader.ReadBytes(VERIFY_TEXT.Length)
                            Dim verify As String = Encoding.UTF8.GetString(verifyBuff)
                            ' A wrong password gives a different key and IV, so the first
                            ' decrypted bytes fail to match the check string.
                            If verify <> VERIFY_TEXT Then
                                ErrMsg = "パスワードが違います."
                                Throw New Exception(ErrMsg)
                            End If
                            ' 元ファイル名を読み込んで出力ファイル名を生成
                            Dim nameLen As Integer = reader.ReadByte()
                            Dim nameBuff() As Byte = reader.ReadBytes(nameLen)
                            Dim fileName As String = Encoding.UTF8.GetString(nameBuff)
                            ' Path.GetFileName strips any directory part. A name with separators,
                            ' such as "..\x", is therefore rejected and the output cannot leave
                            ' outputFolder.
                            If fileName.Length = 0 OrElse fileName = "." OrElse fileName = ".." OrElse Path.GetFileName(fileName) <> fileName Then
                                ErrMsg = "暗号ファイル内の元ファイル名が不正です."
                                Throw New Exception(ErrMsg)
                            End If
                            ' 出力パスを生成
                            outputPath = Path.Combine(outputFolder, fileName)
                            ' DecryptFl is set before the existence check, so the caller still
                            ' gets the path when the name clash is reported.
                            DecryptFl = outputPath
                            ' An existing file is never overwritten; the method throws instead.
                            If File.Exists(outputPath) Then
                                ErrMsg = "処理先に復号化後の同名ファイルが存在します."
                                Throw New Exception(ErrMsg)
                            End If
                            ' 復号コピー
                            Using outputFs As New FileStream(outputPath, FileMode.Create, FileAccess.Write)
                                frmMain.Comment.Text = "処理先フォルダに復号化したファイルを書込み中です. (少し時間がかかります)"
                                frmMain.Comment.Refresh()
                                ' The rest of the stream is the file content. The padding is
                                ' checked when the final block is read.
                                cs.CopyTo(outputFs)
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        End Using
        ' The input path is returned, not the output path; the output path is in DecryptFl.
        Return inputPath
    End Function

    ''' <summary>
    ''' 暗号ファイルから元のファイル名を取得します。
    ''' </summary>
    ''' <param name="inputPath">入力ファイルのパス</param>
    ''' <param name="password">パスワード</param>
    ''' <returns>string: 元のファイル名</returns>
    Public Shared Function GetOriginalFileName(ByVal inputPath As String, ByVal password As String) As String
        ErrMsg = ""
        Using inputFs As New FileStream(inputPath, FileMode.Open, FileAccess.Read)
            Using inputReader As New BinaryReader(inputFs)
                ' プレーンテキストのヘッダ読み込み
                Dim magic As String = Encoding.ASCII.GetString(inputReader.ReadBytes("zenlarelHome1".Length))
                If magic <> "zenlarelHome1" Then
                    ErrMsg = "暗号ファイルではありません."
                    Throw New Exception(ErrMsg)
                End If
                Dim salt() As Byte = inputReader.ReadBytes(16)
                ' キーとIVをパスワード + ソルトから生成
                Dim pdb As New Rfc2898DeriveBytes(password, salt, 100000)
                Dim key() As Byte = pdb.GetBytes(32)
                Dim iv() As Byte = pdb.GetBytes(16)
                ' 元ファイル名取得
                Using aesAlg As Aes = Aes.Create()
                    aesAlg.Key = key
                    aesAlg.IV = iv
                    ' Without padding, only the first blocks are decrypted and the end of the
                    ' stream is never checked. This lets the name be read without decrypting the
                    ' whole file.
                    aesAlg.Padding = PaddingMode.None
                    Using cs As New CryptoStream(inputFs, aesAlg.CreateDecryptor(), CryptoStreamMode.Read)
                        ' 検証用文字列の読み込み
                        Dim verifyBuff(VERIFY_TEXT.Length - 1) As Byte
                        cs.Read(verifyBuff, 0, verifyBuff.Length)
                        Dim verify As String = Encoding.UTF8.GetString(verifyBuff)
                        If verify <> VERIFY_TEXT Then
                            ErrMsg = "パスワードが違います."
                            Throw New Exception(ErrMsg)
                        End If
                        ' 元ファイル名を読み込んで出力ファイル名を生成
                        Dim nameLen As Integer = cs.ReadByte()
                        Dim nameBuff(nameLen - 1) As Byte
                        cs.Read(nameBuff, 0, nameLen)
                        ' The name is returned without the path checks that DecryptFile applies.
                        Return Encoding.UTF8.GetString(nameBuff)
                    End Using
                End Using
            End Using
        End Using
    End Function

End Class
