<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ControlLine
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ControlLine))
        Me.COMA_DCD_label = New System.Windows.Forms.Label()
        Me.COMB_DCD = New System.Windows.Forms.Label()
        Me.COMA_DCD = New System.Windows.Forms.Label()
        Me.COMB_DCD_label = New System.Windows.Forms.Label()
        Me.COMB_DTR_label = New System.Windows.Forms.Label()
        Me.COMA_DSR = New System.Windows.Forms.Label()
        Me.COMA_DSR_label = New System.Windows.Forms.Label()
        Me.COMB_DSR_label = New System.Windows.Forms.Label()
        Me.COMB_DSR = New System.Windows.Forms.Label()
        Me.COMA_DTR_label = New System.Windows.Forms.Label()
        Me.COMB_RTS_label = New System.Windows.Forms.Label()
        Me.COMA_CTS = New System.Windows.Forms.Label()
        Me.COMA_CTS_label = New System.Windows.Forms.Label()
        Me.COMB_CTS_label = New System.Windows.Forms.Label()
        Me.COMB_CTS = New System.Windows.Forms.Label()
        Me.COMA_RTS_label = New System.Windows.Forms.Label()
        Me.COMB = New System.Windows.Forms.Label()
        Me.COMA = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'COMA_DCD_label
        '
        resources.ApplyResources(Me.COMA_DCD_label, "COMA_DCD_label")
        Me.COMA_DCD_label.Name = "COMA_DCD_label"
        '
        'COMB_DCD
        '
        Me.COMB_DCD.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.COMB_DCD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.COMB_DCD, "COMB_DCD")
        Me.COMB_DCD.Name = "COMB_DCD"
        '
        'COMA_DCD
        '
        Me.COMA_DCD.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.COMA_DCD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.COMA_DCD, "COMA_DCD")
        Me.COMA_DCD.Name = "COMA_DCD"
        '
        'COMB_DCD_label
        '
        resources.ApplyResources(Me.COMB_DCD_label, "COMB_DCD_label")
        Me.COMB_DCD_label.Name = "COMB_DCD_label"
        '
        'COMB_DTR_label
        '
        resources.ApplyResources(Me.COMB_DTR_label, "COMB_DTR_label")
        Me.COMB_DTR_label.Name = "COMB_DTR_label"
        '
        'COMA_DSR
        '
        Me.COMA_DSR.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.COMA_DSR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.COMA_DSR, "COMA_DSR")
        Me.COMA_DSR.Name = "COMA_DSR"
        '
        'COMA_DSR_label
        '
        resources.ApplyResources(Me.COMA_DSR_label, "COMA_DSR_label")
        Me.COMA_DSR_label.Name = "COMA_DSR_label"
        '
        'COMB_DSR_label
        '
        resources.ApplyResources(Me.COMB_DSR_label, "COMB_DSR_label")
        Me.COMB_DSR_label.Name = "COMB_DSR_label"
        '
        'COMB_DSR
        '
        Me.COMB_DSR.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.COMB_DSR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.COMB_DSR, "COMB_DSR")
        Me.COMB_DSR.Name = "COMB_DSR"
        '
        'COMA_DTR_label
        '
        resources.ApplyResources(Me.COMA_DTR_label, "COMA_DTR_label")
        Me.COMA_DTR_label.Name = "COMA_DTR_label"
        '
        'COMB_RTS_label
        '
        resources.ApplyResources(Me.COMB_RTS_label, "COMB_RTS_label")
        Me.COMB_RTS_label.Name = "COMB_RTS_label"
        '
        'COMA_CTS
        '
        Me.COMA_CTS.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.COMA_CTS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.COMA_CTS, "COMA_CTS")
        Me.COMA_CTS.Name = "COMA_CTS"
        '
        'COMA_CTS_label
        '
        resources.ApplyResources(Me.COMA_CTS_label, "COMA_CTS_label")
        Me.COMA_CTS_label.Name = "COMA_CTS_label"
        '
        'COMB_CTS_label
        '
        resources.ApplyResources(Me.COMB_CTS_label, "COMB_CTS_label")
        Me.COMB_CTS_label.Name = "COMB_CTS_label"
        '
        'COMB_CTS
        '
        Me.COMB_CTS.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.COMB_CTS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.COMB_CTS, "COMB_CTS")
        Me.COMB_CTS.Name = "COMB_CTS"
        '
        'COMA_RTS_label
        '
        resources.ApplyResources(Me.COMA_RTS_label, "COMA_RTS_label")
        Me.COMA_RTS_label.Name = "COMA_RTS_label"
        '
        'COMB
        '
        resources.ApplyResources(Me.COMB, "COMB")
        Me.COMB.Name = "COMB"
        '
        'COMA
        '
        resources.ApplyResources(Me.COMA, "COMA")
        Me.COMA.Name = "COMA"
        '
        'ControlLine
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.COMB)
        Me.Controls.Add(Me.COMA)
        Me.Controls.Add(Me.COMB_RTS_label)
        Me.Controls.Add(Me.COMA_CTS)
        Me.Controls.Add(Me.COMA_CTS_label)
        Me.Controls.Add(Me.COMB_CTS_label)
        Me.Controls.Add(Me.COMB_CTS)
        Me.Controls.Add(Me.COMA_RTS_label)
        Me.Controls.Add(Me.COMB_DSR_label)
        Me.Controls.Add(Me.COMB_DSR)
        Me.Controls.Add(Me.COMA_DTR_label)
        Me.Controls.Add(Me.COMB_DTR_label)
        Me.Controls.Add(Me.COMA_DSR)
        Me.Controls.Add(Me.COMA_DSR_label)
        Me.Controls.Add(Me.COMB_DCD_label)
        Me.Controls.Add(Me.COMA_DCD)
        Me.Controls.Add(Me.COMB_DCD)
        Me.Controls.Add(Me.COMA_DCD_label)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "ControlLine"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents COMA_DCD_label As Label
    Friend WithEvents COMB_DCD As Label
    Friend WithEvents COMA_DCD As Label
    Friend WithEvents COMB_DCD_label As Label
    Friend WithEvents COMB_DTR_label As Label
    Friend WithEvents COMA_DSR As Label
    Friend WithEvents COMA_DSR_label As Label
    Friend WithEvents COMB_DSR_label As Label
    Friend WithEvents COMB_DSR As Label
    Friend WithEvents COMA_DTR_label As Label
    Friend WithEvents COMB_RTS_label As Label
    Friend WithEvents COMA_CTS As Label
    Friend WithEvents COMA_CTS_label As Label
    Friend WithEvents COMB_CTS_label As Label
    Friend WithEvents COMB_CTS As Label
    Friend WithEvents COMA_RTS_label As Label
    Friend WithEvents COMB As Label
    Friend WithEvents COMA As Label
End Class
