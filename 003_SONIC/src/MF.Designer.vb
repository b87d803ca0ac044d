<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MF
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MF))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SFRefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.LBTop = New System.Windows.Forms.Label()
        Me.LBBot = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.ScanForSONFLOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ADDmi = New System.Windows.Forms.ToolStripMenuItem()
        Me.QSD0ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QSD1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QSD2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QSD3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QSD4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GSM128ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SETTINGSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConigureSONFLOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfigureSONICToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DIAGNOSITICSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DopplerSpectrumToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LEVELADJUSTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetQSDClockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SDI12ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DSOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FirmwareUpgradeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplayDATAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GRAPHToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TEXTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CSVSaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TIMEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LOGGERToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnloadSONFLOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgramSONFLOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InitialiseSONFLOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FLOWPROFILEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EXITToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComState = New System.Windows.Forms.Label()
        Me.SFButton = New System.Windows.Forms.Button()
        Me.SFError = New System.Windows.Forms.Label()
        Me.SFPanel = New System.Windows.Forms.Panel()
        Me.SFPrerelease = New System.Windows.Forms.Label()
        Me.SFData = New System.Windows.Forms.Label()
        Me.SFLabel = New System.Windows.Forms.Label()
        Me.SFR_logCB = New System.Windows.Forms.CheckBox()
        Me.SFStatusGRP = New System.Windows.Forms.GroupBox()
        Me.PB1 = New System.Windows.Forms.PictureBox()
        Me.LOGS = New System.Windows.Forms.TextBox()
        Me.SFPanelSVR = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PortNum = New System.Windows.Forms.NumericUpDown()
        Me.SVR_Trace = New System.Windows.Forms.CheckBox()
        Me.SVR_NodeAddr = New System.Windows.Forms.NumericUpDown()
        Me.SVR_NextSchedTime = New System.Windows.Forms.Label()
        Me.SVR_NextSched = New System.Windows.Forms.NumericUpDown()
        Me.SVR_Disconnect = New System.Windows.Forms.Button()
        Me.SVR_SiteNum = New System.Windows.Forms.NumericUpDown()
        Me.SVR_WaitTime = New System.Windows.Forms.NumericUpDown()
        Me.SVR_AudibleAlert = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ServerURL = New System.Windows.Forms.TextBox()
        Me.ServerLanIP = New System.Windows.Forms.Label()
        Me.ServerWanIP = New System.Windows.Forms.Label()
        Me.SvrURL = New System.Windows.Forms.Label()
        Me.SFServerButton = New System.Windows.Forms.Button()
        Me.SVR_RecTimer = New System.Windows.Forms.Timer(Me.components)
        Me.CanButton = New System.Windows.Forms.Button()
        Me.StarlogV4 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip.SuspendLayout()
        Me.SFPanel.SuspendLayout()
        Me.SFStatusGRP.SuspendLayout()
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SFPanelSVR.SuspendLayout()
        CType(Me.PortNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SVR_NodeAddr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SVR_NextSched, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SVR_SiteNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SVR_WaitTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SFRefreshTimer
        '
        Me.SFRefreshTimer.Interval = 5000
        '
        'ProgressBar1
        '
        Me.ProgressBar1.ForeColor = System.Drawing.SystemColors.MenuHighlight
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'LBTop
        '
        resources.ApplyResources(Me.LBTop, "LBTop")
        Me.LBTop.BackColor = System.Drawing.SystemColors.Control
        Me.LBTop.Name = "LBTop"
        '
        'LBBot
        '
        resources.ApplyResources(Me.LBBot, "LBBot")
        Me.LBBot.Name = "LBBot"
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ScanForSONFLOToolStripMenuItem, Me.ADDmi, Me.SETTINGSToolStripMenuItem, Me.DIAGNOSITICSToolStripMenuItem, Me.DisplayDATAToolStripMenuItem, Me.LOGGERToolStripMenuItem, Me.FLOWPROFILEToolStripMenuItem, Me.EXITToolStripMenuItem})
        resources.ApplyResources(Me.MenuStrip, "MenuStrip")
        Me.MenuStrip.Name = "MenuStrip"
        '
        'ScanForSONFLOToolStripMenuItem
        '
        Me.ScanForSONFLOToolStripMenuItem.BackColor = System.Drawing.Color.Azure
        resources.ApplyResources(Me.ScanForSONFLOToolStripMenuItem, "ScanForSONFLOToolStripMenuItem")
        Me.ScanForSONFLOToolStripMenuItem.Name = "ScanForSONFLOToolStripMenuItem"
        '
        'ADDmi
        '
        Me.ADDmi.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QSD0ToolStripMenuItem, Me.QSD1ToolStripMenuItem, Me.QSD2ToolStripMenuItem, Me.QSD3ToolStripMenuItem, Me.QSD4ToolStripMenuItem, Me.GSM128ToolStripMenuItem})
        resources.ApplyResources(Me.ADDmi, "ADDmi")
        Me.ADDmi.Name = "ADDmi"
        '
        'QSD0ToolStripMenuItem
        '
        Me.QSD0ToolStripMenuItem.Name = "QSD0ToolStripMenuItem"
        resources.ApplyResources(Me.QSD0ToolStripMenuItem, "QSD0ToolStripMenuItem")
        '
        'QSD1ToolStripMenuItem
        '
        Me.QSD1ToolStripMenuItem.Name = "QSD1ToolStripMenuItem"
        resources.ApplyResources(Me.QSD1ToolStripMenuItem, "QSD1ToolStripMenuItem")
        '
        'QSD2ToolStripMenuItem
        '
        Me.QSD2ToolStripMenuItem.Name = "QSD2ToolStripMenuItem"
        resources.ApplyResources(Me.QSD2ToolStripMenuItem, "QSD2ToolStripMenuItem")
        '
        'QSD3ToolStripMenuItem
        '
        Me.QSD3ToolStripMenuItem.Name = "QSD3ToolStripMenuItem"
        resources.ApplyResources(Me.QSD3ToolStripMenuItem, "QSD3ToolStripMenuItem")
        '
        'QSD4ToolStripMenuItem
        '
        Me.QSD4ToolStripMenuItem.Name = "QSD4ToolStripMenuItem"
        resources.ApplyResources(Me.QSD4ToolStripMenuItem, "QSD4ToolStripMenuItem")
        '
        'GSM128ToolStripMenuItem
        '
        Me.GSM128ToolStripMenuItem.Name = "GSM128ToolStripMenuItem"
        resources.ApplyResources(Me.GSM128ToolStripMenuItem, "GSM128ToolStripMenuItem")
        '
        'SETTINGSToolStripMenuItem
        '
        Me.SETTINGSToolStripMenuItem.BackColor = System.Drawing.Color.Azure
        Me.SETTINGSToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConigureSONFLOToolStripMenuItem, Me.ConfigureSONICToolStripMenuItem})
        resources.ApplyResources(Me.SETTINGSToolStripMenuItem, "SETTINGSToolStripMenuItem")
        Me.SETTINGSToolStripMenuItem.Name = "SETTINGSToolStripMenuItem"
        '
        'ConigureSONFLOToolStripMenuItem
        '
        resources.ApplyResources(Me.ConigureSONFLOToolStripMenuItem, "ConigureSONFLOToolStripMenuItem")
        Me.ConigureSONFLOToolStripMenuItem.Name = "ConigureSONFLOToolStripMenuItem"
        '
        'ConfigureSONICToolStripMenuItem
        '
        Me.ConfigureSONICToolStripMenuItem.Name = "ConfigureSONICToolStripMenuItem"
        resources.ApplyResources(Me.ConfigureSONICToolStripMenuItem, "ConfigureSONICToolStripMenuItem")
        '
        'DIAGNOSITICSToolStripMenuItem
        '
        Me.DIAGNOSITICSToolStripMenuItem.BackColor = System.Drawing.Color.Azure
        Me.DIAGNOSITICSToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DopplerSpectrumToolStripMenuItem, Me.LEVELADJUSTToolStripMenuItem, Me.SetQSDClockToolStripMenuItem, Me.SDI12ToolStripMenuItem, Me.DSOToolStripMenuItem, Me.FirmwareUpgradeToolStripMenuItem})
        resources.ApplyResources(Me.DIAGNOSITICSToolStripMenuItem, "DIAGNOSITICSToolStripMenuItem")
        Me.DIAGNOSITICSToolStripMenuItem.Name = "DIAGNOSITICSToolStripMenuItem"
        '
        'DopplerSpectrumToolStripMenuItem
        '
        Me.DopplerSpectrumToolStripMenuItem.Name = "DopplerSpectrumToolStripMenuItem"
        resources.ApplyResources(Me.DopplerSpectrumToolStripMenuItem, "DopplerSpectrumToolStripMenuItem")
        '
        'LEVELADJUSTToolStripMenuItem
        '
        Me.LEVELADJUSTToolStripMenuItem.Name = "LEVELADJUSTToolStripMenuItem"
        resources.ApplyResources(Me.LEVELADJUSTToolStripMenuItem, "LEVELADJUSTToolStripMenuItem")
        '
        'SetQSDClockToolStripMenuItem
        '
        Me.SetQSDClockToolStripMenuItem.Name = "SetQSDClockToolStripMenuItem"
        resources.ApplyResources(Me.SetQSDClockToolStripMenuItem, "SetQSDClockToolStripMenuItem")
        '
        'SDI12ToolStripMenuItem
        '
        Me.SDI12ToolStripMenuItem.Name = "SDI12ToolStripMenuItem"
        resources.ApplyResources(Me.SDI12ToolStripMenuItem, "SDI12ToolStripMenuItem")
        '
        'DSOToolStripMenuItem
        '
        Me.DSOToolStripMenuItem.Name = "DSOToolStripMenuItem"
        resources.ApplyResources(Me.DSOToolStripMenuItem, "DSOToolStripMenuItem")
        '
        'FirmwareUpgradeToolStripMenuItem
        '
        Me.FirmwareUpgradeToolStripMenuItem.Name = "FirmwareUpgradeToolStripMenuItem"
        resources.ApplyResources(Me.FirmwareUpgradeToolStripMenuItem, "FirmwareUpgradeToolStripMenuItem")
        '
        'DisplayDATAToolStripMenuItem
        '
        Me.DisplayDATAToolStripMenuItem.BackColor = System.Drawing.Color.Azure
        Me.DisplayDATAToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GRAPHToolStripMenuItem, Me.TEXTToolStripMenuItem, Me.CSVSaveToolStripMenuItem, Me.TIMEToolStripMenuItem})
        resources.ApplyResources(Me.DisplayDATAToolStripMenuItem, "DisplayDATAToolStripMenuItem")
        Me.DisplayDATAToolStripMenuItem.Name = "DisplayDATAToolStripMenuItem"
        '
        'GRAPHToolStripMenuItem
        '
        Me.GRAPHToolStripMenuItem.Name = "GRAPHToolStripMenuItem"
        resources.ApplyResources(Me.GRAPHToolStripMenuItem, "GRAPHToolStripMenuItem")
        '
        'TEXTToolStripMenuItem
        '
        Me.TEXTToolStripMenuItem.Name = "TEXTToolStripMenuItem"
        resources.ApplyResources(Me.TEXTToolStripMenuItem, "TEXTToolStripMenuItem")
        '
        'CSVSaveToolStripMenuItem
        '
        Me.CSVSaveToolStripMenuItem.Name = "CSVSaveToolStripMenuItem"
        resources.ApplyResources(Me.CSVSaveToolStripMenuItem, "CSVSaveToolStripMenuItem")
        '
        'TIMEToolStripMenuItem
        '
        Me.TIMEToolStripMenuItem.Name = "TIMEToolStripMenuItem"
        resources.ApplyResources(Me.TIMEToolStripMenuItem, "TIMEToolStripMenuItem")
        '
        'LOGGERToolStripMenuItem
        '
        Me.LOGGERToolStripMenuItem.BackColor = System.Drawing.Color.Azure
        Me.LOGGERToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UnloadSONFLOToolStripMenuItem, Me.ProgramSONFLOToolStripMenuItem, Me.InitialiseSONFLOToolStripMenuItem})
        resources.ApplyResources(Me.LOGGERToolStripMenuItem, "LOGGERToolStripMenuItem")
        Me.LOGGERToolStripMenuItem.Name = "LOGGERToolStripMenuItem"
        '
        'UnloadSONFLOToolStripMenuItem
        '
        Me.UnloadSONFLOToolStripMenuItem.Name = "UnloadSONFLOToolStripMenuItem"
        resources.ApplyResources(Me.UnloadSONFLOToolStripMenuItem, "UnloadSONFLOToolStripMenuItem")
        '
        'ProgramSONFLOToolStripMenuItem
        '
        Me.ProgramSONFLOToolStripMenuItem.Name = "ProgramSONFLOToolStripMenuItem"
        resources.ApplyResources(Me.ProgramSONFLOToolStripMenuItem, "ProgramSONFLOToolStripMenuItem")
        '
        'InitialiseSONFLOToolStripMenuItem
        '
        Me.InitialiseSONFLOToolStripMenuItem.Name = "InitialiseSONFLOToolStripMenuItem"
        resources.ApplyResources(Me.InitialiseSONFLOToolStripMenuItem, "InitialiseSONFLOToolStripMenuItem")
        '
        'FLOWPROFILEToolStripMenuItem
        '
        Me.FLOWPROFILEToolStripMenuItem.BackColor = System.Drawing.Color.Azure
        resources.ApplyResources(Me.FLOWPROFILEToolStripMenuItem, "FLOWPROFILEToolStripMenuItem")
        Me.FLOWPROFILEToolStripMenuItem.Name = "FLOWPROFILEToolStripMenuItem"
        '
        'EXITToolStripMenuItem
        '
        Me.EXITToolStripMenuItem.BackColor = System.Drawing.Color.Azure
        resources.ApplyResources(Me.EXITToolStripMenuItem, "EXITToolStripMenuItem")
        Me.EXITToolStripMenuItem.Name = "EXITToolStripMenuItem"
        '
        'ComState
        '
        resources.ApplyResources(Me.ComState, "ComState")
        Me.ComState.Name = "ComState"
        '
        'SFButton
        '
        Me.SFButton.BackColor = System.Drawing.Color.PaleGreen
        resources.ApplyResources(Me.SFButton, "SFButton")
        Me.SFButton.Name = "SFButton"
        Me.SFButton.UseVisualStyleBackColor = False
        '
        'SFError
        '
        resources.ApplyResources(Me.SFError, "SFError")
        Me.SFError.ForeColor = System.Drawing.Color.Red
        Me.SFError.Name = "SFError"
        '
        'SFPanel
        '
        resources.ApplyResources(Me.SFPanel, "SFPanel")
        Me.SFPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SFPanel.Controls.Add(Me.SFPrerelease)
        Me.SFPanel.Controls.Add(Me.SFData)
        Me.SFPanel.Controls.Add(Me.SFLabel)
        Me.SFPanel.Controls.Add(Me.SFButton)
        Me.SFPanel.Name = "SFPanel"
        '
        'SFPrerelease
        '
        Me.SFPrerelease.AllowDrop = True
        resources.ApplyResources(Me.SFPrerelease, "SFPrerelease")
        Me.SFPrerelease.ForeColor = System.Drawing.Color.Red
        Me.SFPrerelease.Name = "SFPrerelease"
        '
        'SFData
        '
        resources.ApplyResources(Me.SFData, "SFData")
        Me.SFData.Name = "SFData"
        '
        'SFLabel
        '
        resources.ApplyResources(Me.SFLabel, "SFLabel")
        Me.SFLabel.Name = "SFLabel"
        '
        'SFR_logCB
        '
        resources.ApplyResources(Me.SFR_logCB, "SFR_logCB")
        Me.SFR_logCB.Name = "SFR_logCB"
        Me.SFR_logCB.UseVisualStyleBackColor = True
        '
        'SFStatusGRP
        '
        Me.SFStatusGRP.BackColor = System.Drawing.SystemColors.Control
        Me.SFStatusGRP.Controls.Add(Me.PB1)
        Me.SFStatusGRP.Controls.Add(Me.SFR_logCB)
        Me.SFStatusGRP.Controls.Add(Me.LOGS)
        Me.SFStatusGRP.Controls.Add(Me.SFPanelSVR)
        Me.SFStatusGRP.Controls.Add(Me.SFPanel)
        resources.ApplyResources(Me.SFStatusGRP, "SFStatusGRP")
        Me.SFStatusGRP.Name = "SFStatusGRP"
        Me.SFStatusGRP.TabStop = False
        '
        'PB1
        '
        Me.PB1.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.PB1, "PB1")
        Me.PB1.Name = "PB1"
        Me.PB1.TabStop = False
        '
        'LOGS
        '
        Me.LOGS.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.LOGS, "LOGS")
        Me.LOGS.Name = "LOGS"
        '
        'SFPanelSVR
        '
        Me.SFPanelSVR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SFPanelSVR.Controls.Add(Me.Label7)
        Me.SFPanelSVR.Controls.Add(Me.PortNum)
        Me.SFPanelSVR.Controls.Add(Me.SVR_Trace)
        Me.SFPanelSVR.Controls.Add(Me.SVR_NodeAddr)
        Me.SFPanelSVR.Controls.Add(Me.SVR_NextSchedTime)
        Me.SFPanelSVR.Controls.Add(Me.SVR_NextSched)
        Me.SFPanelSVR.Controls.Add(Me.SVR_Disconnect)
        Me.SFPanelSVR.Controls.Add(Me.SVR_SiteNum)
        Me.SFPanelSVR.Controls.Add(Me.SVR_WaitTime)
        Me.SFPanelSVR.Controls.Add(Me.SVR_AudibleAlert)
        Me.SFPanelSVR.Controls.Add(Me.Label6)
        Me.SFPanelSVR.Controls.Add(Me.Label5)
        Me.SFPanelSVR.Controls.Add(Me.Label4)
        Me.SFPanelSVR.Controls.Add(Me.Label3)
        Me.SFPanelSVR.Controls.Add(Me.Label1)
        Me.SFPanelSVR.Controls.Add(Me.Label2)
        Me.SFPanelSVR.Controls.Add(Me.ServerURL)
        Me.SFPanelSVR.Controls.Add(Me.ServerLanIP)
        Me.SFPanelSVR.Controls.Add(Me.ServerWanIP)
        Me.SFPanelSVR.Controls.Add(Me.SvrURL)
        Me.SFPanelSVR.Controls.Add(Me.SFServerButton)
        resources.ApplyResources(Me.SFPanelSVR, "SFPanelSVR")
        Me.SFPanelSVR.Name = "SFPanelSVR"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'PortNum
        '
        resources.ApplyResources(Me.PortNum, "PortNum")
        Me.PortNum.Maximum = New Decimal(New Integer() {3905, 0, 0, 0})
        Me.PortNum.Minimum = New Decimal(New Integer() {3900, 0, 0, 0})
        Me.PortNum.Name = "PortNum"
        Me.PortNum.Value = New Decimal(New Integer() {3900, 0, 0, 0})
        '
        'SVR_Trace
        '
        resources.ApplyResources(Me.SVR_Trace, "SVR_Trace")
        Me.SVR_Trace.Name = "SVR_Trace"
        Me.SVR_Trace.UseVisualStyleBackColor = True
        '
        'SVR_NodeAddr
        '
        resources.ApplyResources(Me.SVR_NodeAddr, "SVR_NodeAddr")
        Me.SVR_NodeAddr.Maximum = New Decimal(New Integer() {128, 0, 0, 0})
        Me.SVR_NodeAddr.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.SVR_NodeAddr.Name = "SVR_NodeAddr"
        Me.SVR_NodeAddr.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'SVR_NextSchedTime
        '
        resources.ApplyResources(Me.SVR_NextSchedTime, "SVR_NextSchedTime")
        Me.SVR_NextSchedTime.Name = "SVR_NextSchedTime"
        '
        'SVR_NextSched
        '
        Me.SVR_NextSched.Increment = New Decimal(New Integer() {15, 0, 0, 0})
        resources.ApplyResources(Me.SVR_NextSched, "SVR_NextSched")
        Me.SVR_NextSched.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.SVR_NextSched.Name = "SVR_NextSched"
        '
        'SVR_Disconnect
        '
        Me.SVR_Disconnect.BackColor = System.Drawing.Color.PaleGreen
        resources.ApplyResources(Me.SVR_Disconnect, "SVR_Disconnect")
        Me.SVR_Disconnect.Name = "SVR_Disconnect"
        Me.SVR_Disconnect.UseVisualStyleBackColor = False
        '
        'SVR_SiteNum
        '
        resources.ApplyResources(Me.SVR_SiteNum, "SVR_SiteNum")
        Me.SVR_SiteNum.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.SVR_SiteNum.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.SVR_SiteNum.Name = "SVR_SiteNum"
        Me.SVR_SiteNum.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'SVR_WaitTime
        '
        Me.SVR_WaitTime.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.SVR_WaitTime, "SVR_WaitTime")
        Me.SVR_WaitTime.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.SVR_WaitTime.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.SVR_WaitTime.Name = "SVR_WaitTime"
        Me.SVR_WaitTime.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'SVR_AudibleAlert
        '
        resources.ApplyResources(Me.SVR_AudibleAlert, "SVR_AudibleAlert")
        Me.SVR_AudibleAlert.Name = "SVR_AudibleAlert"
        Me.SVR_AudibleAlert.UseVisualStyleBackColor = True
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'ServerURL
        '
        resources.ApplyResources(Me.ServerURL, "ServerURL")
        Me.ServerURL.Name = "ServerURL"
        '
        'ServerLanIP
        '
        resources.ApplyResources(Me.ServerLanIP, "ServerLanIP")
        Me.ServerLanIP.Name = "ServerLanIP"
        '
        'ServerWanIP
        '
        resources.ApplyResources(Me.ServerWanIP, "ServerWanIP")
        Me.ServerWanIP.Name = "ServerWanIP"
        '
        'SvrURL
        '
        resources.ApplyResources(Me.SvrURL, "SvrURL")
        Me.SvrURL.Name = "SvrURL"
        '
        'SFServerButton
        '
        Me.SFServerButton.BackColor = System.Drawing.Color.PaleGreen
        resources.ApplyResources(Me.SFServerButton, "SFServerButton")
        Me.SFServerButton.Name = "SFServerButton"
        Me.SFServerButton.UseVisualStyleBackColor = False
        '
        'CanButton
        '
        Me.CanButton.BackColor = System.Drawing.Color.Yellow
        resources.ApplyResources(Me.CanButton, "CanButton")
        Me.CanButton.ForeColor = System.Drawing.Color.Red
        Me.CanButton.Name = "CanButton"
        Me.CanButton.UseVisualStyleBackColor = False
        '
        'StarlogV4
        '
        Me.StarlogV4.Interval = 10
        '
        'MF
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CanButton)
        Me.Controls.Add(Me.ComState)
        Me.Controls.Add(Me.LBBot)
        Me.Controls.Add(Me.LBTop)
        Me.Controls.Add(Me.SFError)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.SFStatusGRP)
        Me.Controls.Add(Me.MenuStrip)
        Me.Name = "MF"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.SFPanel.ResumeLayout(False)
        Me.SFPanel.PerformLayout()
        Me.SFStatusGRP.ResumeLayout(False)
        Me.SFStatusGRP.PerformLayout()
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SFPanelSVR.ResumeLayout(False)
        Me.SFPanelSVR.PerformLayout()
        CType(Me.PortNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SVR_NodeAddr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SVR_NextSched, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SVR_SiteNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SVR_WaitTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SFRefreshTimer As System.Windows.Forms.Timer
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LBTop As System.Windows.Forms.Label
    Friend WithEvents LBBot As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents ScanForSONFLOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LOGGERToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnloadSONFLOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgramSONFLOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InitialiseSONFLOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisplayDATAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GRAPHToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TEXTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CSVSaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETTINGSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConigureSONFLOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConfigureSONICToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DIAGNOSITICSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SDI12ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DSOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EXITToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FirmwareUpgradeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComState As System.Windows.Forms.Label
    Friend WithEvents SFButton As System.Windows.Forms.Button
    Friend WithEvents SFError As System.Windows.Forms.Label
    Friend WithEvents SFPanel As System.Windows.Forms.Panel
    Friend WithEvents SFStatusGRP As System.Windows.Forms.GroupBox
    Friend WithEvents SFData As System.Windows.Forms.Label
    Friend WithEvents SFLabel As System.Windows.Forms.Label
    Friend WithEvents SFPanelSVR As System.Windows.Forms.Panel
    Friend WithEvents SFServerButton As System.Windows.Forms.Button
    Friend WithEvents ServerLanIP As System.Windows.Forms.Label
    Friend WithEvents ServerWanIP As System.Windows.Forms.Label
    Friend WithEvents SVR_RecTimer As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SVR_AudibleAlert As System.Windows.Forms.CheckBox
    Friend WithEvents SVR_WaitTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents SVR_SiteNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents SVR_Disconnect As System.Windows.Forms.Button
    Friend WithEvents SVR_NextSched As System.Windows.Forms.NumericUpDown
    Friend WithEvents SVR_NextSchedTime As System.Windows.Forms.Label
    Friend WithEvents SVR_NodeAddr As System.Windows.Forms.NumericUpDown
    Friend WithEvents SVR_Trace As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PortNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents DopplerSpectrumToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ServerURL As System.Windows.Forms.TextBox
    Friend WithEvents SvrURL As System.Windows.Forms.Label
    Friend WithEvents ADDmi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QSD0ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QSD1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QSD2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QSD3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QSD4ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GSM128ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LEVELADJUSTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LOGS As System.Windows.Forms.TextBox
    Friend WithEvents PB1 As System.Windows.Forms.PictureBox
    Friend WithEvents SFR_logCB As System.Windows.Forms.CheckBox
    Friend WithEvents SFPrerelease As System.Windows.Forms.Label
    Friend WithEvents SetQSDClockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TIMEToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CanButton As System.Windows.Forms.Button
    Friend WithEvents FLOWPROFILEToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StarlogV4 As System.Windows.Forms.Timer
End Class
