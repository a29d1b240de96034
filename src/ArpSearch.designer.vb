<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ArpSearch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ArpSearch))
        Me.ArpList = New System.Windows.Forms.ListView()
        Me.ArpNo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ArpName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Category = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Sub_Category = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SoundType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TimeSig = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Length = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.OriginalTempo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Accent = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.RandomSFX = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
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
        'ArpList
        '
        Me.ArpList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ArpNo, Me.ArpName, Me.Category, Me.Sub_Category, Me.SoundType, Me.TimeSig, Me.Length, Me.OriginalTempo, Me.Accent, Me.RandomSFX})
        Me.ArpList.Location = New System.Drawing.Point(61, 42)
        Me.ArpList.Name = "ArpList"
        Me.ArpList.Size = New System.Drawing.Size(740, 295)
        Me.ArpList.TabIndex = 8
        Me.ArpList.UseCompatibleStateImageBehavior = False
        Me.ArpList.View = System.Windows.Forms.View.Details
        '
        'ArpNo
        '
        Me.ArpNo.Text = "No."
        '
        'ArpName
        '
        Me.ArpName.Text = "Name"
        Me.ArpName.Width = 150
        '
        'Category
        '
        Me.Category.Text = "Category"
        Me.Category.Width = 70
        '
        'Sub_Category
        '
        Me.Sub_Category.Text = "SubCategory"
        Me.Sub_Category.Width = 83
        '
        'SoundType
        '
        Me.SoundType.Text = "SoundType"
        Me.SoundType.Width = 105
        '
        'TimeSig
        '
        Me.TimeSig.Text = "TimeSig"
        '
        'Length
        '
        Me.Length.Text = "Length"
        Me.Length.Width = 47
        '
        'OriginalTempo
        '
        Me.OriginalTempo.Text = "OrgTempo"
        Me.OriginalTempo.Width = 61
        '
        'Accent
        '
        Me.Accent.Text = "Accent"
        Me.Accent.Width = 30
        '
        'RandomSFX
        '
        Me.RandomSFX.Text = "RandomSFX"
        Me.RandomSFX.Width = 30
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
        'ArpSearch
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
        Me.Controls.Add(Me.ArpList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "ArpSearch"
        Me.Text = "ArpSearch"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ArpList As ListView
    Friend WithEvents ArpNo As ColumnHeader
    Friend WithEvents ArpName As ColumnHeader
    Friend WithEvents Category As ColumnHeader
    Friend WithEvents SubCategory As ColumnHeader
    Friend WithEvents SoundType As ColumnHeader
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
    Friend WithEvents TimeSig As ColumnHeader
    Friend WithEvents Length As ColumnHeader
    Friend WithEvents OriginalTempo As ColumnHeader
    Friend WithEvents Accent As ColumnHeader
    Friend WithEvents RandomSFX As ColumnHeader
End Class
