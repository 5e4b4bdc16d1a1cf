<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fRUUpdate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fRUUpdate))
        Me.labelStatus = New System.Windows.Forms.Label()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.buttonDown = New System.Windows.Forms.Button()
        Me.buttonClose = New System.Windows.Forms.Button()
        Me.rtxtNewest = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'labelStatus
        '
        Me.labelStatus.AutoSize = True
        Me.labelStatus.Location = New System.Drawing.Point(20, 13)
        Me.labelStatus.Name = "labelStatus"
        Me.labelStatus.Size = New System.Drawing.Size(146, 13)
        Me.labelStatus.TabIndex = 0
        Me.labelStatus.Text = "使用中のバージョンは1.1.1.1です"
        '
        'buttonRun
        '
        Me.buttonRun.AutoSize = True
        Me.buttonRun.Location = New System.Drawing.Point(18, 166)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.Size = New System.Drawing.Size(103, 23)
        Me.buttonRun.TabIndex = 2
        Me.buttonRun.Text = "バージョンアップ実行"
        Me.buttonRun.UseVisualStyleBackColor = True
        '
        'buttonDown
        '
        Me.buttonDown.AutoSize = True
        Me.buttonDown.Location = New System.Drawing.Point(262, 166)
        Me.buttonDown.Name = "buttonDown"
        Me.buttonDown.Size = New System.Drawing.Size(103, 23)
        Me.buttonDown.TabIndex = 3
        Me.buttonDown.Text = "バージョンダウン"
        Me.buttonDown.UseVisualStyleBackColor = True
        '
        'buttonClose
        '
        Me.buttonClose.AutoSize = True
        Me.buttonClose.Location = New System.Drawing.Point(140, 166)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Size = New System.Drawing.Size(103, 23)
        Me.buttonClose.TabIndex = 4
        Me.buttonClose.Text = "終了"
        Me.buttonClose.UseVisualStyleBackColor = True
        '
        'rtxtNewest
        '
        Me.rtxtNewest.BackColor = System.Drawing.SystemColors.Control
        Me.rtxtNewest.Location = New System.Drawing.Point(12, 40)
        Me.rtxtNewest.Name = "rtxtNewest"
        Me.rtxtNewest.ReadOnly = True
        Me.rtxtNewest.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtxtNewest.Size = New System.Drawing.Size(361, 115)
        Me.rtxtNewest.TabIndex = 5
        Me.rtxtNewest.Text = ""
        '
        'fRUUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(385, 203)
        Me.Controls.Add(Me.rtxtNewest)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.buttonDown)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.labelStatus)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fRUUpdate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "楽送　バージョンアップ"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelStatus As System.Windows.Forms.Label
    Friend WithEvents buttonRun As System.Windows.Forms.Button
    Friend WithEvents buttonDown As System.Windows.Forms.Button
    Friend WithEvents buttonClose As System.Windows.Forms.Button
    Friend WithEvents rtxtNewest As System.Windows.Forms.RichTextBox

End Class
