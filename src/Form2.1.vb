Partial Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates the controls that the code uses: the part selector, the name box and the keyboard
    ''' panel around the ten pages. Every TableLayoutPanel starts empty, because the Disp routines
    ''' clear and fill them. Nothing here sets a value that would fire a handler before Load sets f1.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.CBPartNo = New ComboBox With {.Width = 60}
        Me.TBPartName = New TextBox With {.Width = 200}
        Me.KeyboardPanel = New Panel With {.Dock = DockStyle.Bottom, .Height = 104}
        Me.IsInsAOn = New CheckBox With {.Text = "Insertion A", .AutoSize = True}
        Me.IsInsBOn = New CheckBox With {.Text = "Insertion B", .AutoSize = True}
        Me.InsConnect = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 120}
        Me.InsConnect.Items.AddRange({"Parallel", "Ins A > B", "Ins B > A"})
        Me.IsRevOn = New CheckBox With {.Text = "Reverb", .AutoSize = True}
        Me.IsVarOn = New CheckBox With {.Text = "Variation", .AutoSize = True}
        Me.IsMfxOn = New CheckBox With {.Text = "Master Effect", .AutoSize = True}
        Me.IsMEQOn = New CheckBox With {.Text = "Master EQ", .AutoSize = True}
        Me.IsExLFO2On = New CheckBox With {.Text = "LFO2 Extended Speed", .AutoSize = True}
        Me.IsElLFOExOn = New CheckBox With {.Text = "Element LFO Extended Speed", .AutoSize = True}
        Me.DrumKeySw = New CheckBox With {.Text = "Key Sw", .AutoSize = True}
        Me.EGCanvas = New PictureBox With {.Size = New Size(400, 200)}
        Me.FMEGCanvas = New PictureBox With {.Size = New Size(400, 200)}
        Me.DrumKeyEGCanvas = New PictureBox With {.Size = New Size(400, 200)}
        Me.AlgorithmPicture = New PictureBox
        Me.Panel1 = New Panel With {.Size = New Size(240, 180)}
        Me.Panel1.Controls.Add(Me.AlgorithmPicture)
        Me.VolumePanPanel = NewTable(7) : Me.PBPanel = NewTable(4) : Me.PortaPanel = NewTable(4)
        Me.G_FEGPanel = NewTable(7) : Me.G_AEGPanel = NewTable(4) : Me.EQ3Panel = NewTable(7) : Me.EQ2Panel = NewTable(9)
        Me.CTable = NewTable(17) : Me.CSTable = NewTable(8)
        Me.InsAPanel = NewTable(3) : Me.InsBPanel = NewTable(3) : Me.RevPanel = NewTable(3) : Me.VarPanel = NewTable(3)
        Me.MfxPanel = NewTable(3) : Me.MEQPanel = NewTable(5)
        Me.PartLFOPanel1 = NewTable(7) : Me.PartLFOPanel2 = NewTable(4) : Me.PartLFOPanel3 = NewTable(9) : Me.PartLFOPanel4 = NewTable(10)
        Me.FMLFO2Panel1 = NewTable(5) : Me.FMLFO2Panel2 = NewTable(9)
        Me.AWMEditPanel1 = NewTable(15) : Me.AWMEditPanel2 = NewTable(1) : Me.AWMEditPanel3 = NewTable(6)
        Me.AWMEditPanel4 = NewTable(5) : Me.AWMEditPanel5 = NewTable(5) : Me.AWMEditPanel6 = NewTable(3)
        Me.DrumKeyNamePanel = NewTable(6) : Me.DrumKeyParamPanel = NewTable(7) : Me.DrumKeyLPPanel = NewTable(6)
        Me.DrumKeyEGPanel = NewTable(4) : Me.DrumKeyFPanel = NewTable(4) : Me.DrumKeyEQPanel = NewTable(3)
        Me.FMEditPanel1 = NewTable(14) : Me.FMEditPanel2 = NewTable(1) : Me.FMEditPanel3 = NewTable(5)
        Me.FMEditPanel4 = NewTable(1) : Me.FMEditPanel5 = NewTable(6)
        Me.ArpPanel1 = NewTable(5) : Me.ArpPanel2 = NewTable(4) : Me.ArpPanel3 = NewTable(4) : Me.ArpPanel4 = NewTable(8)

        ' The page order is fixed: ControlAssign is page 1, and AWMEdit, DrumEdit and FMEdit are 6, 7 and 8.
        Me.General = NewPage("General", VolumePanPanel, EQ3Panel, EQ2Panel, PBPanel, PortaPanel, G_FEGPanel, G_AEGPanel)
        Me.ControlAssign = NewPage("ControlAssign", CTable, CSTable)
        Me.TabPage1 = NewPage("InsEffect", IsInsAOn, IsInsBOn, InsConnect, InsAPanel, InsBPanel)
        Me.TabPage2 = NewPage("Rev Var", IsRevOn, RevPanel, IsVarOn, VarPanel)
        Me.TabPage3 = NewPage("MasterEffect", IsMfxOn, MfxPanel, IsMEQOn, MEQPanel)
        Me.PartLFO = NewPage("PartLFO", PartLFOPanel1, PartLFOPanel2, PartLFOPanel3, PartLFOPanel4, IsExLFO2On, FMLFO2Panel1, FMLFO2Panel2)
        Me.TabPage5 = NewPage("AWMEdit", AWMEditPanel1, AWMEditPanel2, AWMEditPanel3, EGCanvas, AWMEditPanel4, IsElLFOExOn, AWMEditPanel5, AWMEditPanel6)
        Me.TabPage4 = NewPage("DrumEdit", DrumKeySw, DrumKeyNamePanel, DrumKeyParamPanel, DrumKeyLPPanel, DrumKeyEGPanel, DrumKeyEGCanvas, DrumKeyFPanel, DrumKeyEQPanel)
        Me.TabPage6 = NewPage("FMEdit", Panel1, FMEditPanel2, FMEditPanel1, FMEditPanel4, FMEditPanel5, FMEGCanvas, FMEditPanel3)
        Me.TabPage7 = NewPage("Arpeggio", ArpPanel1, ArpPanel2, ArpPanel3, ArpPanel4)
        Me.SelectedTab = New TabControl With {.Dock = DockStyle.Fill}
        Me.SelectedTab.TabPages.AddRange({General, ControlAssign, TabPage1, TabPage2, TabPage3, PartLFO, TabPage5, TabPage4, TabPage6, TabPage7})

        Dim TopPanel As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 30}
        TopPanel.Controls.AddRange({CBPartNo, TBPartName})
        Me.Controls.Add(Me.SelectedTab)
        Me.Controls.Add(TopPanel)
        Me.Controls.Add(Me.KeyboardPanel)
        Me.ClientSize = New Size(1200, 800)
        Me.KeyPreview = True
        Me.Name = "Form2"
        Me.Text = "Edit"
    End Sub

    Private Shared Function NewTable(columns As Integer) As TableLayoutPanel
        Return New TableLayoutPanel With {.ColumnCount = columns, .AutoSize = True}
    End Function

    ''' <summary>Returns a page that stacks the given controls from top to bottom and scrolls.</summary>
    Private Shared Function NewPage(text As String, ParamArray items As Control()) As TabPage
        Dim Page As New TabPage(text)
        Dim Flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True}
        Flow.Controls.AddRange(items)
        Page.Controls.Add(Flow)
        Return Page
    End Function
End Class
