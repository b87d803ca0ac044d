<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Diagnostic
    Inherits System.Windows.Forms.Form

    Dim myfile As String = ""
    Dim frame As Integer = 0
    Dim lost As Integer = 0
    Dim screen As Integer = 1
    Dim FFT_loaded As Integer = 0
    Dim FFT_maxfreq As Double
    Dim FFT_binvalue As Double
    Dim FFT_peak As Double
    ''' <summary>
    ''' Int16 holds at most 32767. Assigning a larger result raises OverflowException while integer
    ''' overflow checks are on.
    ''' </summary>
    Dim FFT_resultbin As Int16
    Dim FFT_resultfreq As Int16
    Dim FFT_dopshift As Int16
    Dim Fq1 As Int16
    Dim Fq2 As Int16
    Dim Nq1 As Int16
    Dim Nq2 As Int16
    ''' <summary>
    ''' Eight entries, so only indexes 0 to 7 are valid.
    ''' </summary>
    Dim DSOT = New Double() {6.25, 15.625, 31.25, 62.5, 156.25, 312.5, 625, 1562.5}
    ''' <summary>
    ''' Eight entries; index 0 gives 0.
    ''' </summary>
    Dim HPFC = New Double() {0, 0.01, 0.025, 0.05, 0.075, 0.1, 0.15, 0.2}
    Dim DSOsamp As Int16
    Dim DSOtrig As Int16
    Dim DSOchan As Int16
    Dim DSOssiz As Int16
    Dim DSOrate As Int16
    ''' <summary>
    ''' These arrays start as Nothing and must be sized with ReDim before they are indexed.
    ''' </summary>
    Dim REX() As Double
    Dim IMX() As Double
    Dim WIN() As Double
    Dim TMP() As Double
    Dim Overrange As Integer
    Dim ORngecnt As Integer
    ''' <summary>
    ''' A single As clause covers both names, so Minsmpl is also an Integer.
    ''' </summary>
    Dim Maxsmpl, Minsmpl As Integer
    Private Const SOS As Double = 1483
    Private Const xmitFq As Double = 2 ' XMIT frequency, in MHz
    Private Const SMCLK = 16  ' system clock = 16 MHz

    ''' <summary>
    ''' InitializeComponent must run first, because every WithEvents control field stays Nothing
    ''' until it creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form dispose even if disposing the component list
        ' throws.
        Try
            ' When disposing is False, the call comes from finalization, so managed components are
            ' left alone. The component list can also be Nothing if no non-visual components were
            ' added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls. Assigning a new control to one of
    ''' these fields moves its handlers to the new instance.
    ''' </summary>
    Friend WithEvents Sleep As System.Windows.Forms.Button
    Friend WithEvents Wake As System.Windows.Forms.Button
    Friend WithEvents CommsTest As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents DSO As System.Windows.Forms.Button
    Friend WithEvents Message As System.Windows.Forms.Label
    Friend WithEvents CRC As System.Windows.Forms.Button
    Friend WithEvents DIAGreturn As System.Windows.Forms.Button
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents DSOGroup As System.Windows.Forms.GroupBox
    Friend WithEvents Chan1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents SmpRate As System.Windows.Forms.NumericUpDown
    Friend WithEvents H_Scale As System.Windows.Forms.Label
    Friend WithEvents Trig1 As System.Windows.Forms.Button
    Friend WithEvents XZoom As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents AGain As System.Windows.Forms.NumericUpDown
    Friend WithEvents Run As System.Windows.Forms.Button
    Friend WithEvents RECcsv As System.Windows.Forms.Button
    Friend WithEvents DGain As System.Windows.Forms.NumericUpDown
    Friend WithEvents BitsLabel As System.Windows.Forms.Label
    Friend WithEvents Heading As System.Windows.Forms.Label
    Friend WithEvents Start As System.Windows.Forms.Button
    Friend WithEvents Chan1Label As System.Windows.Forms.Label
    Friend WithEvents Chan2Label As System.Windows.Forms.Label
    Friend WithEvents V_Scale As System.Windows.Forms.Label
    Friend WithEvents Samples_UpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents SampleLabel As System.Windows.Forms.Label
    Friend WithEvents DriveLabel As System.Windows.Forms.Label
    Friend WithEvents FFTButton As System.Windows.Forms.Button
    Friend WithEvents H_Sample As System.Windows.Forms.Label
    Friend WithEvents WinBox As System.Windows.Forms.ComboBox
    Friend WithEvents XTBar As System.Windows.Forms.TrackBar
    Friend WithEvents PkBox As System.Windows.Forms.ComboBox
    Friend WithEvents XLbl As System.Windows.Forms.Label
    Friend WithEvents AutoCB As System.Windows.Forms.CheckBox
    Friend WithEvents FFTGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PostFilCB As System.Windows.Forms.CheckBox
    Friend WithEvents CVSUpDn As System.Windows.Forms.NumericUpDown
    Friend WithEvents FFTBox As System.Windows.Forms.ComboBox
    Friend WithEvents PostHpfBinsTB As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Readcsv As System.Windows.Forms.Button
    Friend WithEvents PB1 As System.Windows.Forms.PictureBox
    Friend WithEvents FOBox As System.Windows.Forms.ComboBox
    Friend WithEvents AvCB As System.Windows.Forms.CheckBox
    Friend WithEvents AvTB As System.Windows.Forms.TextBox
    Friend WithEvents AvUpDn As System.Windows.Forms.NumericUpDown
    Friend WithEvents FltBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Chan2on As System.Windows.Forms.CheckBox
    Friend WithEvents Chan2 As System.Windows.Forms.TextBox
    Friend WithEvents HPiirUPDN As System.Windows.Forms.NumericUpDown
    Friend WithEvents HPiirLBL As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CB32Bit As System.Windows.Forms.CheckBox
    Friend WithEvents CBVAuto As System.Windows.Forms.CheckBox
    Friend WithEvents DebugBox As System.Windows.Forms.ComboBox
    Friend WithEvents PWGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PWDdisplay As System.Windows.Forms.ComboBox
    Friend WithEvents PWDStats As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PWDgate As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PWDrange As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PWDrssi As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents DCBalCB As System.Windows.Forms.CheckBox
    Friend WithEvents PWTestGB As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents PWTestfq As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PWTRetrig As System.Windows.Forms.NumericUpDown
    Friend WithEvents PWTAddr As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PWTRespWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents PWTUpdate As System.Windows.Forms.Button
    Friend WithEvents PWTDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents SigGenBT As System.Windows.Forms.Button
    Friend WithEvents PWLinkBT As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents PWDburst As System.Windows.Forms.NumericUpDown
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Piezos As System.Windows.Forms.ComboBox
End Class
