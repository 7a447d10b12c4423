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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.tbcMain = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.dgvServers = New System.Windows.Forms.DataGridView()
        Me.servName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.servAddress = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.servTimeout = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.servActive = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.servAlert = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblBrowse = New System.Windows.Forms.Label()
        Me.txtBrowse = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.webDonate = New System.Windows.Forms.WebBrowser()
        Me.tmrPINGER = New System.Windows.Forms.Timer(Me.components)
        Me.ntfyTray = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.lblDisplayText = New System.Windows.Forms.Label()
        Me.txtDisplayText = New System.Windows.Forms.TextBox()
        Me.btnTestDisplay = New System.Windows.Forms.Button()
        Me.lblOnlineDisplay = New System.Windows.Forms.Label()
        Me.txtOnlineDisplay = New System.Windows.Forms.TextBox()
        Me.btnTestOnline = New System.Windows.Forms.Button()
        Me.tbcMain.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.dgvServers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcMain
        '
        Me.tbcMain.Controls.Add(Me.TabPage1)
        Me.tbcMain.Controls.Add(Me.TabPage2)
        Me.tbcMain.Controls.Add(Me.TabPage3)
        Me.tbcMain.Location = New System.Drawing.Point(12, 12)
        Me.tbcMain.Name = "tbcMain"
        Me.tbcMain.SelectedIndex = 0
        Me.tbcMain.Size = New System.Drawing.Size(452, 488)
        Me.tbcMain.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.dgvServers)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(444, 462)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Server Display"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'dgvServers
        '
        Me.dgvServers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvServers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.servName, Me.servAddress, Me.servTimeout, Me.servActive, Me.servAlert})
        Me.dgvServers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvServers.Location = New System.Drawing.Point(3, 3)
        Me.dgvServers.Name = "dgvServers"
        Me.dgvServers.Size = New System.Drawing.Size(438, 456)
        Me.dgvServers.TabIndex = 0
        '
        'servName
        '
        Me.servName.HeaderText = "Server Name"
        Me.servName.Name = "servName"
        Me.servName.Width = 110
        '
        'servAddress
        '
        DataGridViewCellStyle2.NullValue = Nothing
        Me.servAddress.DefaultCellStyle = DataGridViewCellStyle2
        Me.servAddress.HeaderText = "Server Address"
        Me.servAddress.Name = "servAddress"
        Me.servAddress.Width = 110
        '
        'servTimeout
        '
        Me.servTimeout.HeaderText = "Timeout"
        Me.servTimeout.Name = "servTimeout"
        Me.servTimeout.Width = 55
        '
        'servActive
        '
        Me.servActive.HeaderText = "Monitor?"
        Me.servActive.Name = "servActive"
        Me.servActive.Width = 55
        '
        'servAlert
        '
        Me.servAlert.HeaderText = "Alert"
        Me.servAlert.Name = "servAlert"
        Me.servAlert.Width = 55
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.FlowLayoutPanel1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(444, 462)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Options"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.lblBrowse)
        Me.FlowLayoutPanel1.Controls.Add(Me.txtBrowse)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnBrowse)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblDisplayText)
        Me.FlowLayoutPanel1.Controls.Add(Me.txtDisplayText)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnTestDisplay)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblOnlineDisplay)
        Me.FlowLayoutPanel1.Controls.Add(Me.txtOnlineDisplay)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnTestOnline)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(438, 456)
        Me.FlowLayoutPanel1.TabIndex = 0
        '
        'lblBrowse
        '
        Me.lblBrowse.Location = New System.Drawing.Point(3, 3)
        Me.lblBrowse.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.lblBrowse.Name = "lblBrowse"
        Me.lblBrowse.Size = New System.Drawing.Size(100, 23)
        Me.lblBrowse.TabIndex = 0
        Me.lblBrowse.Text = "Settings File:"
        Me.lblBrowse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtBrowse
        '
        Me.txtBrowse.Location = New System.Drawing.Point(109, 5)
        Me.txtBrowse.Margin = New System.Windows.Forms.Padding(3, 5, 3, 3)
        Me.txtBrowse.Name = "txtBrowse"
        Me.txtBrowse.ReadOnly = True
        Me.txtBrowse.Size = New System.Drawing.Size(235, 20)
        Me.txtBrowse.TabIndex = 1
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(350, 3)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.webDonate)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(444, 462)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "About"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'webDonate
        '
        Me.webDonate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webDonate.Location = New System.Drawing.Point(0, 0)
        Me.webDonate.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webDonate.Name = "webDonate"
        Me.webDonate.ScriptErrorsSuppressed = True
        Me.webDonate.ScrollBarsEnabled = False
        Me.webDonate.Size = New System.Drawing.Size(444, 462)
        Me.webDonate.TabIndex = 0
        Me.webDonate.Url = New System.Uri("http://donate.example/donate.html", System.UriKind.Absolute)
        Me.webDonate.WebBrowserShortcutsEnabled = False
        '
        'tmrPINGER
        '
        Me.tmrPINGER.Enabled = True
        Me.tmrPINGER.Interval = 1000
        '
        'ntfyTray
        '
        Me.ntfyTray.Icon = CType(resources.GetObject("ntfyTray.Icon"), System.Drawing.Icon)
        Me.ntfyTray.Text = "ServerWatchPro"
        Me.ntfyTray.Visible = True
        '
        'lblDisplayText
        '
        Me.lblDisplayText.Location = New System.Drawing.Point(3, 32)
        Me.lblDisplayText.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.lblDisplayText.Name = "lblDisplayText"
        Me.lblDisplayText.Size = New System.Drawing.Size(100, 23)
        Me.lblDisplayText.TabIndex = 3
        Me.lblDisplayText.Text = "Offline Message:"
        Me.lblDisplayText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDisplayText
        '
        Me.txtDisplayText.Location = New System.Drawing.Point(109, 34)
        Me.txtDisplayText.Margin = New System.Windows.Forms.Padding(3, 5, 3, 3)
        Me.txtDisplayText.Multiline = True
        Me.txtDisplayText.Name = "txtDisplayText"
        Me.txtDisplayText.Size = New System.Drawing.Size(235, 59)
        Me.txtDisplayText.TabIndex = 4
        Me.txtDisplayText.Text = "{0},at {1}, is not responding to our ping."
        '
        'btnTestDisplay
        '
        Me.btnTestDisplay.Location = New System.Drawing.Point(350, 32)
        Me.btnTestDisplay.Name = "btnTestDisplay"
        Me.btnTestDisplay.Size = New System.Drawing.Size(75, 23)
        Me.btnTestDisplay.TabIndex = 5
        Me.btnTestDisplay.Text = "Test"
        Me.btnTestDisplay.UseVisualStyleBackColor = True
        '
        'lblOnlineDisplay
        '
        Me.lblOnlineDisplay.Location = New System.Drawing.Point(3, 99)
        Me.lblOnlineDisplay.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.lblOnlineDisplay.Name = "lblOnlineDisplay"
        Me.lblOnlineDisplay.Size = New System.Drawing.Size(100, 23)
        Me.lblOnlineDisplay.TabIndex = 6
        Me.lblOnlineDisplay.Text = "Online Message:"
        Me.lblOnlineDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtOnlineDisplay
        '
        Me.txtOnlineDisplay.Location = New System.Drawing.Point(109, 101)
        Me.txtOnlineDisplay.Margin = New System.Windows.Forms.Padding(3, 5, 3, 3)
        Me.txtOnlineDisplay.Multiline = True
        Me.txtOnlineDisplay.Name = "txtOnlineDisplay"
        Me.txtOnlineDisplay.Size = New System.Drawing.Size(235, 59)
        Me.txtOnlineDisplay.TabIndex = 7
        Me.txtOnlineDisplay.Text = "{0},at {1}, has started to respond to our ping."
        '
        'btnTestOnline
        '
        Me.btnTestOnline.Location = New System.Drawing.Point(350, 99)
        Me.btnTestOnline.Name = "btnTestOnline"
        Me.btnTestOnline.Size = New System.Drawing.Size(75, 23)
        Me.btnTestOnline.TabIndex = 8
        Me.btnTestOnline.Text = "Test"
        Me.btnTestOnline.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(476, 512)
        Me.Controls.Add(Me.tbcMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "ServerWatch 4"
        Me.tbcMain.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.dgvServers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbcMain As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents dgvServers As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents tmrPINGER As System.Windows.Forms.Timer
    Friend WithEvents ntfyTray As System.Windows.Forms.NotifyIcon
    Friend WithEvents webDonate As System.Windows.Forms.WebBrowser
    Friend WithEvents servName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents servAddress As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents servTimeout As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents servActive As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents servAlert As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblBrowse As System.Windows.Forms.Label
    Friend WithEvents txtBrowse As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lblDisplayText As System.Windows.Forms.Label
    Friend WithEvents txtDisplayText As System.Windows.Forms.TextBox
    Friend WithEvents btnTestDisplay As System.Windows.Forms.Button
    Friend WithEvents lblOnlineDisplay As System.Windows.Forms.Label
    Friend WithEvents txtOnlineDisplay As System.Windows.Forms.TextBox
    Friend WithEvents btnTestOnline As System.Windows.Forms.Button

End Class
