<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents CM_label_01 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.ListBox3 = New System.Windows.Forms.ListBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.ListBox4 = New System.Windows.Forms.ListBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CM_label_01 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.WebBrowser2 = New System.Windows.Forms.WebBrowser()
        Me.WebBrowser3 = New System.Windows.Forms.WebBrowser()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(8, 4)
        Me.CheckBox1.Size = New System.Drawing.Size(120, 20)
        Me.CheckBox1.Text = "出題条件"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ListBox1)
        Me.GroupBox1.Controls.Add(Me.ListBox2)
        Me.GroupBox1.Controls.Add(Me.CheckBox2)
        Me.GroupBox1.Controls.Add(Me.ListBox3)
        Me.GroupBox1.Controls.Add(Me.CheckBox5)
        Me.GroupBox1.Controls.Add(Me.ListBox4)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 26)
        Me.GroupBox1.Size = New System.Drawing.Size(460, 380)
        Me.GroupBox1.Text = "出題条件"
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(8, 20)
        Me.ListBox1.Size = New System.Drawing.Size(120, 200)
        '
        'ListBox2
        '
        Me.ListBox2.Location = New System.Drawing.Point(136, 20)
        Me.ListBox2.Size = New System.Drawing.Size(150, 200)
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(136, 224)
        Me.CheckBox2.Size = New System.Drawing.Size(100, 20)
        Me.CheckBox2.Text = "反転"
        '
        'ListBox3
        '
        Me.ListBox3.Location = New System.Drawing.Point(294, 20)
        Me.ListBox3.Size = New System.Drawing.Size(158, 200)
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(294, 224)
        Me.CheckBox5.Size = New System.Drawing.Size(100, 20)
        Me.CheckBox5.Text = "反転"
        '
        'ListBox4
        '
        Me.ListBox4.Location = New System.Drawing.Point(8, 250)
        Me.ListBox4.Size = New System.Drawing.Size(120, 40)
        Me.ListBox4.Visible = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(8, 340)
        Me.Button4.Size = New System.Drawing.Size(100, 28)
        Me.Button4.Text = "問題出力"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(352, 340)
        Me.Button1.Size = New System.Drawing.Size(100, 28)
        Me.Button1.Text = "Go"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.WebBrowser1)
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 26)
        Me.GroupBox3.Size = New System.Drawing.Size(G_3_W, 380)
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 20)
        Me.WebBrowser1.Size = New System.Drawing.Size(454, 310)
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(8, 344)
        Me.TextBox1.Size = New System.Drawing.Size(100, 20)
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(352, 340)
        Me.Button2.Size = New System.Drawing.Size(100, 28)
        Me.Button2.Text = "終了"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 410)
        Me.Label1.Size = New System.Drawing.Size(460, 32)
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(476, 410)
        Me.TextBox2.Size = New System.Drawing.Size(100, 20)
        Me.TextBox2.Visible = False
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(476, 4)
        Me.CheckBox3.Size = New System.Drawing.Size(140, 20)
        Me.CheckBox3.Text = "甲式"
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(476, 26)
        Me.CheckBox4.Size = New System.Drawing.Size(140, 20)
        Me.CheckBox4.Text = "CM"
        Me.CheckBox4.Checked = True
        '
        'CM_label_01
        '
        Me.CM_label_01.Location = New System.Drawing.Point(476, 48)
        Me.CM_label_01.Size = New System.Drawing.Size(140, 20)
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(476, 70)
        Me.Button3.Size = New System.Drawing.Size(140, 24)
        Me.Button3.Text = "CM"
        '
        'WebBrowser2
        '
        Me.WebBrowser2.Location = New System.Drawing.Point(476, 100)
        Me.WebBrowser2.Size = New System.Drawing.Size(140, 70)
        '
        'WebBrowser3
        '
        Me.WebBrowser3.Location = New System.Drawing.Point(476, 180)
        Me.WebBrowser3.Size = New System.Drawing.Size(140, 70)
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(624, 441)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.CM_label_01)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.WebBrowser2)
        Me.Controls.Add(Me.WebBrowser3)
        Me.Name = "Form1"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
        Me.CheckBox1.Checked = True

    End Sub
End Class
