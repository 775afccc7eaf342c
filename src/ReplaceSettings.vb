Public Class ReplaceSettings
    Public NewUserSettings As UserSettings
    Public CurrentSystemSettings As SystemSettings

    Public Sub New()
        InitializeComponent()
        ' Set is wired here instead of with Handles. It is the only path that copies the grid back
        ' into NewUserSettings.
        AddHandler ReplaceSet.Click, AddressOf ReplaceSet_Click
    End Sub

    ''' <summary>
    ''' Load reads both fields, so the form needs to be opened through this overload and not through
    ''' the inherited ShowDialog.
    ''' </summary>
    Public Overloads Function ShowDialog(ByRef ParamSettings As UserSettings, ByRef ParamSystemSettings As SystemSettings) As DialogResult
        NewUserSettings = ParamSettings
        CurrentSystemSettings = ParamSystemSettings
        Return MyBase.ShowDialog()
    End Function

    Private Sub ReplaceSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim I As Integer

        ReplaceSettingsGrid.Rows.Clear()

        ' One font built from the system settings is shared by the grid and every label and
        ' button, so they all look the same.
        ReplaceSettingsGrid.Font = New Drawing.Font(CurrentSystemSettings.FontName, CurrentSystemSettings.FontSize)
        GroupTest.Font = ReplaceSettingsGrid.Font
        lblRecv.Font = ReplaceSettingsGrid.Font
        lblPatternTitle.Font = ReplaceSettingsGrid.Font
        lblReplacedTitle.Font = ReplaceSettingsGrid.Font
        RecvString.Font = ReplaceSettingsGrid.Font
        PatternResult.Font = ReplaceSettingsGrid.Font
        ReplacedResult.Font = ReplaceSettingsGrid.Font
        ReplaceTest.Font = ReplaceSettingsGrid.Font
        Up.Font = ReplaceSettingsGrid.Font
        Down.Font = ReplaceSettingsGrid.Font
        Delete.Font = ReplaceSettingsGrid.Font
        ReplaceSet.Font = ReplaceSettingsGrid.Font
        ReplaceCancel.Font = ReplaceSettingsGrid.Font

        ' Switching to None and then back to AllCells makes the grid size its columns to their
        ' contents again, now in the new font.
        ReplaceSettingsGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        ReplaceSettingsGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        For I = 0 To 9
            ReplaceSettingsGrid.Rows.Add()
            ReplaceSettingsGrid.Rows(I).Cells(0).Value = I + 1
            ReplaceSettingsGrid.Rows(I).Cells(1).Value = NewUserSettings(I + 1)
            ' Only a From of 1 shows "COM B", and any other value shows "COM A". Set maps these
            ' back to 1 and 0.
            If NewUserSettings.ReplaceFrom(I + 1) = 1 Then
                ReplaceSettingsGrid.Rows(I).Cells(2).Value = "COM B"
            Else
                ReplaceSettingsGrid.Rows(I).Cells(2).Value = "COM A"
            End If
            ReplaceSettingsGrid.Rows(I).Cells(3).Value = NewUserSettings.ReplacePattern(I + 1)
            ReplaceSettingsGrid.Rows(I).Cells(4).Value = NewUserSettings.ReplaceBefore(I + 1)
            ReplaceSettingsGrid.Rows(I).Cells(5).Value = NewUserSettings.ReplaceAfter(I + 1)
            ' This mapping is the reverse of From: only a To of 0 shows "COM A", and any other
            ' value shows "COM B".
            If NewUserSettings.ReplaceTo(I + 1) = 0 Then
                ReplaceSettingsGrid.Rows(I).Cells(6).Value = "COM A"
            Else
                ReplaceSettingsGrid.Rows(I).Cells(6).Value = "COM B"
            End If
        Next

    End Sub

    ''' <summary>
    ''' Swaps columns 1 to 6 of the current row with the row above. Column 0 is left alone, so the
    ''' rule numbers stay in order while the contents move.
    ''' </summary>
    Private Sub Up_Click(sender As Object, e As EventArgs) Handles Up.Click
        Dim IndexRow As Integer
        Dim WorkBox As Boolean
        Dim WorkStr As String

        If ReplaceSettingsGrid.CurrentCell.RowIndex = 0 Then
            Exit Sub
        End If

        IndexRow = ReplaceSettingsGrid.CurrentCell.RowIndex

        ' An empty checkbox cell converts to False here, so after the swap it holds an explicit
        ' False.
        WorkBox = ReplaceSettingsGrid.Rows(IndexRow - 1).Cells(1).Value
        ReplaceSettingsGrid.Rows(IndexRow - 1).Cells(1).Value = ReplaceSettingsGrid.Rows(IndexRow).Cells(1).Value
        ReplaceSettingsGrid.Rows(IndexRow).Cells(1).Value = WorkBox
        WorkStr = ReplaceSettingsGrid.Rows(IndexRow - 1).Cells(2).Value
        ReplaceSettingsGrid.Rows(IndexRow - 1).Cells(2).Value = ReplaceSettingsGrid.Rows(IndexRow).Cells(2).Value
        ReplaceSettingsGrid.Rows(IndexRow).Cells(2).Value = WorkStr
        WorkStr = ReplaceSettingsGrid.Rows(IndexRow - 1).Cells(3).Value
        ReplaceSettingsGrid.Rows(IndexRow - 1).Cells(3).Value = ReplaceSettingsGrid.Rows(IndexRow).Cells(3).Value
        ReplaceSettingsGrid.Rows(IndexRow).Cells(3).Value = WorkStr
        WorkStr = ReplaceSettingsGrid.Rows(IndexRow - 1).Cells(4).Value
        ReplaceSettingsGrid.Rows(IndexRow - 1).Cells(4).Value = ReplaceSettingsGrid.Rows(IndexRow).Cells(4).Value
        ReplaceSettingsGrid.Rows(IndexRow).Cells(4).Value = WorkStr
        WorkStr = ReplaceSettingsGrid.Rows(IndexRow - 1).Cells(5).Value
        ReplaceSettingsGrid.Rows(IndexRow - 1).Cells(5).Value = ReplaceSettingsGrid.Rows(IndexRow).Cells(5).Value
        ReplaceSettingsGrid.Rows(IndexRow).Cells(5).Value = WorkStr
        WorkStr = ReplaceSettingsGrid.Rows(IndexRow - 1).Cells(6).Value
        ReplaceSettingsGrid.Rows(IndexRow - 1).Cells(6).Value = ReplaceSettingsGrid.Rows(IndexRow).Cells(6).Value
        ReplaceSettingsGrid.Rows(IndexRow).Cells(6).Value = WorkStr

        ' The selection moves with the row, so pressing Up again keeps moving the same rule.
        ReplaceSettingsGrid.CurrentCell = ReplaceSettingsGrid.Item(ReplaceSettingsGrid.CurrentCell.ColumnIndex, ReplaceSettingsGrid.CurrentCell.RowIndex - 1)

    End Sub

    Private Sub Down_Click(sender As Object, e As EventArgs) Handles Down.Click
        Dim IndexRow As Integer
        Dim WorkBox As Boolean
        Dim WorkStr As String

        ' Row 9 is the last of the ten fixed rows, so there is nothing below it to swap with.
        If ReplaceSettingsGrid.CurrentCell.RowIndex = 9 Then
            Exit Sub
        End If

        IndexRow = ReplaceSettingsGrid.CurrentCell.RowIndex

        WorkBox = ReplaceSettingsGrid.Rows(IndexRow + 1).Cells(1).Value
        ReplaceSettingsGrid.Rows(IndexRow + 1).Cells(1).Value = ReplaceSettingsGrid.Rows(IndexRow).Cells(1).Value
        ReplaceSettingsGrid.Rows(IndexRow).Cells(1).Value = WorkBox
        WorkStr = ReplaceSettingsGrid.Rows(IndexRow + 1).Cells(2).Value
        ReplaceSettingsGrid.Rows(IndexRow + 1).Cells(2).Value = ReplaceSettingsGrid.Rows(IndexRow).Cells(2).Value
        ReplaceSettingsGrid.Rows(IndexRow).Cells(2).Value = WorkStr
        WorkStr = ReplaceSettingsGrid.Rows(IndexRow + 1).Cells(3).Value
        ReplaceSettingsGrid.Rows(IndexRow + 1).Cells(3).Value = ReplaceSettingsGrid.Rows(IndexRow).Cells(3).Value
        ReplaceSettingsGrid.Rows(IndexRow).Cells(3).Value = WorkStr
        WorkStr = ReplaceSettingsGrid.Rows(IndexRow + 1).Cells(4).Value
        ReplaceSettingsGrid.Rows(IndexRow + 1).Cells(4).Value = ReplaceSettingsGrid.Rows(IndexRow).Cells(4).Value
        ReplaceSettingsGrid.Rows(IndexRow).Cells(4).Value = WorkStr
        WorkStr = ReplaceSettingsGrid.Rows(IndexRow + 1).Cells(5).Value
        ReplaceSettingsGrid.Rows(IndexRow + 1).Cells(5).Value = ReplaceSettingsGrid.Rows(IndexRow).Cells(5).Value
        ReplaceSettingsGrid.Rows(IndexRow).Cells(5).Value = WorkStr
        WorkStr = ReplaceSettingsGrid.Rows(IndexRow + 1).Cells(6).Value
        ReplaceSettingsGrid.Rows(IndexRow + 1).Cells(6).Value = ReplaceSettingsGrid.Rows(IndexRow).Cells(6).Value
        ReplaceSettingsGrid.Rows(IndexRow).Cells(6).Value = WorkStr

        ' The selection follows the moved row down, in the same way as in Up.
        ReplaceSettingsGrid.CurrentCell = ReplaceSettingsGrid.Item(ReplaceSettingsGrid.CurrentCell.ColumnIndex, ReplaceSettingsGrid.CurrentCell.RowIndex + 1)

    End Sub

    ''' <summary>
    ''' Removes the current rule by moving every later row up one place and resetting row 9. For
    ''' example, deleting at index 2 copies rows 3 to 9 into rows 2 to 8. The grid always keeps ten
    ''' rows.
    ''' </summary>
    Private Sub Delete_Click(sender As Object, e As EventArgs) Handles Delete.Click
        Dim I As Integer

        ' When the current row is the last one, there is nothing to shift and only the reset below
        ' runs.
        If ReplaceSettingsGrid.CurrentCell.RowIndex <> 9 Then
            For I = ReplaceSettingsGrid.CurrentCell.RowIndex + 1 To 9
                ReplaceSettingsGrid.Rows(I - 1).Cells(1).Value = ReplaceSettingsGrid.Rows(I).Cells(1).Value
                ReplaceSettingsGrid.Rows(I - 1).Cells(2).Value = ReplaceSettingsGrid.Rows(I).Cells(2).Value
                ReplaceSettingsGrid.Rows(I - 1).Cells(3).Value = ReplaceSettingsGrid.Rows(I).Cells(3).Value
                ReplaceSettingsGrid.Rows(I - 1).Cells(4).Value = ReplaceSettingsGrid.Rows(I).Cells(4).Value
                ReplaceSettingsGrid.Rows(I - 1).Cells(5).Value = ReplaceSettingsGrid.Rows(I).Cells(5).Value
                ReplaceSettingsGrid.Rows(I - 1).Cells(6).Value = ReplaceSettingsGrid.Rows(I).Cells(6).Value
            Next
        End If

        ' These are the values Load would show for a disabled rule with From 0, an empty pattern,
        ' empty text and To 1.
        ReplaceSettingsGrid.Rows(9).Cells(1).Value = False
        ReplaceSettingsGrid.Rows(9).Cells(2).Value = "COM A"
        ReplaceSettingsGrid.Rows(9).Cells(3).Value = ""
        ReplaceSettingsGrid.Rows(9).Cells(4).Value = ""
        ReplaceSettingsGrid.Rows(9).Cells(5).Value = ""
        ReplaceSettingsGrid.Rows(9).Cells(6).Value = "COM B"

    End Sub

    ''' <summary>
    ''' The reverse of Load: row I becomes rule I + 1. Then the check lists are rebuilt from the enabled
    ''' rules in grid order, each in the list of its From port, with 0 after the last.
    ''' </summary>
    Private Sub ReplaceSet_Click(sender As Object, e As EventArgs)
        Dim I As Integer
        Dim COMACount As Integer = 0
        Dim COMBCount As Integer = 0

        For I = 0 To 9
            ' An empty cell gives False or "". Only "COM B" gives a From of 1, and only "COM A" a
            ' To of 0.
            NewUserSettings(I + 1) = If(ReplaceSettingsGrid.Rows(I).Cells(1).Value, False)
            NewUserSettings.ReplaceFrom(I + 1) = If(ReplaceSettingsGrid.Rows(I).Cells(2).Value = "COM B", 1, 0)
            NewUserSettings.ReplacePattern(I + 1) = If(ReplaceSettingsGrid.Rows(I).Cells(3).Value, "")
            NewUserSettings.ReplaceBefore(I + 1) = If(ReplaceSettingsGrid.Rows(I).Cells(4).Value, "")
            NewUserSettings.ReplaceAfter(I + 1) = If(ReplaceSettingsGrid.Rows(I).Cells(5).Value, "")
            NewUserSettings.ReplaceTo(I + 1) = If(ReplaceSettingsGrid.Rows(I).Cells(6).Value = "COM A", 0, 1)

            ' Example: if rules 2 and 5 are enabled from COM A and rule 3 from COM B, the A list
            ' becomes 2, 5, 0... and the B list becomes 3, 0.... Disabled rules appear in neither
            ' list.
            If NewUserSettings(I + 1) Then
                If NewUserSettings.ReplaceFrom(I + 1) = 1 Then
                    NewUserSettings.ReplaceCOMBChkList(COMBCount) = I + 1
                    COMBCount += 1
                Else
                    NewUserSettings.ReplaceCOMAChkList(COMACount) = I + 1
                    COMACount += 1
                End If
            End If
        Next

        ' Both loops run up to index 10. With at most ten rules a count never goes past 10, so
        ' slot 10 is always 0 and every list ends with a 0.
        For I = COMACount To 10
            NewUserSettings.ReplaceCOMAChkList(I) = 0
        Next
        For I = COMBCount To 10
            NewUserSettings.ReplaceCOMBChkList(I) = 0
        Next

        Me.Close()

    End Sub

    ''' <summary>
    ''' NewUserSettings is left unchanged, because only Set writes to it.
    ''' </summary>
    Private Sub ReplaceCancel_Click(sender As Object, e As EventArgs) Handles ReplaceCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Tests the current row on the sample text. The Pattern column (3) only decides Match or
    ''' Unmatch, and the replacement itself uses column 4 as the regex and column 5 as the
    ''' replacement. Example: with sample "AB12", pattern "\d", Before "1" and After "X", the result
    ''' is Match and "ABX2".
    ''' </summary>
    Private Sub ReplaceTest_Click(sender As Object, e As EventArgs) Handles ReplaceTest.Click
        Dim IndexRow As Integer
        Dim WorkStr As String
        Dim FromStr As String
        Dim BeforeStr As String
        Dim AfterStr As String
        Dim ReplaceStr As String

        IndexRow = ReplaceSettingsGrid.CurrentCell.RowIndex

        WorkStr = RecvString.Text
        ' The sample text goes through LTmain.ReplaceBinCode before any regex runs on it.
        LTmain.ReplaceBinCode(WorkStr)

        FromStr = ReplaceSettingsGrid.Rows(IndexRow).Cells(3).Value
        ' An empty cell holds Nothing. VB treats Nothing as equal to vbNullString here, so each
        ' field becomes "" before use.
        If FromStr = vbNullString Then
            FromStr = ""
        End If
        BeforeStr = ReplaceSettingsGrid.Rows(IndexRow).Cells(4).Value
        If BeforeStr = vbNullString Then
            BeforeStr = ""
        End If
        AfterStr = ReplaceSettingsGrid.Rows(IndexRow).Cells(5).Value
        If AfterStr = vbNullString Then
            AfterStr = ""
        End If
        ' Both results are cleared before the Try, so after an error they stay blank.
        PatternResult.Text = ""
        ReplacedResult.Text = ""
        Try
            ' An empty pattern matches any text. An empty Before regex matches at every position,
            ' so After is inserted between every pair of characters.
            If System.Text.RegularExpressions.Regex.IsMatch(WorkStr, FromStr) Then
                PatternResult.Text = My.Resources.StringResource.Match
                ReplaceStr = System.Text.RegularExpressions.Regex.Replace(WorkStr, BeforeStr, AfterStr)
                ' The replaced text goes through DspBuffer.DspBuffReplaceHexCode before it is
                ' displayed.
                Call DspBuffer.DspBuffReplaceHexCode(ReplaceStr)
                ReplacedResult.Text = ReplaceStr
            Else
                PatternResult.Text = My.Resources.StringResource.Unmatch
                ReplaceStr = ""
                ReplacedResult.Text = ReplaceStr
            End If
        Catch ex As Exception
            MsgBox(My.Resources.StringResource.ReplacementSettingError)
        End Try
    End Sub
End Class
