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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.BtnOpen = New System.Windows.Forms.Button()
        Me.PerformanceName = New System.Windows.Forms.TextBox()
        Me.CommonEdit = New System.Windows.Forms.Button()
        Me.GetCurrent = New System.Windows.Forms.Button()
        Me.BtnReadDump = New System.Windows.Forms.Button()
        Me.PerformanceTBL = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PerfChange = New System.Windows.Forms.Button()
        Me.PortSelect = New System.Windows.Forms.ComboBox()
        Me.KeyboardPanel = New System.Windows.Forms.Panel()
        Me.AboutBtn = New System.Windows.Forms.Button()
        Me.SuperKnobEdit = New System.Windows.Forms.Button()
        Me.LocalControlSw = New System.Windows.Forms.CheckBox()
        Me.DirectMonitorSw = New System.Windows.Forms.CheckBox()
        Me.arpMasterSw = New System.Windows.Forms.CheckBox()
        Me.MotionSeqEdit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BtnOpen
        '
        Me.BtnOpen.Location = New System.Drawing.Point(192, 8)
        Me.BtnOpen.Name = "BtnOpen"
        Me.BtnOpen.Size = New System.Drawing.Size(75, 23)
        Me.BtnOpen.TabIndex = 7
        Me.BtnOpen.TabStop = False
        Me.BtnOpen.Text = "OPEN"
        Me.BtnOpen.UseVisualStyleBackColor = True
        '
        'PerformanceName
        '
        Me.PerformanceName.Font = New System.Drawing.Font("MS UI Gothic", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PerformanceName.Location = New System.Drawing.Point(13, 70)
        Me.PerformanceName.Name = "PerformanceName"
        Me.PerformanceName.ReadOnly = True
        Me.PerformanceName.Size = New System.Drawing.Size(304, 34)
        Me.PerformanceName.TabIndex = 15
        Me.PerformanceName.TabStop = False
        '
        'CommonEdit
        '
        Me.CommonEdit.BackColor = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CommonEdit.ForeColor = System.Drawing.Color.White
        Me.CommonEdit.Location = New System.Drawing.Point(790, 76)
        Me.CommonEdit.Name = "CommonEdit"
        Me.CommonEdit.Size = New System.Drawing.Size(85, 23)
        Me.CommonEdit.TabIndex = 16
        Me.CommonEdit.TabStop = False
        Me.CommonEdit.Text = "CommonEdit"
        Me.CommonEdit.UseVisualStyleBackColor = False
        '
        'GetCurrent
        '
        Me.GetCurrent.Location = New System.Drawing.Point(790, 47)
        Me.GetCurrent.Name = "GetCurrent"
        Me.GetCurrent.Size = New System.Drawing.Size(85, 23)
        Me.GetCurrent.TabIndex = 17
        Me.GetCurrent.TabStop = False
        Me.GetCurrent.Text = "Data再取得"
        Me.GetCurrent.UseVisualStyleBackColor = True
        '
        'BtnReadDump
        '
        Me.BtnReadDump.Location = New System.Drawing.Point(684, 5)
        Me.BtnReadDump.Name = "BtnReadDump"
        Me.BtnReadDump.Size = New System.Drawing.Size(75, 23)
        Me.BtnReadDump.TabIndex = 18
        Me.BtnReadDump.Text = "ReadDump"
        Me.BtnReadDump.UseVisualStyleBackColor = True
        Me.BtnReadDump.Visible = False
        '
        'PerformanceTBL
        '
        Me.PerformanceTBL.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(202, Byte), Integer))
        Me.PerformanceTBL.ColumnCount = 14
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 44.0!))
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 68.0!))
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.PerformanceTBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 62.0!))
        Me.PerformanceTBL.Location = New System.Drawing.Point(8, 137)
        Me.PerformanceTBL.Margin = New System.Windows.Forms.Padding(0)
        Me.PerformanceTBL.Name = "PerformanceTBL"
        Me.PerformanceTBL.RowCount = 16
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.PerformanceTBL.Size = New System.Drawing.Size(901, 463)
        Me.PerformanceTBL.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 116)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(890, 12)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "No.  Solo    Name                              Category              SubCategory        Type    ArpSw    ArpOnly  ArpHold      Var        Rev         Detail...         Save...        Load..."
        '
        'PerfChange
        '
        Me.PerfChange.BackColor = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.PerfChange.ForeColor = System.Drawing.Color.White
        Me.PerfChange.Location = New System.Drawing.Point(323, 81)
        Me.PerfChange.Name = "PerfChange"
        Me.PerfChange.Size = New System.Drawing.Size(99, 23)
        Me.PerfChange.TabIndex = 22
        Me.PerfChange.Text = "Perf. Change"
        Me.PerfChange.UseVisualStyleBackColor = False
        '
        'PortSelect
        '
        Me.PortSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PortSelect.FormattingEnabled = True
        Me.PortSelect.Location = New System.Drawing.Point(15, 10)
        Me.PortSelect.Name = "PortSelect"
        Me.PortSelect.Size = New System.Drawing.Size(171, 20)
        Me.PortSelect.TabIndex = 23
        '
        'KeyboardPanel
        '
        Me.KeyboardPanel.Location = New System.Drawing.Point(15, 613)
        Me.KeyboardPanel.Name = "KeyboardPanel"
        Me.KeyboardPanel.Size = New System.Drawing.Size(800, 106)
        Me.KeyboardPanel.TabIndex = 24
        '
        'AboutBtn
        '
        Me.AboutBtn.Location = New System.Drawing.Point(761, 4)
        Me.AboutBtn.Name = "AboutBtn"
        Me.AboutBtn.Size = New System.Drawing.Size(148, 23)
        Me.AboutBtn.TabIndex = 25
        Me.AboutBtn.Text = "MONTAGE Editorについて..."
        Me.AboutBtn.UseVisualStyleBackColor = True
        '
        'SuperKnobEdit
        '
        Me.SuperKnobEdit.BackColor = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.SuperKnobEdit.ForeColor = System.Drawing.Color.White
        Me.SuperKnobEdit.Location = New System.Drawing.Point(684, 76)
        Me.SuperKnobEdit.Name = "SuperKnobEdit"
        Me.SuperKnobEdit.Size = New System.Drawing.Size(75, 23)
        Me.SuperKnobEdit.TabIndex = 26
        Me.SuperKnobEdit.TabStop = False
        Me.SuperKnobEdit.Text = "SuperKnob"
        Me.SuperKnobEdit.UseVisualStyleBackColor = False
        '
        'LocalControlSw
        '
        Me.LocalControlSw.AutoSize = True
        Me.LocalControlSw.Location = New System.Drawing.Point(323, 12)
        Me.LocalControlSw.Name = "LocalControlSw"
        Me.LocalControlSw.Size = New System.Drawing.Size(88, 16)
        Me.LocalControlSw.TabIndex = 29
        Me.LocalControlSw.Text = "LocalControl"
        Me.LocalControlSw.UseVisualStyleBackColor = True
        '
        'DirectMonitorSw
        '
        Me.DirectMonitorSw.AutoSize = True
        Me.DirectMonitorSw.Location = New System.Drawing.Point(323, 34)
        Me.DirectMonitorSw.Name = "DirectMonitorSw"
        Me.DirectMonitorSw.Size = New System.Drawing.Size(93, 16)
        Me.DirectMonitorSw.TabIndex = 30
        Me.DirectMonitorSw.Text = "DirectMonitor"
        Me.DirectMonitorSw.UseVisualStyleBackColor = True
        '
        'arpMasterSw
        '
        Me.arpMasterSw.AutoSize = True
        Me.arpMasterSw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.arpMasterSw.Location = New System.Drawing.Point(459, 85)
        Me.arpMasterSw.Name = "arpMasterSw"
        Me.arpMasterSw.Size = New System.Drawing.Size(92, 16)
        Me.arpMasterSw.TabIndex = 31
        Me.arpMasterSw.Text = "ArpMasterSw"
        Me.arpMasterSw.UseVisualStyleBackColor = True
        '
        'MotionSeqEdit
        '
        Me.MotionSeqEdit.BackColor = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.MotionSeqEdit.ForeColor = System.Drawing.Color.White
        Me.MotionSeqEdit.Location = New System.Drawing.Point(684, 47)
        Me.MotionSeqEdit.Name = "MotionSeqEdit"
        Me.MotionSeqEdit.Size = New System.Drawing.Size(75, 23)
        Me.MotionSeqEdit.TabIndex = 32
        Me.MotionSeqEdit.TabStop = False
        Me.MotionSeqEdit.Text = "MotionSeq"
        Me.MotionSeqEdit.UseVisualStyleBackColor = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(201, Byte), Integer), CType(CType(177, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(915, 731)
        Me.Controls.Add(Me.MotionSeqEdit)
        Me.Controls.Add(Me.arpMasterSw)
        Me.Controls.Add(Me.DirectMonitorSw)
        Me.Controls.Add(Me.LocalControlSw)
        Me.Controls.Add(Me.SuperKnobEdit)
        Me.Controls.Add(Me.AboutBtn)
        Me.Controls.Add(Me.KeyboardPanel)
        Me.Controls.Add(Me.PortSelect)
        Me.Controls.Add(Me.PerfChange)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PerformanceTBL)
        Me.Controls.Add(Me.BtnReadDump)
        Me.Controls.Add(Me.GetCurrent)
        Me.Controls.Add(Me.CommonEdit)
        Me.Controls.Add(Me.PerformanceName)
        Me.Controls.Add(Me.BtnOpen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Form1"
        Me.Text = "MONTAGE Editor"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnOpen As System.Windows.Forms.Button
    Friend WithEvents PerformanceName As System.Windows.Forms.TextBox
    Friend WithEvents CommonEdit As System.Windows.Forms.Button
    Friend WithEvents GetCurrent As System.Windows.Forms.Button
    Friend WithEvents BtnReadDump As System.Windows.Forms.Button
    Friend WithEvents PerformanceTBL As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PerfChange As System.Windows.Forms.Button
    Friend WithEvents PortSelect As System.Windows.Forms.ComboBox
    Friend WithEvents KeyboardPanel As System.Windows.Forms.Panel
    Friend WithEvents AboutBtn As System.Windows.Forms.Button
    Friend WithEvents SuperKnobEdit As System.Windows.Forms.Button
    Friend WithEvents LocalControlSw As System.Windows.Forms.CheckBox
    Friend WithEvents DirectMonitorSw As System.Windows.Forms.CheckBox
    Friend WithEvents arpMasterSw As System.Windows.Forms.CheckBox
    Friend WithEvents MotionSeqEdit As System.Windows.Forms.Button

End Class
