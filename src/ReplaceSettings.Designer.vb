<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ReplaceSettings
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReplaceSettings))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ReplaceSet = New System.Windows.Forms.Button()
        Me.ReplaceCancel = New System.Windows.Forms.Button()
        Me.ReplaceSettingsGrid = New System.Windows.Forms.DataGridView()
        Me.RuleNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RuleEnable = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.RuleFrom = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.RulePattern = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RuleBefore = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RuleAfter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RuleTo = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Up = New System.Windows.Forms.Button()
        Me.Down = New System.Windows.Forms.Button()
        Me.Delete = New System.Windows.Forms.Button()
        Me.GroupTest = New System.Windows.Forms.GroupBox()
        Me.lblReplacedTitle = New System.Windows.Forms.Label()
        Me.lblPatternTitle = New System.Windows.Forms.Label()
        Me.lblRecv = New System.Windows.Forms.Label()
        Me.ReplaceTest = New System.Windows.Forms.Button()
        Me.ReplacedResult = New System.Windows.Forms.Label()
        Me.PatternResult = New System.Windows.Forms.Label()
        Me.RecvString = New System.Windows.Forms.TextBox()
        CType(Me.ReplaceSettingsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupTest.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReplaceSet
        '
        resources.ApplyResources(Me.ReplaceSet, "ReplaceSet")
        Me.ReplaceSet.Name = "ReplaceSet"
        Me.ReplaceSet.UseVisualStyleBackColor = True
        '
        'ReplaceCancel
        '
        resources.ApplyResources(Me.ReplaceCancel, "ReplaceCancel")
        Me.ReplaceCancel.Name = "ReplaceCancel"
        Me.ReplaceCancel.UseVisualStyleBackColor = True
        '
        'ReplaceSettingsGrid
        '
        Me.ReplaceSettingsGrid.AllowUserToAddRows = False
        Me.ReplaceSettingsGrid.AllowUserToDeleteRows = False
        Me.ReplaceSettingsGrid.AllowUserToResizeRows = False
        resources.ApplyResources(Me.ReplaceSettingsGrid, "ReplaceSettingsGrid")
        Me.ReplaceSettingsGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ReplaceSettingsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ReplaceSettingsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RuleNum, Me.RuleEnable, Me.RuleFrom, Me.RulePattern, Me.RuleBefore, Me.RuleAfter, Me.RuleTo})
        Me.ReplaceSettingsGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.ReplaceSettingsGrid.Name = "ReplaceSettingsGrid"
        Me.ReplaceSettingsGrid.RowTemplate.Height = 21
        '
        'RuleNum
        '
        Me.RuleNum.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.RuleNum.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.RuleNum, "RuleNum")
        Me.RuleNum.Name = "RuleNum"
        Me.RuleNum.ReadOnly = True
        Me.RuleNum.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'RuleEnable
        '
        Me.RuleEnable.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        resources.ApplyResources(Me.RuleEnable, "RuleEnable")
        Me.RuleEnable.Name = "RuleEnable"
        Me.RuleEnable.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'RuleFrom
        '
        resources.ApplyResources(Me.RuleFrom, "RuleFrom")
        Me.RuleFrom.Items.AddRange(New Object() {"COM A", "COM B"})
        Me.RuleFrom.Name = "RuleFrom"
        '
        'RulePattern
        '
        resources.ApplyResources(Me.RulePattern, "RulePattern")
        Me.RulePattern.Name = "RulePattern"
        '
        'RuleBefore
        '
        resources.ApplyResources(Me.RuleBefore, "RuleBefore")
        Me.RuleBefore.Name = "RuleBefore"
        '
        'RuleAfter
        '
        resources.ApplyResources(Me.RuleAfter, "RuleAfter")
        Me.RuleAfter.Name = "RuleAfter"
        '
        'RuleTo
        '
        resources.ApplyResources(Me.RuleTo, "RuleTo")
        Me.RuleTo.Items.AddRange(New Object() {"COM A", "COM B"})
        Me.RuleTo.Name = "RuleTo"
        '
        'Up
        '
        resources.ApplyResources(Me.Up, "Up")
        Me.Up.Name = "Up"
        Me.Up.UseVisualStyleBackColor = True
        '
        'Down
        '
        resources.ApplyResources(Me.Down, "Down")
        Me.Down.Name = "Down"
        Me.Down.UseVisualStyleBackColor = True
        '
        'Delete
        '
        resources.ApplyResources(Me.Delete, "Delete")
        Me.Delete.Name = "Delete"
        Me.Delete.UseVisualStyleBackColor = True
        '
        'GroupTest
        '
        resources.ApplyResources(Me.GroupTest, "GroupTest")
        Me.GroupTest.Controls.Add(Me.lblReplacedTitle)
        Me.GroupTest.Controls.Add(Me.lblPatternTitle)
        Me.GroupTest.Controls.Add(Me.lblRecv)
        Me.GroupTest.Controls.Add(Me.ReplaceTest)
        Me.GroupTest.Controls.Add(Me.ReplacedResult)
        Me.GroupTest.Controls.Add(Me.PatternResult)
        Me.GroupTest.Controls.Add(Me.RecvString)
        Me.GroupTest.Name = "GroupTest"
        Me.GroupTest.TabStop = False
        '
        'lblReplacedTitle
        '
        resources.ApplyResources(Me.lblReplacedTitle, "lblReplacedTitle")
        Me.lblReplacedTitle.Name = "lblReplacedTitle"
        '
        'lblPatternTitle
        '
        resources.ApplyResources(Me.lblPatternTitle, "lblPatternTitle")
        Me.lblPatternTitle.Name = "lblPatternTitle"
        '
        'lblRecv
        '
        resources.ApplyResources(Me.lblRecv, "lblRecv")
        Me.lblRecv.Name = "lblRecv"
        '
        'ReplaceTest
        '
        resources.ApplyResources(Me.ReplaceTest, "ReplaceTest")
        Me.ReplaceTest.Name = "ReplaceTest"
        Me.ReplaceTest.UseVisualStyleBackColor = True
        '
        'ReplacedResult
        '
        resources.ApplyResources(Me.ReplacedResult, "ReplacedResult")
        Me.ReplacedResult.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ReplacedResult.Name = "ReplacedResult"
        '
        'PatternResult
        '
        resources.ApplyResources(Me.PatternResult, "PatternResult")
        Me.PatternResult.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PatternResult.Name = "PatternResult"
        '
        'RecvString
        '
        resources.ApplyResources(Me.RecvString, "RecvString")
        Me.RecvString.Name = "RecvString"
        '
        'ReplaceSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupTest)
        Me.Controls.Add(Me.Delete)
        Me.Controls.Add(Me.Down)
        Me.Controls.Add(Me.Up)
        Me.Controls.Add(Me.ReplaceSettingsGrid)
        Me.Controls.Add(Me.ReplaceCancel)
        Me.Controls.Add(Me.ReplaceSet)
        Me.MinimizeBox = False
        Me.Name = "ReplaceSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.ReplaceSettingsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupTest.ResumeLayout(False)
        Me.GroupTest.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ReplaceSet As Button
    Friend WithEvents ReplaceCancel As Button
    Friend WithEvents ReplaceSettingsGrid As DataGridView
    Friend WithEvents Up As Button
    Friend WithEvents Down As Button
    Friend WithEvents Delete As Button
    Friend WithEvents GroupTest As GroupBox
    Friend WithEvents ReplaceTest As Button
    Friend WithEvents ReplacedResult As Label
    Friend WithEvents PatternResult As Label
    Friend WithEvents RecvString As TextBox
    Friend WithEvents lblPatternTitle As Label
    Friend WithEvents lblRecv As Label
    Friend WithEvents lblReplacedTitle As Label
    Friend WithEvents RuleNum As DataGridViewTextBoxColumn
    Friend WithEvents RuleEnable As DataGridViewCheckBoxColumn
    Friend WithEvents RuleFrom As DataGridViewComboBoxColumn
    Friend WithEvents RulePattern As DataGridViewTextBoxColumn
    Friend WithEvents RuleBefore As DataGridViewTextBoxColumn
    Friend WithEvents RuleAfter As DataGridViewTextBoxColumn
    Friend WithEvents RuleTo As DataGridViewComboBoxColumn
End Class
