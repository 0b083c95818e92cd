<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblDSN As System.Windows.Forms.Label
    Friend WithEvents txtDSN As System.Windows.Forms.TextBox
    Friend WithEvents lblReportOption As System.Windows.Forms.Label
    Friend WithEvents txtReportOption As System.Windows.Forms.TextBox
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents lblReportName As System.Windows.Forms.Label
    Friend WithEvents txtReportName As System.Windows.Forms.TextBox
    Friend WithEvents lblReportLocation As System.Windows.Forms.Label
    Friend WithEvents txtReportLocation As System.Windows.Forms.TextBox
    Friend WithEvents lblCompanyName As System.Windows.Forms.Label
    Friend WithEvents txtCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents lblRptViewVersion As System.Windows.Forms.Label
    Friend WithEvents txtRptViewVersion As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblDSN = New System.Windows.Forms.Label()
        Me.txtDSN = New System.Windows.Forms.TextBox()
        Me.lblReportOption = New System.Windows.Forms.Label()
        Me.txtReportOption = New System.Windows.Forms.TextBox()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.lblReportName = New System.Windows.Forms.Label()
        Me.txtReportName = New System.Windows.Forms.TextBox()
        Me.lblReportLocation = New System.Windows.Forms.Label()
        Me.txtReportLocation = New System.Windows.Forms.TextBox()
        Me.lblCompanyName = New System.Windows.Forms.Label()
        Me.txtCompanyName = New System.Windows.Forms.TextBox()
        Me.lblRptViewVersion = New System.Windows.Forms.Label()
        Me.txtRptViewVersion = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lblUserName
        '
        Me.lblUserName.Location = New System.Drawing.Point(12, 15)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(110, 20)
        Me.lblUserName.Text = "User Name"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(128, 12)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.ReadOnly = True
        Me.txtUserName.Size = New System.Drawing.Size(360, 20)
        Me.txtUserName.TabIndex = 0
        '
        'lblDSN
        '
        Me.lblDSN.Location = New System.Drawing.Point(12, 43)
        Me.lblDSN.Name = "lblDSN"
        Me.lblDSN.Size = New System.Drawing.Size(110, 20)
        Me.lblDSN.Text = "Server"
        '
        'txtDSN
        '
        Me.txtDSN.Location = New System.Drawing.Point(128, 40)
        Me.txtDSN.Name = "txtDSN"
        Me.txtDSN.ReadOnly = True
        Me.txtDSN.Size = New System.Drawing.Size(360, 20)
        Me.txtDSN.TabIndex = 1
        '
        'lblReportOption
        '
        Me.lblReportOption.Location = New System.Drawing.Point(12, 71)
        Me.lblReportOption.Name = "lblReportOption"
        Me.lblReportOption.Size = New System.Drawing.Size(110, 20)
        Me.lblReportOption.Text = "Report Option"
        '
        'txtReportOption
        '
        Me.txtReportOption.Location = New System.Drawing.Point(128, 68)
        Me.txtReportOption.Name = "txtReportOption"
        Me.txtReportOption.ReadOnly = True
        Me.txtReportOption.Size = New System.Drawing.Size(360, 20)
        Me.txtReportOption.TabIndex = 2
        '
        'lblDatabase
        '
        Me.lblDatabase.Location = New System.Drawing.Point(12, 99)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(110, 20)
        Me.lblDatabase.Text = "Database"
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(128, 96)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.ReadOnly = True
        Me.txtDatabase.Size = New System.Drawing.Size(360, 20)
        Me.txtDatabase.TabIndex = 3
        '
        'lblReportName
        '
        Me.lblReportName.Location = New System.Drawing.Point(12, 127)
        Me.lblReportName.Name = "lblReportName"
        Me.lblReportName.Size = New System.Drawing.Size(110, 20)
        Me.lblReportName.Text = "Report Name"
        '
        'txtReportName
        '
        Me.txtReportName.Location = New System.Drawing.Point(128, 124)
        Me.txtReportName.Name = "txtReportName"
        Me.txtReportName.ReadOnly = True
        Me.txtReportName.Size = New System.Drawing.Size(360, 20)
        Me.txtReportName.TabIndex = 4
        '
        'lblReportLocation
        '
        Me.lblReportLocation.Location = New System.Drawing.Point(12, 155)
        Me.lblReportLocation.Name = "lblReportLocation"
        Me.lblReportLocation.Size = New System.Drawing.Size(110, 20)
        Me.lblReportLocation.Text = "Report Location"
        '
        'txtReportLocation
        '
        Me.txtReportLocation.Location = New System.Drawing.Point(128, 152)
        Me.txtReportLocation.Name = "txtReportLocation"
        Me.txtReportLocation.ReadOnly = True
        Me.txtReportLocation.Size = New System.Drawing.Size(360, 20)
        Me.txtReportLocation.TabIndex = 5
        '
        'lblCompanyName
        '
        Me.lblCompanyName.Location = New System.Drawing.Point(12, 183)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(110, 20)
        Me.lblCompanyName.Text = "Company Name"
        '
        'txtCompanyName
        '
        Me.txtCompanyName.Location = New System.Drawing.Point(128, 180)
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.ReadOnly = True
        Me.txtCompanyName.Size = New System.Drawing.Size(360, 20)
        Me.txtCompanyName.TabIndex = 6
        '
        'lblRptViewVersion
        '
        Me.lblRptViewVersion.Location = New System.Drawing.Point(12, 211)
        Me.lblRptViewVersion.Name = "lblRptViewVersion"
        Me.lblRptViewVersion.Size = New System.Drawing.Size(110, 20)
        Me.lblRptViewVersion.Text = "Viewer Version"
        '
        'txtRptViewVersion
        '
        Me.txtRptViewVersion.Location = New System.Drawing.Point(128, 208)
        Me.txtRptViewVersion.Name = "txtRptViewVersion"
        Me.txtRptViewVersion.ReadOnly = True
        Me.txtRptViewVersion.Size = New System.Drawing.Size(360, 20)
        Me.txtRptViewVersion.TabIndex = 7
        '
        'frmInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(500, 240)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.lblDSN)
        Me.Controls.Add(Me.txtDSN)
        Me.Controls.Add(Me.lblReportOption)
        Me.Controls.Add(Me.txtReportOption)
        Me.Controls.Add(Me.lblDatabase)
        Me.Controls.Add(Me.txtDatabase)
        Me.Controls.Add(Me.lblReportName)
        Me.Controls.Add(Me.txtReportName)
        Me.Controls.Add(Me.lblReportLocation)
        Me.Controls.Add(Me.txtReportLocation)
        Me.Controls.Add(Me.lblCompanyName)
        Me.Controls.Add(Me.txtCompanyName)
        Me.Controls.Add(Me.lblRptViewVersion)
        Me.Controls.Add(Me.txtRptViewVersion)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInfo"
        Me.ShowInTaskbar = False
        Me.Text = "Command Line Information"
        Me.ResumeLayout(False)

    End Sub

End Class
