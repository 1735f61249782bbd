''' <summary>
''' The shared piece of the configuration pages: a row per slot, named GetName(i), its value
''' IndataConfig(i) in a ComboBox of a ParaSet pair (the index) or a NumericUpDown 0..65535. Values
''' are shown on opening and when Enabled toggles with ReadWriteFlag True, stored when it toggles
''' with ReadWriteFlag False and on closing, unless NOTWriteData is True.
''' </summary>
Module ConfigRows
    Sub AddRows(ByVal page As Form, ByVal slots As Integer(), Optional ByVal Str_C() As String = Nothing, Optional ByVal Str_E() As String = Nothing)
        If page.Controls.Count = 0 Then
            If InitValue(0) = "HAT560" Then Fun_Name_init() Else Fun_Name_init520()
            AddHandler page.Load, Sub() ShowRows(page)
            AddHandler page.EnabledChanged, Sub() Toggled(page)
            AddHandler page.FormClosing, Sub() If Not NOTWriteData Then StoreRows(page)
        End If
        For Each i In slots
            Dim y As Integer = 20 + page.Controls.Count * 15
            page.Controls.Add(New Label With {.Text = GetName(i), .Location = New Point(20, y + 3), .AutoSize = True})
            Dim box As Control = New NumericUpDown With {.Maximum = 65535}
            If Str_C IsNot Nothing Then
                box = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
                CboAddItems(box, Str_C, Str_E)
            End If
            box.SetBounds(300, y, 260, box.Height)
            box.Tag = i
            page.Controls.Add(box)
        Next
    End Sub

    ''' <summary>
    ''' Acts on the first half of the page's own toggle (Enabled False); a modal dialog disabling
    ''' FrmMain, and enabling it again, must not put back values over edits not yet stored.
    ''' </summary>
    Sub Toggled(ByVal page As Form)
        If page.Enabled OrElse Not page.MdiParent.Enabled Then Return
        If ReadWriteFlag Then ShowRows(page) Else StoreRows(page)
    End Sub

    Sub ShowRows(ByVal page As Form)
        For Each c As Control In page.Controls
            If TypeOf c Is ComboBox Then
                CType(c, ComboBox).SelectedIndex = IIf(IndataConfig(c.Tag) < CType(c, ComboBox).Items.Count, IndataConfig(c.Tag), -1)
            ElseIf TypeOf c Is NumericUpDown Then
                CType(c, NumericUpDown).Value = IndataConfig(c.Tag)
            End If
        Next
    End Sub

    Sub StoreRows(ByVal page As Form)
        For Each c As Control In page.Controls
            If TypeOf c Is ComboBox Then
                If CType(c, ComboBox).SelectedIndex >= 0 Then IndataConfig(c.Tag) = CType(c, ComboBox).SelectedIndex
            ElseIf TypeOf c Is NumericUpDown Then
                IndataConfig(c.Tag) = CType(c, NumericUpDown).Value
            End If
        Next
    End Sub
End Module
