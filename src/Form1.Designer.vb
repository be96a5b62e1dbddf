<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.btExcelSaveFileDialog = New System.Windows.Forms.Button()
        Me.btAppClose = New System.Windows.Forms.Button()
        Me.btExcelOpenFileDialog = New System.Windows.Forms.Button()
        Me.gbxConvert = New System.Windows.Forms.GroupBox()
        Me.btMojikyoCharToNum = New System.Windows.Forms.Button()
        Me.btMojikyoNumToChar = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.gbxConvert.SuspendLayout()
        Me.SuspendLayout()
        '
        'btExcelSaveFileDialog
        '
        Me.btExcelSaveFileDialog.Location = New System.Drawing.Point(225, 63)
        Me.btExcelSaveFileDialog.Name = "btExcelSaveFileDialog"
        Me.btExcelSaveFileDialog.Size = New System.Drawing.Size(66, 31)
        Me.btExcelSaveFileDialog.TabIndex = 17
        Me.btExcelSaveFileDialog.Text = "閉じる"
        Me.btExcelSaveFileDialog.UseVisualStyleBackColor = True
        '
        'btAppClose
        '
        Me.btAppClose.Location = New System.Drawing.Point(225, 127)
        Me.btAppClose.Name = "btAppClose"
        Me.btAppClose.Size = New System.Drawing.Size(66, 31)
        Me.btAppClose.TabIndex = 15
        Me.btAppClose.Text = "終了"
        Me.btAppClose.UseVisualStyleBackColor = True
        '
        'btExcelOpenFileDialog
        '
        Me.btExcelOpenFileDialog.Location = New System.Drawing.Point(225, 26)
        Me.btExcelOpenFileDialog.Name = "btExcelOpenFileDialog"
        Me.btExcelOpenFileDialog.Size = New System.Drawing.Size(66, 31)
        Me.btExcelOpenFileDialog.TabIndex = 13
        Me.btExcelOpenFileDialog.Text = "開く"
        Me.btExcelOpenFileDialog.UseVisualStyleBackColor = True
        '
        'gbxConvert
        '
        Me.gbxConvert.Controls.Add(Me.btMojikyoCharToNum)
        Me.gbxConvert.Controls.Add(Me.btMojikyoNumToChar)
        Me.gbxConvert.Location = New System.Drawing.Point(12, 3)
        Me.gbxConvert.Name = "gbxConvert"
        Me.gbxConvert.Size = New System.Drawing.Size(196, 170)
        Me.gbxConvert.TabIndex = 14
        Me.gbxConvert.TabStop = False
        '
        'btMojikyoCharToNum
        '
        Me.btMojikyoCharToNum.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btMojikyoCharToNum.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btMojikyoCharToNum.Location = New System.Drawing.Point(31, 95)
        Me.btMojikyoCharToNum.Name = "btMojikyoCharToNum"
        Me.btMojikyoCharToNum.Size = New System.Drawing.Size(129, 38)
        Me.btMojikyoCharToNum.TabIndex = 1
        Me.btMojikyoCharToNum.Text = "番号　⇦　文字"
        Me.btMojikyoCharToNum.UseVisualStyleBackColor = False
        '
        'btMojikyoNumToChar
        '
        Me.btMojikyoNumToChar.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btMojikyoNumToChar.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btMojikyoNumToChar.Location = New System.Drawing.Point(31, 45)
        Me.btMojikyoNumToChar.Name = "btMojikyoNumToChar"
        Me.btMojikyoNumToChar.Size = New System.Drawing.Size(129, 38)
        Me.btMojikyoNumToChar.TabIndex = 0
        Me.btMojikyoNumToChar.Text = "番号　⇨　文字"
        Me.btMojikyoNumToChar.UseVisualStyleBackColor = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(305, 185)
        Me.Controls.Add(Me.btExcelSaveFileDialog)
        Me.Controls.Add(Me.btAppClose)
        Me.Controls.Add(Me.btExcelOpenFileDialog)
        Me.Controls.Add(Me.gbxConvert)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.Text = "Excel 文字鏡変換　1.00"
        Me.TopMost = True
        Me.gbxConvert.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btExcelSaveFileDialog As System.Windows.Forms.Button
    Friend WithEvents btAppClose As System.Windows.Forms.Button
    Friend WithEvents btExcelOpenFileDialog As System.Windows.Forms.Button
    Friend WithEvents gbxConvert As System.Windows.Forms.GroupBox
    Friend WithEvents btMojikyoCharToNum As System.Windows.Forms.Button
    Friend WithEvents btMojikyoNumToChar As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog

End Class
