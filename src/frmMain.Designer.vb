<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.lblRestoNumber = New System.Windows.Forms.Label()
        Me.txtRestoNumber = New System.Windows.Forms.TextBox()
        Me.lblRestoName = New System.Windows.Forms.Label()
        Me.txtRestoName = New System.Windows.Forms.TextBox()
        Me.lblPosVersion = New System.Windows.Forms.Label()
        Me.txtPosVersion = New System.Windows.Forms.TextBox()
        Me.lblMyDate = New System.Windows.Forms.Label()
        Me.dtpMyDate = New System.Windows.Forms.DateTimePicker()
        Me.chkRestoClosed = New System.Windows.Forms.CheckBox()
        Me.chkEarlyClose = New System.Windows.Forms.CheckBox()
        Me.chkDateAdvanced = New System.Windows.Forms.CheckBox()
        Me.lblOpen = New System.Windows.Forms.Label()
        Me.txtOpen = New System.Windows.Forms.TextBox()
        Me.lblClose = New System.Windows.Forms.Label()
        Me.txtClose = New System.Windows.Forms.TextBox()
        Me.lblDeposit = New System.Windows.Forms.Label()
        Me.txtDeposit = New System.Windows.Forms.TextBox()
        Me.lblHourlySales = New System.Windows.Forms.Label()
        Me.txtHourlySales = New System.Windows.Forms.TextBox()
        Me.lblProductMix = New System.Windows.Forms.Label()
        Me.txtProductMix = New System.Windows.Forms.TextBox()
        Me.lblLabour = New System.Windows.Forms.Label()
        Me.txtLabour = New System.Windows.Forms.TextBox()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.chkWebService = New System.Windows.Forms.CheckBox()
        Me.lblWebServicePath = New System.Windows.Forms.Label()
        Me.txtWebServicePath = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.btnTask = New System.Windows.Forms.Button()
        Me.btnShortcut = New System.Windows.Forms.Button()
        Me.ssStatus = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ssStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblRestoNumber
        '
        Me.lblRestoNumber.AutoSize = True
        Me.lblRestoNumber.Location = New System.Drawing.Point(12, 15)
        Me.lblRestoNumber.Name = "lblRestoNumber"
        Me.lblRestoNumber.TabIndex = 0
        Me.lblRestoNumber.Text = "Resto number"
        '
        'txtRestoNumber
        '
        Me.txtRestoNumber.Location = New System.Drawing.Point(120, 12)
        Me.txtRestoNumber.Name = "txtRestoNumber"
        Me.txtRestoNumber.Size = New System.Drawing.Size(180, 20)
        Me.txtRestoNumber.TabIndex = 1
        '
        'lblRestoName
        '
        Me.lblRestoName.AutoSize = True
        Me.lblRestoName.Location = New System.Drawing.Point(12, 42)
        Me.lblRestoName.Name = "lblRestoName"
        Me.lblRestoName.TabIndex = 2
        Me.lblRestoName.Text = "Resto name"
        '
        'txtRestoName
        '
        Me.txtRestoName.Location = New System.Drawing.Point(120, 39)
        Me.txtRestoName.Name = "txtRestoName"
        Me.txtRestoName.Size = New System.Drawing.Size(180, 20)
        Me.txtRestoName.TabIndex = 3
        '
        'lblPosVersion
        '
        Me.lblPosVersion.AutoSize = True
        Me.lblPosVersion.Location = New System.Drawing.Point(12, 69)
        Me.lblPosVersion.Name = "lblPosVersion"
        Me.lblPosVersion.TabIndex = 4
        Me.lblPosVersion.Text = "POS version"
        '
        'txtPosVersion
        '
        Me.txtPosVersion.Location = New System.Drawing.Point(120, 66)
        Me.txtPosVersion.Name = "txtPosVersion"
        Me.txtPosVersion.Size = New System.Drawing.Size(180, 20)
        Me.txtPosVersion.TabIndex = 5
        '
        'lblMyDate
        '
        Me.lblMyDate.AutoSize = True
        Me.lblMyDate.Location = New System.Drawing.Point(12, 96)
        Me.lblMyDate.Name = "lblMyDate"
        Me.lblMyDate.TabIndex = 6
        Me.lblMyDate.Text = "Date"
        '
        'dtpMyDate
        '
        Me.dtpMyDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpMyDate.Location = New System.Drawing.Point(120, 93)
        Me.dtpMyDate.Name = "dtpMyDate"
        Me.dtpMyDate.Size = New System.Drawing.Size(180, 20)
        Me.dtpMyDate.TabIndex = 7
        '
        'chkRestoClosed
        '
        Me.chkRestoClosed.AutoSize = True
        Me.chkRestoClosed.Location = New System.Drawing.Point(120, 120)
        Me.chkRestoClosed.Name = "chkRestoClosed"
        Me.chkRestoClosed.TabIndex = 8
        Me.chkRestoClosed.Text = "Restaurant closed"
        Me.chkRestoClosed.UseVisualStyleBackColor = True
        '
        'chkEarlyClose
        '
        Me.chkEarlyClose.AutoSize = True
        Me.chkEarlyClose.Location = New System.Drawing.Point(120, 147)
        Me.chkEarlyClose.Name = "chkEarlyClose"
        Me.chkEarlyClose.TabIndex = 9
        Me.chkEarlyClose.Text = "Early close"
        Me.chkEarlyClose.UseVisualStyleBackColor = True
        '
        'chkDateAdvanced
        '
        Me.chkDateAdvanced.AutoSize = True
        Me.chkDateAdvanced.Location = New System.Drawing.Point(120, 174)
        Me.chkDateAdvanced.Name = "chkDateAdvanced"
        Me.chkDateAdvanced.TabIndex = 10
        Me.chkDateAdvanced.Text = "Date advanced"
        Me.chkDateAdvanced.UseVisualStyleBackColor = True
        '
        'lblOpen
        '
        Me.lblOpen.AutoSize = True
        Me.lblOpen.Location = New System.Drawing.Point(12, 204)
        Me.lblOpen.Name = "lblOpen"
        Me.lblOpen.TabIndex = 11
        Me.lblOpen.Text = "Opening"
        '
        'txtOpen
        '
        Me.txtOpen.Location = New System.Drawing.Point(120, 201)
        Me.txtOpen.Name = "txtOpen"
        Me.txtOpen.Size = New System.Drawing.Size(180, 20)
        Me.txtOpen.TabIndex = 12
        '
        'lblClose
        '
        Me.lblClose.AutoSize = True
        Me.lblClose.Location = New System.Drawing.Point(12, 231)
        Me.lblClose.Name = "lblClose"
        Me.lblClose.TabIndex = 13
        Me.lblClose.Text = "Closing"
        '
        'txtClose
        '
        Me.txtClose.Location = New System.Drawing.Point(120, 228)
        Me.txtClose.Name = "txtClose"
        Me.txtClose.Size = New System.Drawing.Size(180, 20)
        Me.txtClose.TabIndex = 14
        '
        'lblDeposit
        '
        Me.lblDeposit.AutoSize = True
        Me.lblDeposit.Location = New System.Drawing.Point(12, 258)
        Me.lblDeposit.Name = "lblDeposit"
        Me.lblDeposit.TabIndex = 15
        Me.lblDeposit.Text = "Deposit"
        '
        'txtDeposit
        '
        Me.txtDeposit.Location = New System.Drawing.Point(120, 255)
        Me.txtDeposit.Name = "txtDeposit"
        Me.txtDeposit.Size = New System.Drawing.Size(180, 20)
        Me.txtDeposit.TabIndex = 16
        '
        'lblHourlySales
        '
        Me.lblHourlySales.AutoSize = True
        Me.lblHourlySales.Location = New System.Drawing.Point(12, 285)
        Me.lblHourlySales.Name = "lblHourlySales"
        Me.lblHourlySales.TabIndex = 17
        Me.lblHourlySales.Text = "Hourly sales"
        '
        'txtHourlySales
        '
        Me.txtHourlySales.Location = New System.Drawing.Point(120, 282)
        Me.txtHourlySales.Name = "txtHourlySales"
        Me.txtHourlySales.Size = New System.Drawing.Size(180, 20)
        Me.txtHourlySales.TabIndex = 18
        '
        'lblProductMix
        '
        Me.lblProductMix.AutoSize = True
        Me.lblProductMix.Location = New System.Drawing.Point(12, 312)
        Me.lblProductMix.Name = "lblProductMix"
        Me.lblProductMix.TabIndex = 19
        Me.lblProductMix.Text = "Product mix"
        '
        'txtProductMix
        '
        Me.txtProductMix.Location = New System.Drawing.Point(120, 309)
        Me.txtProductMix.Name = "txtProductMix"
        Me.txtProductMix.Size = New System.Drawing.Size(180, 20)
        Me.txtProductMix.TabIndex = 20
        '
        'lblLabour
        '
        Me.lblLabour.AutoSize = True
        Me.lblLabour.Location = New System.Drawing.Point(12, 339)
        Me.lblLabour.Name = "lblLabour"
        Me.lblLabour.TabIndex = 21
        Me.lblLabour.Text = "Labour"
        '
        'txtLabour
        '
        Me.txtLabour.Location = New System.Drawing.Point(120, 336)
        Me.txtLabour.Name = "txtLabour"
        Me.txtLabour.Size = New System.Drawing.Size(180, 20)
        Me.txtLabour.TabIndex = 22
        '
        'btnSend
        '
        Me.btnSend.Location = New System.Drawing.Point(120, 363)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(180, 23)
        Me.btnSend.TabIndex = 23
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'chkWebService
        '
        Me.chkWebService.AutoSize = True
        Me.chkWebService.Location = New System.Drawing.Point(450, 12)
        Me.chkWebService.Name = "chkWebService"
        Me.chkWebService.TabIndex = 24
        Me.chkWebService.Text = "Use the web service"
        Me.chkWebService.UseVisualStyleBackColor = True
        '
        'lblWebServicePath
        '
        Me.lblWebServicePath.AutoSize = True
        Me.lblWebServicePath.Location = New System.Drawing.Point(340, 42)
        Me.lblWebServicePath.Name = "lblWebServicePath"
        Me.lblWebServicePath.TabIndex = 25
        Me.lblWebServicePath.Text = "Web service path"
        '
        'txtWebServicePath
        '
        Me.txtWebServicePath.Location = New System.Drawing.Point(450, 39)
        Me.txtWebServicePath.Name = "txtWebServicePath"
        Me.txtWebServicePath.Size = New System.Drawing.Size(180, 20)
        Me.txtWebServicePath.TabIndex = 26
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(450, 66)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(180, 23)
        Me.btnSave.TabIndex = 27
        Me.btnSave.Text = "Save settings"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.Location = New System.Drawing.Point(340, 123)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.TabIndex = 28
        Me.lblUser.Text = "Task user"
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(450, 120)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(180, 20)
        Me.txtUser.TabIndex = 29
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(340, 150)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.TabIndex = 30
        Me.lblPassword.Text = "Task password"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(450, 147)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(180, 20)
        Me.txtPassword.TabIndex = 31
        '
        'btnTask
        '
        Me.btnTask.Location = New System.Drawing.Point(450, 174)
        Me.btnTask.Name = "btnTask"
        Me.btnTask.Size = New System.Drawing.Size(180, 23)
        Me.btnTask.TabIndex = 32
        Me.btnTask.Text = "Create scheduled task"
        Me.btnTask.UseVisualStyleBackColor = True
        '
        'btnShortcut
        '
        Me.btnShortcut.Location = New System.Drawing.Point(450, 228)
        Me.btnShortcut.Name = "btnShortcut"
        Me.btnShortcut.Size = New System.Drawing.Size(180, 23)
        Me.btnShortcut.TabIndex = 33
        Me.btnShortcut.Text = "Create desktop shortcut"
        Me.btnShortcut.UseVisualStyleBackColor = True
        '
        'ssStatus
        '
        Me.ssStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.ssStatus.Location = New System.Drawing.Point(0, 398)
        Me.ssStatus.Name = "ssStatus"
        Me.ssStatus.Size = New System.Drawing.Size(660, 22)
        Me.ssStatus.TabIndex = 34
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(39, 17)
        Me.lblStatus.Text = "Ready"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(660, 420)
        Me.Controls.Add(Me.lblRestoNumber)
        Me.Controls.Add(Me.txtRestoNumber)
        Me.Controls.Add(Me.lblRestoName)
        Me.Controls.Add(Me.txtRestoName)
        Me.Controls.Add(Me.lblPosVersion)
        Me.Controls.Add(Me.txtPosVersion)
        Me.Controls.Add(Me.lblMyDate)
        Me.Controls.Add(Me.dtpMyDate)
        Me.Controls.Add(Me.chkRestoClosed)
        Me.Controls.Add(Me.chkEarlyClose)
        Me.Controls.Add(Me.chkDateAdvanced)
        Me.Controls.Add(Me.lblOpen)
        Me.Controls.Add(Me.txtOpen)
        Me.Controls.Add(Me.lblClose)
        Me.Controls.Add(Me.txtClose)
        Me.Controls.Add(Me.lblDeposit)
        Me.Controls.Add(Me.txtDeposit)
        Me.Controls.Add(Me.lblHourlySales)
        Me.Controls.Add(Me.txtHourlySales)
        Me.Controls.Add(Me.lblProductMix)
        Me.Controls.Add(Me.txtProductMix)
        Me.Controls.Add(Me.lblLabour)
        Me.Controls.Add(Me.txtLabour)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.chkWebService)
        Me.Controls.Add(Me.lblWebServicePath)
        Me.Controls.Add(Me.txtWebServicePath)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.btnTask)
        Me.Controls.Add(Me.btnShortcut)
        Me.Controls.Add(Me.ssStatus)
        Me.Name = "frmMain"
        Me.Text = "Daily Sales Report"
        Me.ssStatus.ResumeLayout(False)
        Me.ssStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblRestoNumber As System.Windows.Forms.Label
    Friend WithEvents txtRestoNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblRestoName As System.Windows.Forms.Label
    Friend WithEvents txtRestoName As System.Windows.Forms.TextBox
    Friend WithEvents lblPosVersion As System.Windows.Forms.Label
    Friend WithEvents txtPosVersion As System.Windows.Forms.TextBox
    Friend WithEvents lblMyDate As System.Windows.Forms.Label
    Friend WithEvents dtpMyDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkRestoClosed As System.Windows.Forms.CheckBox
    Friend WithEvents chkEarlyClose As System.Windows.Forms.CheckBox
    Friend WithEvents chkDateAdvanced As System.Windows.Forms.CheckBox
    Friend WithEvents lblOpen As System.Windows.Forms.Label
    Friend WithEvents txtOpen As System.Windows.Forms.TextBox
    Friend WithEvents lblClose As System.Windows.Forms.Label
    Friend WithEvents txtClose As System.Windows.Forms.TextBox
    Friend WithEvents lblDeposit As System.Windows.Forms.Label
    Friend WithEvents txtDeposit As System.Windows.Forms.TextBox
    Friend WithEvents lblHourlySales As System.Windows.Forms.Label
    Friend WithEvents txtHourlySales As System.Windows.Forms.TextBox
    Friend WithEvents lblProductMix As System.Windows.Forms.Label
    Friend WithEvents txtProductMix As System.Windows.Forms.TextBox
    Friend WithEvents lblLabour As System.Windows.Forms.Label
    Friend WithEvents txtLabour As System.Windows.Forms.TextBox
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents chkWebService As System.Windows.Forms.CheckBox
    Friend WithEvents lblWebServicePath As System.Windows.Forms.Label
    Friend WithEvents txtWebServicePath As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnTask As System.Windows.Forms.Button
    Friend WithEvents btnShortcut As System.Windows.Forms.Button
    Friend WithEvents ssStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel

End Class
