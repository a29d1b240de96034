<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WaveSearch
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WaveSearch))
        Me.WaveformList = New System.Windows.Forms.ListView()
        Me.PerfNo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PerfName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Category = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Sub_Category = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.NumOfParts = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SubCategory = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SelectedNo = New System.Windows.Forms.TextBox()
        Me.SelectedName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PartN = New System.Windows.Forms.TextBox()
        Me.SearchText = New System.Windows.Forms.TextBox()
        Me.SearchBtn = New System.Windows.Forms.Button()
        Me.SelectedCategory = New System.Windows.Forms.TextBox()
        Me.SelectedSubCategory = New System.Windows.Forms.TextBox()
        Me.KeyboardPanel = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'WaveformList
        '
        Me.WaveformList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.PerfNo, Me.PerfName, Me.Category, Me.Sub_Category, Me.NumOfParts})
        Me.WaveformList.Location = New System.Drawing.Point(61, 42)
        Me.WaveformList.Name = "WaveformList"
        Me.WaveformList.Size = New System.Drawing.Size(740, 295)
        Me.WaveformList.TabIndex = 8
        Me.WaveformList.UseCompatibleStateImageBehavior = False
        Me.WaveformList.View = System.Windows.Forms.View.Details
        '
        'PerfNo
        '
        Me.PerfNo.Text = "No."
        '
        'PerfName
        '
        Me.PerfName.Text = "Name"
        Me.PerfName.Width = 300
        '
        'Category
        '
        Me.Category.Text = "Category"
        Me.Category.Width = 129
        '
        'Sub_Category
        '
        Me.Sub_Category.Text = "SubCategory"
        Me.Sub_Category.Width = 130
        '
        'NumOfParts
        '
        Me.NumOfParts.Text = "NumOfParts"
        Me.NumOfParts.Width = 80
        '
        'SelectedNo
        '
        Me.SelectedNo.Location = New System.Drawing.Point(61, 377)
        Me.SelectedNo.Name = "SelectedNo"
        Me.SelectedNo.ReadOnly = True
        Me.SelectedNo.Size = New System.Drawing.Size(72, 19)
        Me.SelectedNo.TabIndex = 9
        '
        'SelectedName
        '
        Me.SelectedName.Location = New System.Drawing.Point(139, 377)
        Me.SelectedName.Name = "SelectedName"
        Me.SelectedName.ReadOnly = True
        Me.SelectedName.Size = New System.Drawing.Size(271, 19)
        Me.SelectedName.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 24)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Part"
        '
        'PartN
        '
        Me.PartN.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PartN.Location = New System.Drawing.Point(61, 6)
        Me.PartN.Name = "PartN"
        Me.PartN.ReadOnly = True
        Me.PartN.Size = New System.Drawing.Size(53, 31)
        Me.PartN.TabIndex = 12
        '
        'SearchText
        '
        Me.SearchText.Location = New System.Drawing.Point(120, 14)
        Me.SearchText.Name = "SearchText"
        Me.SearchText.Size = New System.Drawing.Size(160, 19)
        Me.SearchText.TabIndex = 13
        '
        'SearchBtn
        '
        Me.SearchBtn.Location = New System.Drawing.Point(294, 9)
        Me.SearchBtn.Name = "SearchBtn"
        Me.SearchBtn.Size = New System.Drawing.Size(75, 23)
        Me.SearchBtn.TabIndex = 14
        Me.SearchBtn.Text = "Search"
        Me.SearchBtn.UseVisualStyleBackColor = True
        '
        'SelectedCategory
        '
        Me.SelectedCategory.Location = New System.Drawing.Point(139, 352)
        Me.SelectedCategory.Name = "SelectedCategory"
        Me.SelectedCategory.ReadOnly = True
        Me.SelectedCategory.Size = New System.Drawing.Size(122, 19)
        Me.SelectedCategory.TabIndex = 15
        '
        'SelectedSubCategory
        '
        Me.SelectedSubCategory.Location = New System.Drawing.Point(267, 352)
        Me.SelectedSubCategory.Name = "SelectedSubCategory"
        Me.SelectedSubCategory.ReadOnly = True
        Me.SelectedSubCategory.Size = New System.Drawing.Size(143, 19)
        Me.SelectedSubCategory.TabIndex = 16
        '
        'KeyboardPanel
        '
        Me.KeyboardPanel.Location = New System.Drawing.Point(16, 402)
        Me.KeyboardPanel.Name = "KeyboardPanel"
        Me.KeyboardPanel.Size = New System.Drawing.Size(823, 100)
        Me.KeyboardPanel.TabIndex = 17
        '
        'WaveSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(862, 509)
        Me.Controls.Add(Me.KeyboardPanel)
        Me.Controls.Add(Me.SelectedSubCategory)
        Me.Controls.Add(Me.SelectedCategory)
        Me.Controls.Add(Me.SearchBtn)
        Me.Controls.Add(Me.SearchText)
        Me.Controls.Add(Me.PartN)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SelectedName)
        Me.Controls.Add(Me.SelectedNo)
        Me.Controls.Add(Me.WaveformList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "WaveSearch"
        Me.Text = "WaveSearch"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents WaveformList As ListView
    Friend WithEvents PerfNo As ColumnHeader
    Friend WithEvents PerfName As ColumnHeader
    Friend WithEvents Category As ColumnHeader
    Friend WithEvents SubCategory As ColumnHeader
    Friend WithEvents NumOfParts As ColumnHeader
    Friend WithEvents SelectedNo As TextBox
    Friend WithEvents SelectedName As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents PartN As TextBox
    Friend WithEvents SearchText As TextBox
    Friend WithEvents SearchBtn As Button
    Friend WithEvents Sub_Category As ColumnHeader
    Friend WithEvents SelectedCategory As TextBox
    Friend WithEvents SelectedSubCategory As TextBox
    Friend WithEvents KeyboardPanel As Panel
End Class
