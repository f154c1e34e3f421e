Namespace MelreRia
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class DataExportForm
        Inherits System.Windows.Forms.Form

        'Form 重写 Dispose，以清理组件列表。
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents cmbLayer As System.Windows.Forms.ComboBox
        Friend WithEvents bntOK As System.Windows.Forms.Button
        Friend WithEvents bntCancel As System.Windows.Forms.Button
        Friend WithEvents rdGRD As System.Windows.Forms.RadioButton
        Friend WithEvents rdDXF As System.Windows.Forms.RadioButton
        Friend WithEvents rdSHP As System.Windows.Forms.RadioButton

        'Windows 窗体设计器所必需的
        Private components As System.ComponentModel.IContainer

        '注意: 以下过程是 Windows 窗体设计器所必需的
        '可以使用 Windows 窗体设计器修改它。  
        '不要使用代码编辑器修改它。
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.Label1 = New System.Windows.Forms.Label
            Me.cmbLayer = New System.Windows.Forms.ComboBox
            Me.GroupBox1 = New System.Windows.Forms.GroupBox
            Me.rdDXF = New System.Windows.Forms.RadioButton
            Me.rdSHP = New System.Windows.Forms.RadioButton
            Me.rdGRD = New System.Windows.Forms.RadioButton
            Me.bntOK = New System.Windows.Forms.Button
            Me.bntCancel = New System.Windows.Forms.Button
            Me.GroupBox1.SuspendLayout()
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 21)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(48, 16)
            Me.Label1.TabIndex = 0
            Me.Label1.Text = "图层："
            '
            'cmbLayer
            '
            Me.cmbLayer.Location = New System.Drawing.Point(56, 16)
            Me.cmbLayer.Name = "cmbLayer"
            Me.cmbLayer.Size = New System.Drawing.Size(160, 20)
            Me.cmbLayer.TabIndex = 1
            '
            'GroupBox1
            '
            Me.GroupBox1.Controls.Add(Me.rdDXF)
            Me.GroupBox1.Controls.Add(Me.rdSHP)
            Me.GroupBox1.Controls.Add(Me.rdGRD)
            Me.GroupBox1.Location = New System.Drawing.Point(8, 56)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(206, 104)
            Me.GroupBox1.TabIndex = 2
            Me.GroupBox1.TabStop = False
            Me.GroupBox1.Text = "输出格式"
            '
            'rdDXF
            '
            Me.rdDXF.Location = New System.Drawing.Point(16, 64)
            Me.rdDXF.Name = "rdDXF"
            Me.rdDXF.Size = New System.Drawing.Size(96, 16)
            Me.rdDXF.TabIndex = 1
            Me.rdDXF.Text = ".DXF"
            '
            'rdSHP
            '
            Me.rdSHP.Checked = True
            Me.rdSHP.Location = New System.Drawing.Point(16, 26)
            Me.rdSHP.Name = "rdSHP"
            Me.rdSHP.Size = New System.Drawing.Size(96, 16)
            Me.rdSHP.TabIndex = 0
            Me.rdSHP.TabStop = True
            Me.rdSHP.Text = ".SHP"
            '
            'rdGRD
            '
            Me.rdGRD.Location = New System.Drawing.Point(120, 48)
            Me.rdGRD.Name = "rdGRD"
            Me.rdGRD.Size = New System.Drawing.Size(64, 16)
            Me.rdGRD.TabIndex = 2
            Me.rdGRD.Text = "栅格格式"
            Me.rdGRD.Visible = False
            '
            'bntOK
            '
            Me.bntOK.Location = New System.Drawing.Point(240, 96)
            Me.bntOK.Name = "bntOK"
            Me.bntOK.Size = New System.Drawing.Size(80, 24)
            Me.bntOK.TabIndex = 3
            Me.bntOK.Text = "确 定"
            '
            'bntCancel
            '
            Me.bntCancel.Location = New System.Drawing.Point(240, 134)
            Me.bntCancel.Name = "bntCancel"
            Me.bntCancel.Size = New System.Drawing.Size(80, 24)
            Me.bntCancel.TabIndex = 4
            Me.bntCancel.Text = "关 闭"
            '
            'DataExportForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
            Me.ClientSize = New System.Drawing.Size(346, 176)
            Me.Controls.Add(Me.bntCancel)
            Me.Controls.Add(Me.bntOK)
            Me.Controls.Add(Me.GroupBox1)
            Me.Controls.Add(Me.cmbLayer)
            Me.Controls.Add(Me.Label1)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "DataExportForm"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "指定图层数据输出"
            Me.GroupBox1.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
