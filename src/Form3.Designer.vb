<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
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
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ComboBox6 = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ComboBox7 = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ComboBox8 = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ComboBox9 = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ComboBox10 = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.ComboBox11 = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.ComboBox12 = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Size = New System.Drawing.Size(150, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Hamlog.hdb のパス"
        Me.Label1.Name = "Label1"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(190, 12)
        Me.TextBox1.Size = New System.Drawing.Size(330, 19)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Name = "TextBox1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Size = New System.Drawing.Size(150, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Hamlog.hdb へ自動転送"
        Me.Label2.Name = "Label2"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"Yes", "No"})
        Me.ComboBox1.Location = New System.Drawing.Point(190, 38)
        Me.ComboBox1.Size = New System.Drawing.Size(150, 20)
        Me.ComboBox1.TabIndex = 3
        Me.ComboBox1.Name = "ComboBox1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 68)
        Me.Label3.Size = New System.Drawing.Size(150, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Hamlog 自動保存"
        Me.Label3.Name = "Label3"
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {"Yes", "No"})
        Me.ComboBox2.Location = New System.Drawing.Point(190, 64)
        Me.ComboBox2.Size = New System.Drawing.Size(150, 20)
        Me.ComboBox2.TabIndex = 5
        Me.ComboBox2.Name = "ComboBox2"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 94)
        Me.Label4.Size = New System.Drawing.Size(150, 12)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "JTDX の log ファイル"
        Me.Label4.Name = "Label4"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(190, 90)
        Me.TextBox2.Size = New System.Drawing.Size(330, 19)
        Me.TextBox2.TabIndex = 7
        Me.TextBox2.Name = "TextBox2"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 120)
        Me.Label5.Size = New System.Drawing.Size(150, 12)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "WSJT-X の log ファイル"
        Me.Label5.Name = "Label5"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(190, 116)
        Me.TextBox3.Size = New System.Drawing.Size(330, 19)
        Me.TextBox3.TabIndex = 9
        Me.TextBox3.Name = "TextBox3"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 146)
        Me.Label6.Size = New System.Drawing.Size(150, 12)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Hamlog の時刻"
        Me.Label6.Name = "Label6"
        '
        'ComboBox3
        '
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Items.AddRange(New Object() {"all_utc", "all_jst", "ja_jst"})
        Me.ComboBox3.Location = New System.Drawing.Point(190, 142)
        Me.ComboBox3.Size = New System.Drawing.Size(150, 20)
        Me.ComboBox3.TabIndex = 11
        Me.ComboBox3.Name = "ComboBox3"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 172)
        Me.Label7.Size = New System.Drawing.Size(150, 12)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "QSL 欄"
        Me.Label7.Name = "Label7"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(190, 168)
        Me.TextBox4.Size = New System.Drawing.Size(330, 19)
        Me.TextBox4.TabIndex = 13
        Me.TextBox4.Name = "TextBox4"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 198)
        Me.Label8.Size = New System.Drawing.Size(150, 12)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Rmks1 の項目順"
        Me.Label8.Name = "Label8"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(190, 194)
        Me.TextBox5.Size = New System.Drawing.Size(330, 19)
        Me.TextBox5.TabIndex = 15
        Me.TextBox5.Name = "TextBox5"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 224)
        Me.Label9.Size = New System.Drawing.Size(150, 12)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Rmks2 の項目順"
        Me.Label9.Name = "Label9"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(190, 220)
        Me.TextBox6.Size = New System.Drawing.Size(330, 19)
        Me.TextBox6.TabIndex = 17
        Me.TextBox6.Name = "TextBox6"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 250)
        Me.Label10.Size = New System.Drawing.Size(150, 12)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "外部ログ (TCP) で転送"
        Me.Label10.Name = "Label10"
        '
        'ComboBox4
        '
        Me.ComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox4.FormattingEnabled = True
        Me.ComboBox4.Items.AddRange(New Object() {"Yes", "No"})
        Me.ComboBox4.Location = New System.Drawing.Point(190, 246)
        Me.ComboBox4.Size = New System.Drawing.Size(150, 20)
        Me.ComboBox4.TabIndex = 19
        Me.ComboBox4.Name = "ComboBox4"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 276)
        Me.Label11.Size = New System.Drawing.Size(150, 12)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "周波数を Hamlog へ転送"
        Me.Label11.Name = "Label11"
        '
        'ComboBox5
        '
        Me.ComboBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox5.FormattingEnabled = True
        Me.ComboBox5.Items.AddRange(New Object() {"Yes", "No"})
        Me.ComboBox5.Location = New System.Drawing.Point(190, 272)
        Me.ComboBox5.Size = New System.Drawing.Size(150, 20)
        Me.ComboBox5.TabIndex = 21
        Me.ComboBox5.Name = "ComboBox5"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 302)
        Me.Label12.Size = New System.Drawing.Size(150, 12)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "周波数の種類"
        Me.Label12.Name = "Label12"
        '
        'ComboBox6
        '
        Me.ComboBox6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox6.FormattingEnabled = True
        Me.ComboBox6.Items.AddRange(New Object() {"Real_frequency", "Band"})
        Me.ComboBox6.Location = New System.Drawing.Point(190, 298)
        Me.ComboBox6.Size = New System.Drawing.Size(150, 20)
        Me.ComboBox6.TabIndex = 23
        Me.ComboBox6.Name = "ComboBox6"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 328)
        Me.Label13.Size = New System.Drawing.Size(150, 12)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "IP アドレス"
        Me.Label13.Name = "Label13"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(190, 324)
        Me.TextBox7.Size = New System.Drawing.Size(330, 19)
        Me.TextBox7.TabIndex = 25
        Me.TextBox7.Name = "TextBox7"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 354)
        Me.Label14.Size = New System.Drawing.Size(150, 12)
        Me.Label14.TabIndex = 26
        Me.Label14.Text = "eQSL.cc ID"
        Me.Label14.Name = "Label14"
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(190, 350)
        Me.TextBox8.Size = New System.Drawing.Size(330, 19)
        Me.TextBox8.TabIndex = 27
        Me.TextBox8.Name = "TextBox8"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(12, 380)
        Me.Label15.Size = New System.Drawing.Size(150, 12)
        Me.Label15.TabIndex = 28
        Me.Label15.Text = "eQSL.cc パスワード"
        Me.Label15.Name = "Label15"
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(190, 376)
        Me.TextBox9.Size = New System.Drawing.Size(330, 19)
        Me.TextBox9.TabIndex = 29
        Me.TextBox9.PasswordChar = "*"c
        Me.TextBox9.Name = "TextBox9"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(12, 406)
        Me.Label16.Size = New System.Drawing.Size(150, 12)
        Me.Label16.TabIndex = 30
        Me.Label16.Text = "eQSL.cc QTH Nickname"
        Me.Label16.Name = "Label16"
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(190, 402)
        Me.TextBox10.Size = New System.Drawing.Size(330, 19)
        Me.TextBox10.TabIndex = 31
        Me.TextBox10.Name = "TextBox10"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(12, 432)
        Me.Label17.Size = New System.Drawing.Size(150, 12)
        Me.Label17.TabIndex = 32
        Me.Label17.Text = "eQSL.cc へ自動転送"
        Me.Label17.Name = "Label17"
        '
        'ComboBox7
        '
        Me.ComboBox7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox7.FormattingEnabled = True
        Me.ComboBox7.Items.AddRange(New Object() {"Yes", "No"})
        Me.ComboBox7.Location = New System.Drawing.Point(190, 428)
        Me.ComboBox7.Size = New System.Drawing.Size(150, 20)
        Me.ComboBox7.TabIndex = 33
        Me.ComboBox7.Name = "ComboBox7"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(12, 458)
        Me.Label18.Size = New System.Drawing.Size(150, 12)
        Me.Label18.TabIndex = 34
        Me.Label18.Text = "JTAlert の Name を転送"
        Me.Label18.Name = "Label18"
        '
        'ComboBox8
        '
        Me.ComboBox8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox8.FormattingEnabled = True
        Me.ComboBox8.Items.AddRange(New Object() {"Yes", "No"})
        Me.ComboBox8.Location = New System.Drawing.Point(190, 454)
        Me.ComboBox8.Size = New System.Drawing.Size(150, 20)
        Me.ComboBox8.TabIndex = 35
        Me.ComboBox8.Name = "ComboBox8"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(12, 484)
        Me.Label19.Size = New System.Drawing.Size(150, 12)
        Me.Label19.TabIndex = 36
        Me.Label19.Text = "JTAlert の QTH を入れる Rmks"
        Me.Label19.Name = "Label19"
        '
        'ComboBox9
        '
        Me.ComboBox9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox9.FormattingEnabled = True
        Me.ComboBox9.Items.AddRange(New Object() {"Rmk1", "Rmk2"})
        Me.ComboBox9.Location = New System.Drawing.Point(190, 480)
        Me.ComboBox9.Size = New System.Drawing.Size(150, 20)
        Me.ComboBox9.TabIndex = 37
        Me.ComboBox9.Name = "ComboBox9"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(12, 510)
        Me.Label20.Size = New System.Drawing.Size(150, 12)
        Me.Label20.TabIndex = 38
        Me.Label20.Text = "QTH の前に QTH: を付ける"
        Me.Label20.Name = "Label20"
        '
        'ComboBox10
        '
        Me.ComboBox10.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox10.FormattingEnabled = True
        Me.ComboBox10.Items.AddRange(New Object() {"Yes", "No"})
        Me.ComboBox10.Location = New System.Drawing.Point(190, 506)
        Me.ComboBox10.Size = New System.Drawing.Size(150, 20)
        Me.ComboBox10.TabIndex = 39
        Me.ComboBox10.Name = "ComboBox10"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(12, 536)
        Me.Label21.Size = New System.Drawing.Size(150, 12)
        Me.Label21.TabIndex = 40
        Me.Label21.Text = "QRZ.com ID"
        Me.Label21.Name = "Label21"
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(190, 532)
        Me.TextBox11.Size = New System.Drawing.Size(330, 19)
        Me.TextBox11.TabIndex = 41
        Me.TextBox11.Name = "TextBox11"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(12, 562)
        Me.Label22.Size = New System.Drawing.Size(150, 12)
        Me.Label22.TabIndex = 42
        Me.Label22.Text = "WSJT-X UDP (2333) で転送"
        Me.Label22.Name = "Label22"
        '
        'ComboBox11
        '
        Me.ComboBox11.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox11.FormattingEnabled = True
        Me.ComboBox11.Items.AddRange(New Object() {"Yes", "No"})
        Me.ComboBox11.Location = New System.Drawing.Point(190, 558)
        Me.ComboBox11.Size = New System.Drawing.Size(150, 20)
        Me.ComboBox11.TabIndex = 43
        Me.ComboBox11.Name = "ComboBox11"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(12, 588)
        Me.Label23.Size = New System.Drawing.Size(150, 12)
        Me.Label23.TabIndex = 44
        Me.Label23.Text = "JA はゼロレンジ"
        Me.Label23.Name = "Label23"
        '
        'ComboBox12
        '
        Me.ComboBox12.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox12.FormattingEnabled = True
        Me.ComboBox12.Items.AddRange(New Object() {"Yes", "No"})
        Me.ComboBox12.Location = New System.Drawing.Point(190, 584)
        Me.ComboBox12.Size = New System.Drawing.Size(150, 20)
        Me.ComboBox12.TabIndex = 45
        Me.ComboBox12.Name = "ComboBox12"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(340, 618)
        Me.Button1.Size = New System.Drawing.Size(85, 26)
        Me.Button1.TabIndex = 100
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Name = "Button1"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(435, 618)
        Me.Button2.Size = New System.Drawing.Size(85, 26)
        Me.Button2.TabIndex = 101
        Me.Button2.Text = "キャンセル"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Name = "Button2"
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(535, 658)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ComboBox12)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.ComboBox11)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.TextBox11)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.ComboBox10)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.ComboBox9)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.ComboBox8)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.ComboBox7)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TextBox10)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TextBox9)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.TextBox8)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.TextBox7)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.ComboBox6)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.ComboBox5)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.ComboBox4)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.ComboBox3)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents ComboBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents ComboBox12 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
