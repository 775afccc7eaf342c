''' <summary>
''' A dialog that lets the user pick one of five font sizes (9, 10, 11, 12 or 14) for a
''' SystemSettings value. The ShowDialog overload stores the caller's settings in NewSystemSettings
''' before the form opens. Load then styles the controls with that font and preselects the matching
''' size. The apply button writes the chosen size back into NewSystemSettings and closes the form,
''' while cancel closes it without writing.
''' </summary>
Public Class FontSettings
    '*******************************
    '*********FORM VARIABLES********
    '*******************************
#Region "FORM VARIABLES"

    ''' <summary>
    ''' Load reads this field and the apply click writes FontSize into it, so it must be assigned
    ''' before the form loads.
    ''' </summary>
    Public NewSystemSettings As SystemSettings

#End Region

    '*******************************
    '*********FORM FUNCTIONS********
    '*******************************
#Region "FORM FUNCTIONS"

    Public Overloads Function ShowDialog(ByRef ParamSettings As SystemSettings) As DialogResult
        'Загружаем в форму новые параметры
        NewSystemSettings = ParamSettings
        ' The assignment must come first because the base ShowDialog raises Load, which reads
        ' NewSystemSettings.
        Return MyBase.ShowDialog()
    End Function


#End Region

    '*******************************
    '*********FORM EVENTS***********
    '*******************************
#Region "FORM EVENTS"

    'Загрузка формы
    Private Sub FontSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Настраиваем шрифты в форме
        lblFontSetting.Font = New Font(NewSystemSettings.FontName, NewSystemSettings.FontSize)
        ' The size list and both buttons reuse the label's Font object, so all four controls match
        ' the stored name and size.
        FontSize.Font = lblFontSetting.Font
        SetFontSettings.Font = lblFontSetting.Font
        CancelFontSettings.Font = lblFontSetting.Font

        'Загружаем удобный список размеров шрифтов
        FontSize.Items.Add("9")
        FontSize.Items.Add("10")
        FontSize.Items.Add("11")
        FontSize.Items.Add("12")
        FontSize.Items.Add("14")
        ' Maps the stored size to its list position. Any size not in the list, such as 13, falls
        ' to index 0, so the dialog shows 9.
        Select Case NewSystemSettings.FontSize
            Case 9
                FontSize.SelectedIndex = 0
            Case 10
                FontSize.SelectedIndex = 1
            Case 11
                FontSize.SelectedIndex = 2
            Case 12
                FontSize.SelectedIndex = 3
            Case 14
                FontSize.SelectedIndex = 4
            Case Else
                FontSize.SelectedIndex = 0
        End Select

    End Sub

    'Задаём новые шрифты в приложении
    Private Sub SetFontSettings_Click(sender As Object, e As EventArgs) Handles SetFontSettings.Click
        ' Reverses the Load mapping. Index -1 (no selection) also yields 9.
        Select Case FontSize.SelectedIndex
            Case 0
                NewSystemSettings.FontSize = 9
            Case 1
                NewSystemSettings.FontSize = 10
            Case 2
                NewSystemSettings.FontSize = 11
            Case 3
                NewSystemSettings.FontSize = 12
            Case 4
                NewSystemSettings.FontSize = 14
            Case Else
                NewSystemSettings.FontSize = 9
        End Select
        ' Only FontSize is changed; FontName and any other settings keep their values.
        Close()
    End Sub

    'Клик по кнопке "Отменить"
    Private Sub CancelFontSettings_Click(sender As Object, e As EventArgs) Handles CancelFontSettings.Click
        ' Leaves NewSystemSettings untouched, so the stored size stays as it was.
        Close()
    End Sub

#End Region

End Class
