<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fRUDownList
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.labelHint = New System.Windows.Forms.Label()
        Me.listFolder = New System.Windows.Forms.ListView()
        Me.retDatetime = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.FileVersion = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.FolderName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.buttonClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.Location = New System.Drawing.Point(10, 10)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.Size = New System.Drawing.Size(142, 13)
        Me.labelHint.TabIndex = 0
        Me.labelHint.Text = "戻すバージョンを選んでください。"
        '
        'listFolder
        '
        Me.listFolder.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.retDatetime, Me.FileVersion, Me.FolderName})
        Me.listFolder.FullRowSelect = True
        Me.listFolder.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.listFolder.Location = New System.Drawing.Point(10, 40)
        Me.listFolder.MultiSelect = False
        Me.listFolder.Name = "listFolder"
        Me.listFolder.Size = New System.Drawing.Size(291, 239)
        Me.listFolder.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.listFolder.TabIndex = 1
        Me.listFolder.UseCompatibleStateImageBehavior = False
        Me.listFolder.View = System.Windows.Forms.View.Details
        '
        'retDatetime
        '
        Me.retDatetime.Text = "実施日時"
        Me.retDatetime.Width = 140
        '
        'FileVersion
        '
        Me.FileVersion.Text = "保存システムのバージョン"
        Me.FileVersion.Width = 130
        '
        'FolderName
        '
        Me.FolderName.Text = ""
        Me.FolderName.Width = 0
        '
        'buttonRun
        '
        Me.buttonRun.Location = New System.Drawing.Point(13, 293)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.Size = New System.Drawing.Size(75, 23)
        Me.buttonRun.TabIndex = 2
        Me.buttonRun.Text = "実　行"
        Me.buttonRun.UseVisualStyleBackColor = True
        '
        'buttonClose
        '
        Me.buttonClose.Location = New System.Drawing.Point(222, 293)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Size = New System.Drawing.Size(75, 23)
        Me.buttonClose.TabIndex = 3
        Me.buttonClose.Text = "閉じる"
        Me.buttonClose.UseVisualStyleBackColor = True
        '
        'fRUDownList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(313, 328)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.listFolder)
        Me.Controls.Add(Me.labelHint)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fRUDownList"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "fRDownList"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents labelHint As System.Windows.Forms.Label
    Friend WithEvents listFolder As System.Windows.Forms.ListView
    Friend WithEvents retDatetime As System.Windows.Forms.ColumnHeader
    Friend WithEvents FileVersion As System.Windows.Forms.ColumnHeader
    Friend WithEvents FolderName As System.Windows.Forms.ColumnHeader
    Friend WithEvents buttonRun As System.Windows.Forms.Button
    Friend WithEvents buttonClose As System.Windows.Forms.Button
End Class
