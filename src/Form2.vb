<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ArpSelNo and ArpNo are Public and writable from outside the form with no range check. ArpNo
    ''' is Nothing until it is created, and ArpSelNo starts at 0.
    ''' </summary>
    Public ArpSelNo As Integer
    ''' <summary>
    ''' Algorithm, Feedback and the other single controls in this list are plain fields, not arrays.
    ''' Each one is Nothing until a control is assigned to it.
    ''' </summary>
    Private Algorithm As Label
    Private Feedback As CustomKnob
    ''' <summary>
    ''' FMPEGAttackTime through FMPEGReleaseLevel are nine separate CustomKnob fields, but the depth
    ''' setting FMPEGDepth is a ComboBox, so code that reads or writes that one value must use
    ''' ComboBox members rather than the knob type's.
    ''' </summary>
    Private FMPEGAttackTime As CustomKnob
    Private FMPEGDecay1Time As CustomKnob
    Private FMPEGDecay2Time As CustomKnob
    Private FMPEGReleaseTime As CustomKnob
    Private FMPEGInitialLevel As CustomKnob
    Private FMPEGAttackLevel As CustomKnob
    Private FMPEGDecay1Level As CustomKnob
    Private FMPEGDecay2Level As CustomKnob
    Private FMPEGReleaseLevel As CustomKnob
    Private FMPEGDepth As ComboBox
    ''' <summary>
    ''' The FMFEG group has ten time and level knobs plus FMFEGDepth, which is a CustomKnob, unlike
    ''' FMPEGDepth above. The two groups line up by name but not by type.
    ''' </summary>
    Private FMFEGHoldTime As CustomKnob
    Private FMFEGAttackTime As CustomKnob
    Private FMFEGDecay1Time As CustomKnob
    Private FMFEGDecay2Time As CustomKnob
    Private FMFEGReleaseTime As CustomKnob
    Private FMFEGHoldLevel As CustomKnob
    Private FMFEGAttackLevel As CustomKnob
    Private FMFEGDecay1Level As CustomKnob
    Private FMFEGDecay2Level As CustomKnob
    Private FMFEGReleaseLevel As CustomKnob
    Private FMFEGDepth As CustomKnob
    ''' <summary>
    ''' FMFType is the only ComboBox among the FM filter fields, and FMCutoff through FMFGain are
    ''' knobs. Like every single field here, it stays Nothing until a control is assigned to it.
    ''' </summary>
    Private FMFType As ComboBox
    Private FMCutoff As CustomKnob
    Private FMCutoffVSens As CustomKnob
    Private FMHPFCutoff As CustomKnob
    Private FMDistance As CustomKnob
    Private FMResonance As CustomKnob
    Private FMResoVSens As CustomKnob
    Private FMFGain As CustomKnob
    ''' <summary>
    ''' The DAEG fields are four knobs, and the DKEQ fields are one ComboBox plus five knobs. None
    ''' of these are arrays, so each holds one control for the whole form.
    ''' </summary>
    Private DAEGAttackTime As CustomKnob
    Private DAEGDecay1Time As CustomKnob
    Private DAEGDecay2Time As CustomKnob
    Private DAEGDecay1Level As CustomKnob
    Private DKEQType As ComboBox
    Private DKEQQ As CustomKnob
    Private DKEQ1Freq As CustomKnob
    Private DKEQ1Gain As CustomKnob
    Private DKEQ2Freq As CustomKnob
    Private DKEQ2Gain As CustomKnob
    ''' <summary>
    ''' Of the LFO2 fields, LFO2Wave, LFO2Phase and LFO2KeyOnReset are ComboBoxes and the other six
    ''' are CustomKnobs.
    ''' </summary>
    Private LFO2Wave As ComboBox
    Private LFO2Speed As CustomKnob
    Private LFO2ExSpeed As CustomKnob
    Private LFO2DelayTime As CustomKnob
    Private LFO2Phase As ComboBox
    Private LFO2KeyOnReset As ComboBox
    Private LFO2PMD As CustomKnob
    Private LFO2AMD As CustomKnob
    Private LFO2FMD As CustomKnob

    ''' <summary>
    ''' In Visual Basic the number in an array declaration is the upper bound, so ArpSelect(7)
    ''' creates eight slots, 0 through 7, and index 8 throws IndexOutOfRangeException. Each slot is
    ''' Nothing until a control is stored there. The arrays are built by field initializers, which
    ''' run before the constructor body, so they already exist when InitializeComponent is called.
    ''' </summary>
    Private ArpSelect(7) As RadioButton
    ''' <summary>
    ''' ArpN, ArpCat, ArpSubCat, ArpName, ArpVelocityRate and ArpGateTimeRate share ArpSelect's
    ''' upper bound of 7, so one index from 0 to 7 reaches the matching slot in each of them.
    ''' </summary>
    Private ArpN(7) As Label
    Private ArpCat(7) As Label
    Private ArpSubCat(7) As Label
    Private ArpName(7) As Button
    Private ArpVelocityRate(7) As CustomKnob
    Private ArpGateTimeRate(7) As CustomKnob
    ''' <summary>
    ''' ArpNo(7) is allocated along with the form as eight Integers, all 0. Because the field is
    ''' Public, outside code can also assign a whole new array to it, and its length is then
    ''' whatever that array has.
    ''' </summary>
    Public ArpNo(7) As Integer
    ''' <summary>
    ''' FMEGSelect(3) has four slots, 0 through 3, not eight. A loop that walks the operator arrays
    ''' with indexes up to 7 must not use that range here.
    ''' </summary>
    Private FMEGSelect(3) As RadioButton
    ''' <summary>
    ''' FMOpSelect and the FM arrays from FMFreqMode through FMAEGReleaseLevel all have upper bound
    ''' 7, giving eight slots indexed the same way. OpLFO2PMD and OpLFO2AMD further down share that
    ''' bound.
    ''' </summary>
    Private FMOpSelect(7) As RadioButton
    Private FMFreqMode(7) As ComboBox
    Private FMCoarse(7) As CustomKnob
    Private FMFine(7) As CustomKnob
    Private FMFreq(7) As Label
    Private FMDetune(7) As CustomKnob
    Private FMPKFSens(7) As CustomKnob
    Private FMOpLevel(7) As CustomKnob
    Private FMSpectral(7) As ComboBox
    Private FMSkirt(7) As CustomKnob
    Private FMOscResonance(7) As CustomKnob
    Private FMOscKeyOnReset(7) As ComboBox
    Private FMPVSens(7) As CustomKnob
    Private FMOpPEGAttackTime(7) As CustomKnob
    Private FMOpPEGDecayTime(7) As CustomKnob
    Private FMOpPEGInitialLevel(7) As CustomKnob
    Private FMOpPEGAttackLevel(7) As CustomKnob
    Private FMAEGAttackTime(7) As CustomKnob
    Private FMAEGHoldTime(7) As CustomKnob
    Private FMAEGDecay1Time(7) As CustomKnob
    Private FMAEGDecay2Time(7) As CustomKnob
    Private FMAEGReleaseTime(7) As CustomKnob
    Private FMAEGAttackLevel(7) As CustomKnob
    Private FMAEGDecay1Level(7) As CustomKnob
    Private FMAEGDecay2Level(7) As CustomKnob
    Private FMAEGReleaseLevel(7) As CustomKnob
    ''' <summary>
    ''' XA, the El arrays, VLimit, NLimit, and the PEG, FEG, filter, AEG, ElLFO, ElEQ and LFO arrays
    ''' below all end at index 7, so one index from 0 to 7 addresses a slot in each. EGSelect is the
    ''' one exception.
    ''' </summary>
    Private XA(7) As ComboBox
    Private ElGroup(7) As ComboBox
    Private ElWFNo(7) As Label
    Private ElCat(7) As Label
    Private ElSubCat(7) As Label
    Private ElName(7) As Button
    Private VLimit(7) As RangeBar
    Private NLimit(7) As RangeBar
    Private ElConnectFx(7) As ComboBox
    Private ElLevel(7) As CustomKnob
    Private ElCoarse(7) As CustomKnob
    Private ElFine(7) As CustomKnob
    Private ElSw(7) As CheckBox
    Private ElSelect(7) As RadioButton
    ''' <summary>
    ''' EGSelect(2) has only three slots, 0 through 2, so index 3 throws IndexOutOfRangeException.
    ''' </summary>
    Private EGSelect(2) As RadioButton
    Private PEGHoldTime(7) As CustomKnob
    Private PEGAttackTime(7) As CustomKnob
    Private PEGDecay1Time(7) As CustomKnob
    Private PEGDecay2Time(7) As CustomKnob
    Private PEGReleaseTime(7) As CustomKnob
    Private PEGHoldLevel(7) As CustomKnob
    Private PEGAttackLevel(7) As CustomKnob
    Private PEGDecay1Level(7) As CustomKnob
    Private PEGDecay2Level(7) As CustomKnob
    Private PEGReleaseLevel(7) As CustomKnob
    Private PEGDepth(7) As CustomKnob
    Private FEGHoldTime(7) As CustomKnob
    Private FEGAttackTime(7) As CustomKnob
    Private FEGDecay1Time(7) As CustomKnob
    Private FEGDecay2Time(7) As CustomKnob
    Private FEGReleaseTime(7) As CustomKnob
    Private FEGHoldLevel(7) As CustomKnob
    Private FEGAttackLevel(7) As CustomKnob
    Private FEGDecay1Level(7) As CustomKnob
    Private FEGDecay2Level(7) As CustomKnob
    Private FEGReleaseLevel(7) As CustomKnob
    Private FEGDepth(7) As CustomKnob
    Private FType(7) As ComboBox
    Private Cutoff(7) As CustomKnob
    Private CutoffVSens(7) As CustomKnob
    Private HPFCutoff(7) As CustomKnob
    Private Distance(7) As CustomKnob
    Private Resonance(7) As CustomKnob
    Private ResoVSens(7) As CustomKnob
    Private FGain(7) As CustomKnob
    Private AEGAttackTime(7) As CustomKnob
    Private AEGDecay1Time(7) As CustomKnob
    Private AEGDecay2Time(7) As CustomKnob
    Private AEGReleaseTime(7) As CustomKnob
    Private AEGInitialLevel(7) As CustomKnob
    Private AEGAttackLevel(7) As CustomKnob
    Private AEGDecay1Level(7) As CustomKnob
    Private AEGDecay2Level(7) As CustomKnob
    Private ElLFOWave(7) As ComboBox
    Private ElLFOSpeed(7) As CustomKnob
    Private ElLFOExSpeed(7) As CustomKnob
    Private ElLFODelayTime(7) As CustomKnob
    Private ElLFOFadeIn(7) As CustomKnob
    Private ElLFOKeyOnReset(7) As ComboBox
    Private ElLFOPMD(7) As CustomKnob
    Private ElLFOFMD(7) As CustomKnob
    Private ElLFOAMD(7) As CustomKnob
    Private ElEQType(7) As ComboBox
    Private ElEQQ(7) As CustomKnob
    Private ElEQ1Freq(7) As CustomKnob
    Private ElEQ1Gain(7) As CustomKnob
    Private ElEQ2Freq(7) As CustomKnob
    Private ElEQ2Gain(7) As CustomKnob
    Private LFOPhaseOffset(7) As ComboBox
    Private LFODest1DepthRatio(7) As CustomKnob
    Private LFODest2DepthRatio(7) As CustomKnob
    Private LFODest3DepthRatio(7) As CustomKnob
    Private OpLFO2PMD(7) As CustomKnob
    Private OpLFO2AMD(7) As CustomKnob
    ''' <summary>
    ''' Cno, Source, Destination, Curve, Polarity, Param1, Param2 and Ratio all end at index 15, so
    ''' each row number from 0 to 15 reaches one slot in each array. Every slot is Nothing until a
    ''' control is set.
    ''' </summary>
    Private Cno(15) As ELabel
    Private Source(15) As EComboBox
    ''' <summary>
    ''' lastSource is an array of sixteen Integers, all starting at 0, so reading a slot before it
    ''' is written gives 0 instead of throwing. It has the same bound as Source, so Source(i) and
    ''' lastSource(i) pair for every i from 0 to 15.
    ''' </summary>
    Private lastSource(15) As Integer
    Private Destination(15) As EComboBox
    ''' <summary>
    ''' lastDestination follows the same rule for Destination: sixteen Integers starting at 0, one
    ''' for each index of Destination.
    ''' </summary>
    Private lastDestination(15) As Integer
    Private Curve(15) As EComboBox
    Private Polarity(15) As EComboBox
    Private Param1(15) As ENumericUpDown
    Private Param2(15) As ENumericUpDown
    Private Ratio(15) As ENumericUpDown
    ''' <summary>
    ''' shouldNoteOnOff holds sixteen Booleans, all False on a new instance, one for each row index
    ''' from 0 to 15.
    ''' </summary>
    Private shouldNoteOnOff(15) As Boolean
    ''' <summary>
    ''' The five ParamKnob arrays each have upper bound 23, giving twenty-four slots, 0 through 23,
    ''' so index 24 throws IndexOutOfRangeException.
    ''' </summary>
    Private InsAParamKnob(23) As CustomKnob
    Private InsBParamKnob(23) As CustomKnob
    Private RevParamKnob(23) As CustomKnob
    Private VarParamKnob(23) As CustomKnob
    Private MfxParamKnob(23) As CustomKnob

    ''' <summary>
    ''' components starts as Nothing on each new instance. It is the IContainer field used by the
    ''' Windows Forms designer pattern.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Any code in the same assembly can read or replace a Friend WithEvents field. When a new
    ''' control is assigned, Visual Basic detaches the handlers bound with Handles clauses from the
    ''' old control and attaches them to the new one.
    ''' </summary>
    Friend WithEvents Label103 As Label
    Friend WithEvents TabPage6 As TabPage
    Friend WithEvents AlgorithmPicture As PictureBox
    Friend WithEvents Label127 As Label
    Friend WithEvents Label149 As Label
    Friend WithEvents Label148 As Label
    Friend WithEvents Label121 As Label
    Friend WithEvents Label126 As Label
    Friend WithEvents FMEditPanel2 As TableLayoutPanel
    Friend WithEvents Label128 As Label
    Friend WithEvents Label129 As Label
    Friend WithEvents Label130 As Label
    Friend WithEvents Label131 As Label
    Friend WithEvents Label132 As Label
    Friend WithEvents Label133 As Label
    Friend WithEvents Label134 As Label
    Friend WithEvents Label135 As Label
    Friend WithEvents Label136 As Label
    Friend WithEvents FMEditPanel1 As TableLayoutPanel
    Friend WithEvents Label137 As Label
    Friend WithEvents Label138 As Label
    Friend WithEvents Label139 As Label
    Friend WithEvents Label140 As Label
    Friend WithEvents Label141 As Label
    Friend WithEvents Label142 As Label
    Friend WithEvents Label143 As Label
    Friend WithEvents Label144 As Label
    Friend WithEvents Label145 As Label
    Friend WithEvents Label146 As Label
    Friend WithEvents Label147 As Label
    Friend WithEvents FMEditPanel4 As TableLayoutPanel
    Friend WithEvents FMEditPanel5 As TableLayoutPanel
    Friend WithEvents FMEGCanvas As PictureBox
    Friend WithEvents Label165 As Label
    Friend WithEvents Label164 As Label
    Friend WithEvents Label163 As Label
    Friend WithEvents Label152 As Label
    Friend WithEvents Label153 As Label
    Friend WithEvents Label154 As Label
    Friend WithEvents Label155 As Label
    Friend WithEvents Label156 As Label
    Friend WithEvents Label157 As Label
    Friend WithEvents Label158 As Label
    Friend WithEvents Label159 As Label
    Friend WithEvents Label160 As Label
    Friend WithEvents Label161 As Label
    Friend WithEvents FMLFO2Panel2 As TableLayoutPanel
    Friend WithEvents Label162 As Label
    Friend WithEvents Label119 As Label
    Friend WithEvents Label124 As Label
    Friend WithEvents Label125 As Label
    Friend WithEvents Label150 As Label
    Friend WithEvents Label151 As Label
    Friend WithEvents FMLFO2Panel1 As TableLayoutPanel
    Friend WithEvents Label166 As Label
    Friend WithEvents Label111 As Label
    Friend WithEvents Label112 As Label
    Friend WithEvents Label113 As Label
    Friend WithEvents Label114 As Label
    Friend WithEvents Label115 As Label
    Friend WithEvents FMEditPanel3 As TableLayoutPanel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label116 As Label
    Friend WithEvents Label117 As Label
    Friend WithEvents Label118 As Label
    Friend WithEvents VolumePanPanel As TableLayoutPanel
    Friend WithEvents Label174 As Label
    Friend WithEvents Label175 As Label
    Friend WithEvents Label177 As Label
    Friend WithEvents Label178 As Label
    Friend WithEvents Label179 As Label
    Friend WithEvents Label180 As Label
    Friend WithEvents Label182 As Label
    Friend WithEvents Label172 As Label
    Friend WithEvents Label173 As Label
    Friend WithEvents Label171 As Label
    Friend WithEvents EQ3Panel As TableLayoutPanel
    Friend WithEvents Label167 As Label
    Friend WithEvents Label242 As Label
    Friend WithEvents Label243 As Label
    Friend WithEvents Label244 As Label
    Friend WithEvents DrumKeyEQPanel As TableLayoutPanel
    ''' <summary>
    ''' CBPartNo is declared WithEvents, so any method bound with a Handles clause on CBPartNo
    ''' follows whichever ComboBox is currently stored in this field.
    ''' </summary>
    Friend WithEvents CBPartNo As ComboBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label122 As Label
    Friend WithEvents Label120 As Label
    ''' <summary>
    ''' IsExLFO2On and IsElLFOExOn are CheckBoxes declared WithEvents, so handlers bound with
    ''' Handles clauses follow the control held in each field.
    ''' </summary>
    Friend WithEvents IsExLFO2On As CheckBox
    Friend WithEvents Label245 As Label
    Friend WithEvents IsElLFOExOn As CheckBox
    Friend WithEvents Label123 As Label
    Friend WithEvents Label248 As Label
    Friend WithEvents Label247 As Label
    Friend WithEvents Label246 As Label

    ''' <summary>
    ''' f1 is Nothing until it is assigned, so any use of it depends on that assignment happening
    ''' first.
    ''' </summary>
    Private f1 As Form1
    ''' <summary>
    ''' As a Byte, ProductId only holds values from 0 through 255.
    ''' </summary>
    Private ProductId As Byte
    ''' <summary>
    ''' Silent starts False on each new instance.
    ''' </summary>
    Private Silent As Boolean
    ''' <summary>
    ''' PartNo, PartType, DrumKey, DrumWFNumber, AWMEl and AWMWFNumber are Public fields that any
    ''' code holding this form can write, with no range or format check. On each new instance the
    ''' Integer fields start at 0 and the String fields start as Nothing. Readers must allow for
    ''' those values until the fields are set.
    ''' </summary>
    Public PartNo As Integer
    ''' <summary>
    ''' PartType starts as Nothing, so calling a String member on it, such as Length, before it is
    ''' set throws NullReferenceException.
    ''' </summary>
    Public PartType As String
    ''' <summary>
    ''' Online, RecvLenC and RecvLenP all start at 0 on each new instance.
    ''' </summary>
    Private Online As Integer
    Private RecvLenC As Integer
    Private RecvLenP As Integer
    ''' <summary>
    ''' kbd is Private and Nothing until assigned. Only code inside this class can set it, and any
    ''' call through it before then throws NullReferenceException.
    ''' </summary>
    Private kbd As Keyboard
    Public DrumKey As Integer
    Public DrumWFNumber As Integer
    ''' <summary>
    ''' Every Init flag starts False on each new instance of the form, so a fresh form begins with
    ''' all of them cleared.
    ''' </summary>
    Private InitGeneral As Boolean
    Private InitControlAssign As Boolean
    Private InitIns As Boolean
    Private InitRev As Boolean
    Private InitMfx As Boolean
    Private InitDrumEdit As Boolean
    Private InitPartLFO As Boolean
    Private InitAWMEdit As Boolean
    Private InitFMEdit As Boolean
    Private InitArpeggio As Boolean
    ''' <summary>
    ''' lastDrumKey and DrumKey both start at 0, so on a new instance the two compare equal until
    ''' one of them is assigned.
    ''' </summary>
    Private lastDrumKey As Integer
    Public AWMEl As String
    Public AWMWFNumber As Integer

    ''' <summary>
    ''' Field initializers, including every array allocation above, run after the base Form
    ''' constructor and before InitializeComponent. Any field that InitializeComponent does not set
    ''' still holds its default of Nothing, 0 or False when New returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
