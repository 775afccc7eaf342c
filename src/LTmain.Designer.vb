<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LTmain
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LTmain))
        Me.MsgArea = New System.Windows.Forms.DataGridView()
        Me.Message = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COMStatus = New System.Windows.Forms.StatusStrip()
        Me.COMAStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.COMBStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TextLogStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.BinaryLogCOMAStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.BinaryLogCOMBStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.ファイルFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.テキストログ開始ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.テキストログ終了ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.COMAバイナリログ開始DToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.COMAバイナリログ終了EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.COMBバイナリログ開始ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.COMBバイナリログ終了ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.終了XToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.設定SToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.通信設定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.置換設定RToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.名前を付けて設定を保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.設定を読み込むToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.表示VToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.制御ラインモニタCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.電文モニター領域消去ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendToCOMA = New System.Windows.Forms.Button()
        Me.SendToCOMB = New System.Windows.Forms.Button()
        Me.COMA = New System.IO.Ports.SerialPort(Me.components)
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.COMB = New System.IO.Ports.SerialPort(Me.components)
        Me.MsgToCOMA = New System.Windows.Forms.ComboBox()
        Me.MsgToCOMB = New System.Windows.Forms.ComboBox()
        CType(Me.MsgArea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.COMStatus.SuspendLayout()
        Me.MenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MsgArea
        '
        Me.MsgArea.AllowUserToAddRows = False
        Me.MsgArea.AllowUserToDeleteRows = False
        Me.MsgArea.AllowUserToResizeColumns = False
        Me.MsgArea.AllowUserToResizeRows = False
        resources.ApplyResources(Me.MsgArea, "MsgArea")
        Me.MsgArea.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.MsgArea.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MsgArea.ColumnHeadersVisible = False
        Me.MsgArea.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Message})
        Me.MsgArea.GridColor = System.Drawing.SystemColors.ControlLightLight
        Me.MsgArea.Name = "MsgArea"
        Me.MsgArea.ReadOnly = True
        Me.MsgArea.RowHeadersVisible = False
        Me.MsgArea.RowTemplate.Height = 21
        Me.MsgArea.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'Message
        '
        resources.ApplyResources(Me.Message, "Message")
        Me.Message.Name = "Message"
        Me.Message.ReadOnly = True
        Me.Message.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COMStatus
        '
        Me.COMStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.COMAStatus, Me.COMBStatus, Me.TextLogStatus, Me.BinaryLogCOMAStatus, Me.BinaryLogCOMBStatus})
        resources.ApplyResources(Me.COMStatus, "COMStatus")
        Me.COMStatus.Name = "COMStatus"
        '
        'COMAStatus
        '
        Me.COMAStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.COMAStatus.Name = "COMAStatus"
        resources.ApplyResources(Me.COMAStatus, "COMAStatus")
        '
        'COMBStatus
        '
        Me.COMBStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.COMBStatus.Name = "COMBStatus"
        resources.ApplyResources(Me.COMBStatus, "COMBStatus")
        '
        'TextLogStatus
        '
        Me.TextLogStatus.Name = "TextLogStatus"
        resources.ApplyResources(Me.TextLogStatus, "TextLogStatus")
        '
        'BinaryLogCOMAStatus
        '
        Me.BinaryLogCOMAStatus.Name = "BinaryLogCOMAStatus"
        resources.ApplyResources(Me.BinaryLogCOMAStatus, "BinaryLogCOMAStatus")
        '
        'BinaryLogCOMBStatus
        '
        Me.BinaryLogCOMBStatus.Name = "BinaryLogCOMBStatus"
        resources.ApplyResources(Me.BinaryLogCOMBStatus, "BinaryLogCOMBStatus")
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルFToolStripMenuItem, Me.設定SToolStripMenuItem, Me.表示VToolStripMenuItem})
        resources.ApplyResources(Me.MenuStrip, "MenuStrip")
        Me.MenuStrip.Name = "MenuStrip"
        '
        'ファイルFToolStripMenuItem
        '
        Me.ファイルFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.テキストログ開始ToolStripMenuItem, Me.テキストログ終了ToolStripMenuItem, Me.COMAバイナリログ開始DToolStripMenuItem, Me.COMAバイナリログ終了EToolStripMenuItem, Me.COMBバイナリログ開始ToolStripMenuItem, Me.COMBバイナリログ終了ToolStripMenuItem, Me.終了XToolStripMenuItem})
        Me.ファイルFToolStripMenuItem.Name = "ファイルFToolStripMenuItem"
        resources.ApplyResources(Me.ファイルFToolStripMenuItem, "ファイルFToolStripMenuItem")
        '
        'テキストログ開始ToolStripMenuItem
        '
        Me.テキストログ開始ToolStripMenuItem.Name = "テキストログ開始ToolStripMenuItem"
        resources.ApplyResources(Me.テキストログ開始ToolStripMenuItem, "テキストログ開始ToolStripMenuItem")
        '
        'テキストログ終了ToolStripMenuItem
        '
        resources.ApplyResources(Me.テキストログ終了ToolStripMenuItem, "テキストログ終了ToolStripMenuItem")
        Me.テキストログ終了ToolStripMenuItem.Name = "テキストログ終了ToolStripMenuItem"
        '
        'COMAバイナリログ開始DToolStripMenuItem
        '
        Me.COMAバイナリログ開始DToolStripMenuItem.Name = "COMAバイナリログ開始DToolStripMenuItem"
        resources.ApplyResources(Me.COMAバイナリログ開始DToolStripMenuItem, "COMAバイナリログ開始DToolStripMenuItem")
        '
        'COMAバイナリログ終了EToolStripMenuItem
        '
        resources.ApplyResources(Me.COMAバイナリログ終了EToolStripMenuItem, "COMAバイナリログ終了EToolStripMenuItem")
        Me.COMAバイナリログ終了EToolStripMenuItem.Name = "COMAバイナリログ終了EToolStripMenuItem"
        '
        'COMBバイナリログ開始ToolStripMenuItem
        '
        Me.COMBバイナリログ開始ToolStripMenuItem.Name = "COMBバイナリログ開始ToolStripMenuItem"
        resources.ApplyResources(Me.COMBバイナリログ開始ToolStripMenuItem, "COMBバイナリログ開始ToolStripMenuItem")
        '
        'COMBバイナリログ終了ToolStripMenuItem
        '
        resources.ApplyResources(Me.COMBバイナリログ終了ToolStripMenuItem, "COMBバイナリログ終了ToolStripMenuItem")
        Me.COMBバイナリログ終了ToolStripMenuItem.Name = "COMBバイナリログ終了ToolStripMenuItem"
        '
        '終了XToolStripMenuItem
        '
        Me.終了XToolStripMenuItem.Name = "終了XToolStripMenuItem"
        resources.ApplyResources(Me.終了XToolStripMenuItem, "終了XToolStripMenuItem")
        '
        '設定SToolStripMenuItem
        '
        Me.設定SToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.通信設定ToolStripMenuItem, Me.置換設定RToolStripMenuItem, Me.FontToolStripMenuItem, Me.名前を付けて設定を保存ToolStripMenuItem, Me.設定を読み込むToolStripMenuItem})
        Me.設定SToolStripMenuItem.Name = "設定SToolStripMenuItem"
        resources.ApplyResources(Me.設定SToolStripMenuItem, "設定SToolStripMenuItem")
        '
        '通信設定ToolStripMenuItem
        '
        Me.通信設定ToolStripMenuItem.Name = "通信設定ToolStripMenuItem"
        resources.ApplyResources(Me.通信設定ToolStripMenuItem, "通信設定ToolStripMenuItem")
        '
        '置換設定RToolStripMenuItem
        '
        Me.置換設定RToolStripMenuItem.Name = "置換設定RToolStripMenuItem"
        resources.ApplyResources(Me.置換設定RToolStripMenuItem, "置換設定RToolStripMenuItem")
        '
        'FontToolStripMenuItem
        '
        Me.FontToolStripMenuItem.Name = "FontToolStripMenuItem"
        resources.ApplyResources(Me.FontToolStripMenuItem, "FontToolStripMenuItem")
        '
        '名前を付けて設定を保存ToolStripMenuItem
        '
        Me.名前を付けて設定を保存ToolStripMenuItem.Name = "名前を付けて設定を保存ToolStripMenuItem"
        resources.ApplyResources(Me.名前を付けて設定を保存ToolStripMenuItem, "名前を付けて設定を保存ToolStripMenuItem")
        '
        '設定を読み込むToolStripMenuItem
        '
        Me.設定を読み込むToolStripMenuItem.Name = "設定を読み込むToolStripMenuItem"
        resources.ApplyResources(Me.設定を読み込むToolStripMenuItem, "設定を読み込むToolStripMenuItem")
        '
        '表示VToolStripMenuItem
        '
        Me.表示VToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.制御ラインモニタCToolStripMenuItem, Me.電文モニター領域消去ToolStripMenuItem})
        Me.表示VToolStripMenuItem.Name = "表示VToolStripMenuItem"
        resources.ApplyResources(Me.表示VToolStripMenuItem, "表示VToolStripMenuItem")
        '
        '制御ラインモニタCToolStripMenuItem
        '
        Me.制御ラインモニタCToolStripMenuItem.Name = "制御ラインモニタCToolStripMenuItem"
        resources.ApplyResources(Me.制御ラインモニタCToolStripMenuItem, "制御ラインモニタCToolStripMenuItem")
        '
        '電文モニター領域消去ToolStripMenuItem
        '
        Me.電文モニター領域消去ToolStripMenuItem.Name = "電文モニター領域消去ToolStripMenuItem"
        resources.ApplyResources(Me.電文モニター領域消去ToolStripMenuItem, "電文モニター領域消去ToolStripMenuItem")
        '
        'SendToCOMA
        '
        resources.ApplyResources(Me.SendToCOMA, "SendToCOMA")
        Me.SendToCOMA.Name = "SendToCOMA"
        Me.SendToCOMA.UseVisualStyleBackColor = True
        '
        'SendToCOMB
        '
        resources.ApplyResources(Me.SendToCOMB, "SendToCOMB")
        Me.SendToCOMB.Name = "SendToCOMB"
        Me.SendToCOMB.UseVisualStyleBackColor = True
        '
        'COMA
        '
        Me.COMA.DtrEnable = True
        Me.COMA.RtsEnable = True
        '
        'COMB
        '
        Me.COMB.DtrEnable = True
        '
        'MsgToCOMA
        '
        resources.ApplyResources(Me.MsgToCOMA, "MsgToCOMA")
        Me.MsgToCOMA.FormattingEnabled = True
        Me.MsgToCOMA.Name = "MsgToCOMA"
        '
        'MsgToCOMB
        '
        resources.ApplyResources(Me.MsgToCOMB, "MsgToCOMB")
        Me.MsgToCOMB.FormattingEnabled = True
        Me.MsgToCOMB.Name = "MsgToCOMB"
        '
        'LTmain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MsgToCOMB)
        Me.Controls.Add(Me.MsgToCOMA)
        Me.Controls.Add(Me.SendToCOMB)
        Me.Controls.Add(Me.SendToCOMA)
        Me.Controls.Add(Me.COMStatus)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.MsgArea)
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "LTmain"
        CType(Me.MsgArea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.COMStatus.ResumeLayout(False)
        Me.COMStatus.PerformLayout()
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MsgArea As DataGridView
    Friend WithEvents COMStatus As StatusStrip
    Friend WithEvents MenuStrip As MenuStrip
    Friend WithEvents SendToCOMA As Button
    Friend WithEvents SendToCOMB As Button
    Friend WithEvents Message As DataGridViewTextBoxColumn
    Friend WithEvents COMA As IO.Ports.SerialPort
    Friend WithEvents RefreshTimer As Timer
    Friend WithEvents COMB As IO.Ports.SerialPort
    Friend WithEvents ファイルFToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 設定SToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 通信設定ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents COMAStatus As ToolStripStatusLabel
    Friend WithEvents COMBStatus As ToolStripStatusLabel
    Friend WithEvents 表示VToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 制御ラインモニタCToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents テキストログ開始ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents テキストログ終了ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TextLogStatus As ToolStripStatusLabel
    Friend WithEvents COMAバイナリログ開始DToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents COMAバイナリログ終了EToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents COMBバイナリログ開始ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents COMBバイナリログ終了ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BinaryLogCOMAStatus As ToolStripStatusLabel
    Friend WithEvents BinaryLogCOMBStatus As ToolStripStatusLabel
    Friend WithEvents 名前を付けて設定を保存ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 設定を読み込むToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 電文モニター領域消去ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 終了XToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 置換設定RToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MsgToCOMA As ComboBox
    Friend WithEvents MsgToCOMB As ComboBox
    Friend WithEvents FontToolStripMenuItem As ToolStripMenuItem
End Class
