<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FontSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FontSettings))
        Me.CancelFontSettings = New System.Windows.Forms.Button()
        Me.FontSize = New System.Windows.Forms.ComboBox()
        Me.SetFontSettings = New System.Windows.Forms.Button()
        Me.lblFontSetting = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CancelFontSettings
        '
        Me.CancelFontSettings.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CancelFontSettings, "CancelFontSettings")
        Me.CancelFontSettings.Name = "CancelFontSettings"
        Me.CancelFontSettings.UseVisualStyleBackColor = True
        '
        'FontSize
        '
        Me.FontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.FontSize, "FontSize")
        Me.FontSize.FormattingEnabled = True
        Me.FontSize.Name = "FontSize"
        '
        'SetFontSettings
        '
        resources.ApplyResources(Me.SetFontSettings, "SetFontSettings")
        Me.SetFontSettings.Name = "SetFontSettings"
        Me.SetFontSettings.UseVisualStyleBackColor = True
        '
        'lblFontSetting
        '
        resources.ApplyResources(Me.lblFontSetting, "lblFontSetting")
        Me.lblFontSetting.Name = "lblFontSetting"
        '
        'FontSettings
        '
        Me.AcceptButton = Me.SetFontSettings
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelFontSettings
        Me.Controls.Add(Me.lblFontSetting)
        Me.Controls.Add(Me.SetFontSettings)
        Me.Controls.Add(Me.FontSize)
        Me.Controls.Add(Me.CancelFontSettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FontSettings"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CancelFontSettings As Button
    Friend WithEvents FontSize As ComboBox
    Friend WithEvents SetFontSettings As Button
    Friend WithEvents lblFontSetting As Label
End Class
