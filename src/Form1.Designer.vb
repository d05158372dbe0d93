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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnTopSelectedUnit = New System.Windows.Forms.Button()
        Me.btnLastSelectedUnit = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.btnSaveAsGif = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(191, 95)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(633, 464)
        Me.Panel1.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(12, 96)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(160, 462)
        Me.Panel2.TabIndex = 3
        '
        'btnTopSelectedUnit
        '
        Me.btnTopSelectedUnit.Location = New System.Drawing.Point(125, 12)
        Me.btnTopSelectedUnit.Name = "btnTopSelectedUnit"
        Me.btnTopSelectedUnit.Size = New System.Drawing.Size(171, 23)
        Me.btnTopSelectedUnit.TabIndex = 4
        Me.btnTopSelectedUnit.Text = "選択した図形を最前面にする"
        Me.btnTopSelectedUnit.UseVisualStyleBackColor = True
        '
        'btnLastSelectedUnit
        '
        Me.btnLastSelectedUnit.Location = New System.Drawing.Point(125, 41)
        Me.btnLastSelectedUnit.Name = "btnLastSelectedUnit"
        Me.btnLastSelectedUnit.Size = New System.Drawing.Size(171, 23)
        Me.btnLastSelectedUnit.TabIndex = 5
        Me.btnLastSelectedUnit.Text = "選択した図形を最背面にする"
        Me.btnLastSelectedUnit.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 12
        Me.ListBox1.Location = New System.Drawing.Point(383, 12)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(441, 76)
        Me.ListBox1.TabIndex = 6
        '
        'btnSaveAsGif
        '
        Me.btnSaveAsGif.Location = New System.Drawing.Point(125, 70)
        Me.btnSaveAsGif.Name = "btnSaveAsGif"
        Me.btnSaveAsGif.Size = New System.Drawing.Size(171, 23)
        Me.btnSaveAsGif.TabIndex = 7
        Me.btnSaveAsGif.Text = "pngとして保存"
        Me.btnSaveAsGif.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 41)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(302, 12)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 9
        Me.btnClear.Text = "クリア"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(836, 582)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.btnSaveAsGif)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.btnLastSelectedUnit)
        Me.Controls.Add(Me.btnTopSelectedUnit)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Button1)
        Me.DoubleBuffered = True
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents btnTopSelectedUnit As Button
    Friend WithEvents btnLastSelectedUnit As Button
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents btnSaveAsGif As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents btnClear As Button
End Class
