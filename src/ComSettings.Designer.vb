<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComSettings
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ComSettings))
        Me.lblCOMA_port = New System.Windows.Forms.Label()
        Me.lblCOMB_port = New System.Windows.Forms.Label()
        Me.lblBaudRate = New System.Windows.Forms.Label()
        Me.lblParity = New System.Windows.Forms.Label()
        Me.lblDataBits = New System.Windows.Forms.Label()
        Me.lblStopBits = New System.Windows.Forms.Label()
        Me.lblNewLine = New System.Windows.Forms.Label()
        Me.lblNewLineTimeout = New System.Windows.Forms.Label()
        Me.lblXonXoffHandshake = New System.Windows.Forms.Label()
        Me.SetComSettings = New System.Windows.Forms.Button()
        Me.CancelComSettings = New System.Windows.Forms.Button()
        Me.COMA_port = New System.Windows.Forms.ComboBox()
        Me.COMB_port = New System.Windows.Forms.ComboBox()
        Me.BaudRate = New System.Windows.Forms.ComboBox()
        Me.DataBits = New System.Windows.Forms.ComboBox()
        Me.Parity = New System.Windows.Forms.ComboBox()
        Me.StopBits = New System.Windows.Forms.ComboBox()
        Me.NewLine = New System.Windows.Forms.ComboBox()
        Me.NewLineTimeout = New System.Windows.Forms.ComboBox()
        Me.XonXoffHandShake = New System.Windows.Forms.ComboBox()
        Me.HandShake = New System.Windows.Forms.ComboBox()
        Me.lblHandShake = New System.Windows.Forms.Label()
        Me.lblNewLineTimeoutUnit = New System.Windows.Forms.Label()
        Me.lblStopBitUnit = New System.Windows.Forms.Label()
        Me.lblDataBitsUnit = New System.Windows.Forms.Label()
        Me.lblParityUnit = New System.Windows.Forms.Label()
        Me.lblBaudRateUnit = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblCOMA_port
        '
        resources.ApplyResources(Me.lblCOMA_port, "lblCOMA_port")
        Me.lblCOMA_port.Name = "lblCOMA_port"
        '
        'lblCOMB_port
        '
        resources.ApplyResources(Me.lblCOMB_port, "lblCOMB_port")
        Me.lblCOMB_port.Name = "lblCOMB_port"
        '
        'lblBaudRate
        '
        resources.ApplyResources(Me.lblBaudRate, "lblBaudRate")
        Me.lblBaudRate.Name = "lblBaudRate"
        '
        'lblParity
        '
        resources.ApplyResources(Me.lblParity, "lblParity")
        Me.lblParity.Name = "lblParity"
        '
        'lblDataBits
        '
        resources.ApplyResources(Me.lblDataBits, "lblDataBits")
        Me.lblDataBits.Name = "lblDataBits"
        '
        'lblStopBits
        '
        resources.ApplyResources(Me.lblStopBits, "lblStopBits")
        Me.lblStopBits.Name = "lblStopBits"
        '
        'lblNewLine
        '
        resources.ApplyResources(Me.lblNewLine, "lblNewLine")
        Me.lblNewLine.Name = "lblNewLine"
        '
        'lblNewLineTimeout
        '
        resources.ApplyResources(Me.lblNewLineTimeout, "lblNewLineTimeout")
        Me.lblNewLineTimeout.Name = "lblNewLineTimeout"
        '
        'lblXonXoffHandshake
        '
        resources.ApplyResources(Me.lblXonXoffHandshake, "lblXonXoffHandshake")
        Me.lblXonXoffHandshake.Name = "lblXonXoffHandshake"
        '
        'SetComSettings
        '
        resources.ApplyResources(Me.SetComSettings, "SetComSettings")
        Me.SetComSettings.Name = "SetComSettings"
        Me.SetComSettings.UseVisualStyleBackColor = True
        '
        'CancelComSettings
        '
        resources.ApplyResources(Me.CancelComSettings, "CancelComSettings")
        Me.CancelComSettings.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelComSettings.Name = "CancelComSettings"
        Me.CancelComSettings.UseVisualStyleBackColor = True
        '
        'COMA_port
        '
        resources.ApplyResources(Me.COMA_port, "COMA_port")
        Me.COMA_port.FormattingEnabled = True
        Me.COMA_port.Name = "COMA_port"
        '
        'COMB_port
        '
        resources.ApplyResources(Me.COMB_port, "COMB_port")
        Me.COMB_port.FormattingEnabled = True
        Me.COMB_port.Name = "COMB_port"
        '
        'BaudRate
        '
        resources.ApplyResources(Me.BaudRate, "BaudRate")
        Me.BaudRate.FormattingEnabled = True
        Me.BaudRate.Name = "BaudRate"
        '
        'DataBits
        '
        resources.ApplyResources(Me.DataBits, "DataBits")
        Me.DataBits.FormattingEnabled = True
        Me.DataBits.Name = "DataBits"
        '
        'Parity
        '
        resources.ApplyResources(Me.Parity, "Parity")
        Me.Parity.FormattingEnabled = True
        Me.Parity.Name = "Parity"
        '
        'StopBits
        '
        resources.ApplyResources(Me.StopBits, "StopBits")
        Me.StopBits.FormattingEnabled = True
        Me.StopBits.Name = "StopBits"
        '
        'NewLine
        '
        resources.ApplyResources(Me.NewLine, "NewLine")
        Me.NewLine.FormattingEnabled = True
        Me.NewLine.Name = "NewLine"
        '
        'NewLineTimeout
        '
        resources.ApplyResources(Me.NewLineTimeout, "NewLineTimeout")
        Me.NewLineTimeout.FormattingEnabled = True
        Me.NewLineTimeout.Name = "NewLineTimeout"
        '
        'XonXoffHandShake
        '
        resources.ApplyResources(Me.XonXoffHandShake, "XonXoffHandShake")
        Me.XonXoffHandShake.FormattingEnabled = True
        Me.XonXoffHandShake.Name = "XonXoffHandShake"
        '
        'HandShake
        '
        resources.ApplyResources(Me.HandShake, "HandShake")
        Me.HandShake.FormattingEnabled = True
        Me.HandShake.Name = "HandShake"
        '
        'lblHandShake
        '
        resources.ApplyResources(Me.lblHandShake, "lblHandShake")
        Me.lblHandShake.Name = "lblHandShake"
        '
        'lblNewLineTimeoutUnit
        '
        resources.ApplyResources(Me.lblNewLineTimeoutUnit, "lblNewLineTimeoutUnit")
        Me.lblNewLineTimeoutUnit.Name = "lblNewLineTimeoutUnit"
        '
        'lblStopBitUnit
        '
        resources.ApplyResources(Me.lblStopBitUnit, "lblStopBitUnit")
        Me.lblStopBitUnit.Name = "lblStopBitUnit"
        '
        'lblDataBitsUnit
        '
        resources.ApplyResources(Me.lblDataBitsUnit, "lblDataBitsUnit")
        Me.lblDataBitsUnit.Name = "lblDataBitsUnit"
        '
        'lblParityUnit
        '
        resources.ApplyResources(Me.lblParityUnit, "lblParityUnit")
        Me.lblParityUnit.Name = "lblParityUnit"
        '
        'lblBaudRateUnit
        '
        resources.ApplyResources(Me.lblBaudRateUnit, "lblBaudRateUnit")
        Me.lblBaudRateUnit.Name = "lblBaudRateUnit"
        '
        'ComSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelComSettings
        Me.Controls.Add(Me.lblNewLineTimeoutUnit)
        Me.Controls.Add(Me.lblStopBitUnit)
        Me.Controls.Add(Me.lblDataBitsUnit)
        Me.Controls.Add(Me.lblParityUnit)
        Me.Controls.Add(Me.lblBaudRateUnit)
        Me.Controls.Add(Me.HandShake)
        Me.Controls.Add(Me.lblHandShake)
        Me.Controls.Add(Me.XonXoffHandShake)
        Me.Controls.Add(Me.NewLineTimeout)
        Me.Controls.Add(Me.NewLine)
        Me.Controls.Add(Me.StopBits)
        Me.Controls.Add(Me.Parity)
        Me.Controls.Add(Me.DataBits)
        Me.Controls.Add(Me.BaudRate)
        Me.Controls.Add(Me.COMB_port)
        Me.Controls.Add(Me.COMA_port)
        Me.Controls.Add(Me.CancelComSettings)
        Me.Controls.Add(Me.SetComSettings)
        Me.Controls.Add(Me.lblXonXoffHandshake)
        Me.Controls.Add(Me.lblNewLineTimeout)
        Me.Controls.Add(Me.lblNewLine)
        Me.Controls.Add(Me.lblStopBits)
        Me.Controls.Add(Me.lblDataBits)
        Me.Controls.Add(Me.lblParity)
        Me.Controls.Add(Me.lblBaudRate)
        Me.Controls.Add(Me.lblCOMB_port)
        Me.Controls.Add(Me.lblCOMA_port)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ComSettings"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblCOMA_port As Label
    Friend WithEvents lblCOMB_port As Label
    Friend WithEvents lblBaudRate As Label
    Friend WithEvents lblParity As Label
    Friend WithEvents lblDataBits As Label
    Friend WithEvents lblStopBits As Label
    Friend WithEvents lblNewLine As Label
    Friend WithEvents lblNewLineTimeout As Label
    Friend WithEvents lblXonXoffHandshake As Label
    Friend WithEvents SetComSettings As Button
    Friend WithEvents CancelComSettings As Button
    Friend WithEvents COMA_port As ComboBox
    Friend WithEvents COMB_port As ComboBox
    Friend WithEvents BaudRate As ComboBox
    Friend WithEvents DataBits As ComboBox
    Friend WithEvents Parity As ComboBox
    Friend WithEvents StopBits As ComboBox
    Friend WithEvents NewLine As ComboBox
    Friend WithEvents NewLineTimeout As ComboBox
    Friend WithEvents XonXoffHandShake As ComboBox
    Friend WithEvents HandShake As ComboBox
    Friend WithEvents lblHandShake As Label
    Friend WithEvents lblNewLineTimeoutUnit As Label
    Friend WithEvents lblStopBitUnit As Label
    Friend WithEvents lblDataBitsUnit As Label
    Friend WithEvents lblParityUnit As Label
    Friend WithEvents lblBaudRateUnit As Label
End Class
