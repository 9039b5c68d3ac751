<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogoForm
#Region "Windows フォーム デザイナーで生成されたコード "
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer
    Public WithEvents _optType_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optType_0 As System.Windows.Forms.RadioButton
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents lblTransSizeD As System.Windows.Forms.Label
    Public WithEvents lblTransSizeF As System.Windows.Forms.Label
    Public WithEvents cmdOpen As System.Windows.Forms.Button
    Public WithEvents dlgLogoOpen As System.Windows.Forms.OpenFileDialog
    Public WithEvents fraTransForm As System.Windows.Forms.GroupBox
    Public WithEvents cmdPreview As System.Windows.Forms.Button
    Public WithEvents cmdTrans As System.Windows.Forms.Button
    Public WithEvents cboSelFile As System.Windows.Forms.ComboBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents fraLogoProc As System.Windows.Forms.GroupBox
    Friend WithEvents LdView As AxLEADLib.AxLEAD
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents btnPasswordSettings As System.Windows.Forms.Button
    Friend WithEvents LdWork1 As AxLEADLib.AxLEAD
    Friend WithEvents LdWork2 As AxLEADLib.AxLEAD
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LogoForm))
        Me._optType_1 = New System.Windows.Forms.RadioButton
        Me._optType_0 = New System.Windows.Forms.RadioButton
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.lblTransSizeD = New System.Windows.Forms.Label
        Me.lblTransSizeF = New System.Windows.Forms.Label
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.dlgLogoOpen = New System.Windows.Forms.OpenFileDialog
        Me.fraTransForm = New System.Windows.Forms.GroupBox
        Me.cmdPreview = New System.Windows.Forms.Button
        Me.cmdTrans = New System.Windows.Forms.Button
        Me.cboSelFile = New System.Windows.Forms.ComboBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.fraLogoProc = New System.Windows.Forms.GroupBox
        Me.LdView = New AxLEADLib.AxLEAD
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.btnPasswordSettings = New System.Windows.Forms.Button
        Me.LdWork1 = New AxLEADLib.AxLEAD
        Me.LdWork2 = New AxLEADLib.AxLEAD
        Me.fraTransForm.SuspendLayout()
        Me.fraLogoProc.SuspendLayout()
        CType(Me.LdView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LdWork1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LdWork2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '_optType_1
        '
        Me._optType_1.BackColor = System.Drawing.SystemColors.Control
        Me._optType_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optType_1.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._optType_1, "_optType_1")
        Me._optType_1.Name = "_optType_1"
        Me._optType_1.TabStop = True
        Me._optType_1.UseVisualStyleBackColor = False
        '
        '_optType_0
        '
        Me._optType_0.BackColor = System.Drawing.SystemColors.Control
        Me._optType_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optType_0.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._optType_0, "_optType_0")
        Me._optType_0.Name = "_optType_0"
        Me._optType_0.TabStop = True
        Me._optType_0.UseVisualStyleBackColor = False
        '
        'cmbFormat
        '
        Me.cmbFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFormat.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.cmbFormat, "cmbFormat")
        Me.cmbFormat.Name = "cmbFormat"
        '
        'lblTransSizeD
        '
        Me.lblTransSizeD.BackColor = System.Drawing.SystemColors.Control
        Me.lblTransSizeD.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTransSizeD.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTransSizeD.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.lblTransSizeD, "lblTransSizeD")
        Me.lblTransSizeD.Name = "lblTransSizeD"
        '
        'lblTransSizeF
        '
        Me.lblTransSizeF.BackColor = System.Drawing.SystemColors.Control
        Me.lblTransSizeF.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTransSizeF.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblTransSizeF, "lblTransSizeF")
        Me.lblTransSizeF.Name = "lblTransSizeF"
        '
        'cmdOpen
        '
        resources.ApplyResources(Me.cmdOpen, "cmdOpen")
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen.MaximumSize = New System.Drawing.Size(110, 0)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.UseVisualStyleBackColor = True
        '
        'fraTransForm
        '
        Me.fraTransForm.BackColor = System.Drawing.SystemColors.Control
        Me.fraTransForm.Controls.Add(Me.cmbFormat)
        Me.fraTransForm.Controls.Add(Me.cmdPreview)
        Me.fraTransForm.Controls.Add(Me._optType_1)
        Me.fraTransForm.Controls.Add(Me._optType_0)
        Me.fraTransForm.Controls.Add(Me.lblTransSizeD)
        Me.fraTransForm.Controls.Add(Me.lblTransSizeF)
        Me.fraTransForm.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.fraTransForm, "fraTransForm")
        Me.fraTransForm.Name = "fraTransForm"
        Me.fraTransForm.TabStop = False
        '
        'cmdPreview
        '
        resources.ApplyResources(Me.cmdPreview, "cmdPreview")
        Me.cmdPreview.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPreview.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPreview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPreview.MaximumSize = New System.Drawing.Size(311, 0)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'cmdTrans
        '
        resources.ApplyResources(Me.cmdTrans, "cmdTrans")
        Me.cmdTrans.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTrans.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTrans.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTrans.MaximumSize = New System.Drawing.Size(110, 0)
        Me.cmdTrans.Name = "cmdTrans"
        Me.cmdTrans.UseVisualStyleBackColor = True
        '
        'cboSelFile
        '
        Me.cboSelFile.BackColor = System.Drawing.SystemColors.Window
        Me.cboSelFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSelFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelFile.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.cboSelFile, "cboSelFile")
        Me.cboSelFile.Name = "cboSelFile"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.MaximumSize = New System.Drawing.Size(110, 0)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fraLogoProc
        '
        Me.fraLogoProc.BackColor = System.Drawing.SystemColors.Control
        Me.fraLogoProc.Controls.Add(Me.LdView)
        Me.fraLogoProc.Controls.Add(Me.cmdOpen)
        Me.fraLogoProc.Controls.Add(Me.cboSelFile)
        Me.fraLogoProc.Controls.Add(Me.fraTransForm)
        Me.fraLogoProc.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.fraLogoProc, "fraLogoProc")
        Me.fraLogoProc.Name = "fraLogoProc"
        Me.fraLogoProc.TabStop = False
        '
        'LdView
        '
        resources.ApplyResources(Me.LdView, "LdView")
        Me.LdView.Name = "LdView"
        Me.LdView.OcxState = CType(resources.GetObject("LdView.OcxState"), System.Windows.Forms.AxHost.State)
        Me.LdView.TabStop = False
        '
        'cmdHelp
        '
        resources.ApplyResources(Me.cmdHelp, "cmdHelp")
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.MaximumSize = New System.Drawing.Size(110, 0)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'btnPasswordSettings
        '
        resources.ApplyResources(Me.btnPasswordSettings, "btnPasswordSettings")
        Me.btnPasswordSettings.Name = "btnPasswordSettings"
        Me.btnPasswordSettings.UseVisualStyleBackColor = True
        '
        'LdWork1
        '
        resources.ApplyResources(Me.LdWork1, "LdWork1")
        Me.LdWork1.Name = "LdWork1"
        Me.LdWork1.OcxState = CType(resources.GetObject("LdWork1.OcxState"), System.Windows.Forms.AxHost.State)
        '
        'LdWork2
        '
        resources.ApplyResources(Me.LdWork2, "LdWork2")
        Me.LdWork2.Name = "LdWork2"
        Me.LdWork2.OcxState = CType(resources.GetObject("LdWork2.OcxState"), System.Windows.Forms.AxHost.State)
        '
        'LogoForm
        '
        Me.AcceptButton = Me.cmdTrans
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.cmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.LdWork2)
        Me.Controls.Add(Me.LdWork1)
        Me.Controls.Add(Me.btnPasswordSettings)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdTrans)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraLogoProc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LogoForm"
        Me.fraTransForm.ResumeLayout(False)
        Me.fraTransForm.PerformLayout()
        Me.fraLogoProc.ResumeLayout(False)
        Me.fraLogoProc.PerformLayout()
        CType(Me.LdView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LdWork1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LdWork2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
