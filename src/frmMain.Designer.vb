<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.btnEncrypt = New System.Windows.Forms.Button()
        Me.btnDecrypt = New System.Windows.Forms.Button()
        Me.btnOrgName = New System.Windows.Forms.Button()
        Me.Comment = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "対象ファイル"
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(110, 14)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(440, 19)
        Me.txtFile.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "処理先フォルダ"
        '
        'txtFolder
        '
        Me.txtFolder.Location = New System.Drawing.Point(110, 46)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(440, 19)
        Me.txtFolder.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "パスワード"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(110, 78)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(200, 19)
        Me.txtPassword.TabIndex = 5
        '
        'btnEncrypt
        '
        Me.btnEncrypt.Location = New System.Drawing.Point(110, 110)
        Me.btnEncrypt.Name = "btnEncrypt"
        Me.btnEncrypt.Size = New System.Drawing.Size(100, 30)
        Me.btnEncrypt.TabIndex = 6
        Me.btnEncrypt.Text = "暗号化"
        '
        'btnDecrypt
        '
        Me.btnDecrypt.Location = New System.Drawing.Point(220, 110)
        Me.btnDecrypt.Name = "btnDecrypt"
        Me.btnDecrypt.Size = New System.Drawing.Size(100, 30)
        Me.btnDecrypt.TabIndex = 7
        Me.btnDecrypt.Text = "復号化"
        '
        'btnOrgName
        '
        Me.btnOrgName.Location = New System.Drawing.Point(330, 110)
        Me.btnOrgName.Name = "btnOrgName"
        Me.btnOrgName.Size = New System.Drawing.Size(100, 30)
        Me.btnOrgName.TabIndex = 8
        Me.btnOrgName.Text = "元ファイル名"
        '
        'Comment
        '
        Me.Comment.Location = New System.Drawing.Point(12, 152)
        Me.Comment.Name = "Comment"
        Me.Comment.Size = New System.Drawing.Size(538, 40)
        Me.Comment.TabIndex = 9
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(564, 201)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFolder)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.btnEncrypt)
        Me.Controls.Add(Me.btnDecrypt)
        Me.Controls.Add(Me.btnOrgName)
        Me.Controls.Add(Me.Comment)
        Me.Name = "frmMain"
        Me.Text = "quabeNo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnEncrypt As System.Windows.Forms.Button
    Friend WithEvents btnDecrypt As System.Windows.Forms.Button
    Friend WithEvents btnOrgName As System.Windows.Forms.Button
    Friend WithEvents Comment As System.Windows.Forms.Label
End Class
