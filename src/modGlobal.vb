Module modGlobal

    ''' <summary>
    ''' エラーメッセージ (AESCrypto が設定し、frmMain が表示します)
    ''' </summary>
    Public ErrMsg As String = ""

    ''' <summary>
    ''' 処理出来たファイルの場所及びファイル名 (AESCrypto.DecryptFile が設定します)
    ''' </summary>
    Public DecryptFl As String = ""

End Module
