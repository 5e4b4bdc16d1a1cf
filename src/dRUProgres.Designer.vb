<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRUProgres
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
        Me.components = New System.ComponentModel.Container()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.labelBackup = New System.Windows.Forms.Label()
        Me.labelFileName = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.progressBar1 = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.Location = New System.Drawing.Point(47, 83)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(118, 27)
        Me.buttonCancel.TabIndex = 0
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'labelBackup
        '
        Me.labelBackup.Location = New System.Drawing.Point(-3, 5)
        Me.labelBackup.Name = "labelBackup"
        Me.labelBackup.Size = New System.Drawing.Size(226, 27)
        Me.labelBackup.TabIndex = 1
        Me.labelBackup.Text = "バックアップ中"
        Me.labelBackup.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labelFileName
        '
        Me.labelFileName.Location = New System.Drawing.Point(2, 26)
        Me.labelFileName.Name = "labelFileName"
        Me.labelFileName.Size = New System.Drawing.Size(221, 27)
        Me.labelFileName.TabIndex = 2
        Me.labelFileName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'progressBar1
        '
        Me.progressBar1.Location = New System.Drawing.Point(20, 52)
        Me.progressBar1.Name = "progressBar1"
        Me.progressBar1.Size = New System.Drawing.Size(181, 23)
        Me.progressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.progressBar1.TabIndex = 3
        '
        'dRUProgres
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(224, 127)
        Me.ControlBox = False
        Me.Controls.Add(Me.progressBar1)
        Me.Controls.Add(Me.labelFileName)
        Me.Controls.Add(Me.labelBackup)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "dRUProgres"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dRUProgres"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents labelBackup As System.Windows.Forms.Label
    Friend WithEvents labelFileName As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents progressBar1 As System.Windows.Forms.ProgressBar
End Class
