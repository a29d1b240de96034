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
        Me.PageTabs = New TabControl With {.Dock = DockStyle.Fill}
        Me.PageTabs.TabPages.AddRange({General, ControlAssign, TabPage1, TabPage2, TabPage3, PartLFO, TabPage5, TabPage4, TabPage6, TabPage7})

        Dim TopPanel As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 30}
        TopPanel.Controls.AddRange({CBPartNo, TBPartName})
        Me.Controls.Add(Me.PageTabs)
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

    Friend WithEvents PageTabs As TabControl
    Friend WithEvents General As TabPage
    Friend WithEvents ControlAssign As TabPage
    Friend WithEvents TBPartName As TextBox
    Friend WithEvents CTable As TableLayoutPanel
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents CSTable As TableLayoutPanel
    Friend WithEvents Label6 As Label
    Friend WithEvents PortaPanel As TableLayoutPanel
    Friend WithEvents PBPanel As TableLayoutPanel
    Friend WithEvents Label15 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents KeyboardPanel As Panel
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents InsAPanel As TableLayoutPanel
    Friend WithEvents InsConnect As ComboBox
    Friend WithEvents IsInsAOn As CheckBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents IsInsBOn As CheckBox
    Friend WithEvents InsBPanel As TableLayoutPanel
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Label19 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents VarPanel As TableLayoutPanel
    Friend WithEvents RevPanel As TableLayoutPanel
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Label20 As Label
    Friend WithEvents MfxPanel As TableLayoutPanel
    Friend WithEvents IsVarOn As CheckBox
    Friend WithEvents IsRevOn As CheckBox
    Friend WithEvents IsMfxOn As CheckBox
    Friend WithEvents G_AEGPanel As TableLayoutPanel
    Friend WithEvents G_FEGPanel As TableLayoutPanel
    Friend WithEvents Label33 As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents Label28 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents DrumKeyNamePanel As TableLayoutPanel
    Friend WithEvents DrumKeyParamPanel As TableLayoutPanel
    Friend WithEvents DrumKeySw As CheckBox
    Friend WithEvents Label40 As Label
    Friend WithEvents Label39 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents Label35 As Label
    Friend WithEvents Label34 As Label
    Friend WithEvents Label43 As Label
    Friend WithEvents Label42 As Label
    Friend WithEvents Label41 As Label
    Friend WithEvents Label44 As Label
    Friend WithEvents Label46 As Label
    Friend WithEvents Label45 As Label
    Friend WithEvents Label47 As Label
    Friend WithEvents DrumKeyLPPanel As TableLayoutPanel
    Friend WithEvents PartLFO As TabPage
    Friend WithEvents Label69 As Label
    Friend WithEvents PartLFOPanel4 As TableLayoutPanel
    Friend WithEvents Label70 As Label
    Friend WithEvents Label68 As Label
    Friend WithEvents Label60 As Label
    Friend WithEvents Label56 As Label
    Friend WithEvents Label57 As Label
    Friend WithEvents Label58 As Label
    Friend WithEvents Label59 As Label
    Friend WithEvents PartLFOPanel2 As TableLayoutPanel
    Friend WithEvents Label48 As Label
    Friend WithEvents Label49 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents Label71 As Label
    Friend WithEvents Label51 As Label
    Friend WithEvents Label52 As Label
    Friend WithEvents Label53 As Label
    Friend WithEvents PartLFOPanel1 As TableLayoutPanel
    Friend WithEvents Label67 As Label
    Friend WithEvents Label66 As Label
    Friend WithEvents Label65 As Label
    Friend WithEvents Label64 As Label
    Friend WithEvents Label63 As Label
    Friend WithEvents Label62 As Label
    Friend WithEvents Label61 As Label
    Friend WithEvents Label55 As Label
    Friend WithEvents Label54 As Label
    Friend WithEvents PartLFOPanel3 As TableLayoutPanel
    Friend WithEvents Label73 As Label
    Friend WithEvents Label72 As Label
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents AWMEditPanel3 As TableLayoutPanel
    Friend WithEvents EGCanvas As PictureBox
    Friend WithEvents AWMEditPanel2 As TableLayoutPanel
    Friend WithEvents Label76 As Label
    Friend WithEvents Label75 As Label
    Friend WithEvents Label74 As Label
    Friend WithEvents Label83 As Label
    Friend WithEvents Label82 As Label
    Friend WithEvents Label81 As Label
    Friend WithEvents Label80 As Label
    Friend WithEvents Label79 As Label
    Friend WithEvents Label78 As Label
    Friend WithEvents Label77 As Label
    Friend WithEvents Label84 As Label
    Friend WithEvents AWMEditPanel1 As TableLayoutPanel
    Friend WithEvents Label94 As Label
    Friend WithEvents Label93 As Label
    Friend WithEvents Label92 As Label
    Friend WithEvents Label91 As Label
    Friend WithEvents Label90 As Label
    Friend WithEvents Label89 As Label
    Friend WithEvents Label88 As Label
    Friend WithEvents Label87 As Label
    Friend WithEvents Label86 As Label
    Friend WithEvents Label85 As Label
    Friend WithEvents Label98 As Label
    Friend WithEvents Label97 As Label
    Friend WithEvents Label96 As Label
    Friend WithEvents Label95 As Label
    Friend WithEvents AWMEditPanel4 As TableLayoutPanel
    Friend WithEvents Label102 As Label
    Friend WithEvents Label101 As Label
    Friend WithEvents Label100 As Label
    Friend WithEvents Label99 As Label
    Friend WithEvents AWMEditPanel5 As TableLayoutPanel
    Friend WithEvents Label110 As Label
    Friend WithEvents Label109 As Label
    Friend WithEvents Label108 As Label
    Friend WithEvents Label107 As Label
    Friend WithEvents Label106 As Label
    Friend WithEvents Label105 As Label
    Friend WithEvents Label104 As Label
    Friend WithEvents Label168 As Label
    Friend WithEvents Label169 As Label
    Friend WithEvents Label170 As Label
    Friend WithEvents Label191 As Label
    Friend WithEvents Label183 As Label
    Friend WithEvents Label184 As Label
    Friend WithEvents Label187 As Label
    Friend WithEvents Label190 As Label
    Friend WithEvents Label181 As Label
    Friend WithEvents Label185 As Label
    Friend WithEvents EQ2Panel As TableLayoutPanel
    Friend WithEvents Label186 As Label
    Friend WithEvents Label188 As Label
    Friend WithEvents Label189 As Label
    Friend WithEvents Label176 As Label
    Friend WithEvents Label193 As Label
    Friend WithEvents Label192 As Label
    Friend WithEvents Label202 As Label
    Friend WithEvents Label201 As Label
    Friend WithEvents Label200 As Label
    Friend WithEvents Label199 As Label
    Friend WithEvents Label198 As Label
    Friend WithEvents Label197 As Label
    Friend WithEvents Label196 As Label
    Friend WithEvents Label195 As Label
    Friend WithEvents Lebel195 As Label
    Friend WithEvents MEQPanel As TableLayoutPanel
    Friend WithEvents IsMEQOn As CheckBox
    Friend WithEvents Label194 As Label
    Friend WithEvents Label203 As Label
    Friend WithEvents Label214 As Label
    Friend WithEvents Label215 As Label
    Friend WithEvents Label217 As Label
    Friend WithEvents Label218 As Label
    Friend WithEvents DrumKeyFPanel As TableLayoutPanel
    Friend WithEvents DrumKeyEGCanvas As PictureBox
    Friend WithEvents Label205 As Label
    Friend WithEvents Label206 As Label
    Friend WithEvents Label208 As Label
    Friend WithEvents Label209 As Label
    Friend WithEvents Label210 As Label
    Friend WithEvents DrumKeyEGPanel As TableLayoutPanel
    Friend WithEvents Label204 As Label
    Friend WithEvents TabPage7 As TabPage
    Friend WithEvents ArpPanel4 As TableLayoutPanel
    Friend WithEvents Label231 As Label
    Friend WithEvents Label232 As Label
    Friend WithEvents Label227 As Label
    Friend WithEvents Label228 As Label
    Friend WithEvents Label229 As Label
    Friend WithEvents Label230 As Label
    Friend WithEvents Label223 As Label
    Friend WithEvents ArpPanel3 As TableLayoutPanel
    Friend WithEvents Label224 As Label
    Friend WithEvents Label225 As Label
    Friend WithEvents Label226 As Label
    Friend WithEvents Label222 As Label
    Friend WithEvents Label216 As Label
    Friend WithEvents ArpPanel2 As TableLayoutPanel
    Friend WithEvents Label219 As Label
    Friend WithEvents Label220 As Label
    Friend WithEvents Label221 As Label
    Friend WithEvents Label207 As Label
    Friend WithEvents ArpPanel1 As TableLayoutPanel
    Friend WithEvents Label211 As Label
    Friend WithEvents Label212 As Label
    Friend WithEvents Label213 As Label
    Friend WithEvents Label235 As Label
    Friend WithEvents Label237 As Label
    Friend WithEvents Label238 As Label
    Friend WithEvents Label239 As Label
    Friend WithEvents Label240 As Label
    Friend WithEvents AWMEditPanel6 As TableLayoutPanel
    Friend WithEvents Label233 As Label
    Friend WithEvents Label234 As Label
    Friend WithEvents Label236 As Label
    Friend WithEvents Label241 As Label
End Class
