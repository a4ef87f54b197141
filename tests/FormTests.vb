Imports DPM60_win
Imports DPM60_win.Form1

Public Class FormTests

    <Fact>
    Sub StartShowsSetModePageWithDefaultsAndPresetRows()
        Using f = ShowForm()
            Assert.Same(f.TabSettings, f.TabControl1.SelectedTab)
            Assert.Equal("5W", Combo(f, item_name.TX_POWER).Text)
            Assert.Equal("CH01", Combo(f, item_name.NOW_CH).Text)
            Assert.Equal("CH02", Combo(f, item_name.DUAL_CH1).Text)
            Assert.Equal(10, Combo(f, item_name.VOL_LV).SelectedItem)
            Assert.Equal("10秒", Combo(f, item_name.REC_SILENT).Text)
            Assert.Equal(50, f.dgv.RowCount)
            Assert.Equal({"CH4", "176", "オフ", "標準秘話", "オフ"}, Row(f, 0))
            Assert.Equal({"無効", "オフ", "オフ", "標準秘話", "オフ"}, Row(f, 49))
        End Using
    End Sub

    <Fact>
    Sub ChosenPortIsSelectedAtNextStart()
        Using link As New RadioLink(withRadio:=False)
            Using f = ShowForm()
                f.cmbCom.SelectedItem = link.Port
                Click(f, "Form1_Deactivate")
            End Using
            ' Saving and reloading the settings stands for a new start, so the second form must
            ' find the port in the stored settings.
            DPM60_win.My.MySettings.Default.Save()
            DPM60_win.My.MySettings.Default.Reload()
            Using f = ShowForm()
                Assert.Equal(link.Port, f.cmbCom.SelectedItem)
            End Using
        End Using
    End Sub

    <Fact>
    Sub WhatSaveWritesOpenRestores()
        Using f = ShowForm()
            ' Row 4 gets CH10 and 100, and one prohibit index goes to all three prohibit combos;
            ' APO's box is not touched, so its checked state comes from the form's start.
            SetControls(f, 1, 300, 12345, 1, False, "CH10", "100")
            Dim saved = Save(f)
            ' Different values overwrite every control, so the asserts can pass only if Open
            ' restores them from the saved strings.
            SetControls(f, 2, 0, 0, 0, True, "CH1", "オフ")
            Open(f, saved)

            Assert.Equal(1, Combo(f, item_name.TX_POWER).SelectedIndex)
            Assert.Equal(300, Combo(f, item_name.UC).SelectedIndex)
            Assert.Equal(12345, Combo(f, item_name.SCR_CODE).SelectedIndex)
            Assert.Equal(1, Combo(f, item_name.DIS_RESET).SelectedIndex)
            Assert.Equal(1, Combo(f, item_name.DIS_ENTSET1).SelectedIndex)
            Assert.Equal(1, Combo(f, item_name.DIS_ENTSET2).SelectedIndex)
            Assert.False(HideBox(f, item_name.BEEP).Checked)
            Assert.True(HideBox(f, item_name.APO).Checked)
            Assert.Equal({"CH10", "100", "オフ", "標準秘話", "オフ"}, Row(f, 4))
        End Using
    End Sub

    <Fact>
    Sub ParsedCellFillsItsColumnOnlyWithAllChannelsOn()
        Using f = ShowForm()
            ' CurrentCell is put on the cell the event args name (column 2, row 3); with chkAllch
            ' off, row 0 of that column keeps オフ.
            f.dgv.CurrentCell = f.dgv(2, 3)
            CallPrivate(f, "dgv_CellParsing", f.dgv, New DataGridViewCellParsingEventArgs(3, 2, "00123", GetType(String), f.dgv.DefaultCellStyle))
            Assert.Equal("オフ", f.dgv(2, 0).Value)

            ' With chkAllch on, the parsed text, leading zeros kept, is expected in column 2 of
            ' all 50 rows, while column 1 keeps its value.
            f.chkAllch.Checked = True
            CallPrivate(f, "dgv_CellParsing", f.dgv, New DataGridViewCellParsingEventArgs(3, 2, "00123", GetType(String), f.dgv.DefaultCellStyle))
            For row As Integer = 0 To 49
                Assert.Equal("00123", f.dgv(2, row).Value)
            Next
            Assert.Equal("176", f.dgv(1, 0).Value)
        End Using
    End Sub

    <Fact>
    Sub CheckAllTogglesEveryHideBoxAndHideFlags()
        Using f = ShowForm()
            ' The expected MakeHideSetmode text is 128 bytes as hex, FF each, with A5 at every
            ' hide index in column 3 of arSettingsLabel; index 5, for example, is characters 11
            ' and 12. The first click should give this text, the second all F again.
            Dim hidden As New String("F"c, 256)
            For row As Integer = 0 To f.arSettingsLabel.GetLength(0) - 1
                Dim index As Integer = f.arSettingsLabel(row, 3)
                If index <> hidesettings.HS_NON Then Mid(hidden, index * 2 + 1, 2) = "A5"
            Next

            Click(f, "btChkAll_Click")
            Assert.Equal(hidden, CallPrivate(f, "MakeHideSetmode"))
            Click(f, "btChkAll_Click")
            Assert.Equal(New String("F"c, 256), CallPrivate(f, "MakeHideSetmode"))
        End Using
    End Sub

    Shared Function Row(ByVal f As Form1, ByVal index As Integer) As Object()
        ' The values of columns 0 to 4 of one grid row.
        Return Enumerable.Range(0, 5).Select(Function(column) f.dgv(column, index).Value).ToArray()
    End Function

    Shared Sub SetControls(ByVal f As Form1, ByVal power As Integer, ByVal userCode As Integer, ByVal scramble As Integer, ByVal prohibit As Integer, ByVal showBeep As Boolean, ByVal channel As String, ByVal gridUserCode As String)
        Combo(f, item_name.TX_POWER).SelectedIndex = power
        Combo(f, item_name.UC).SelectedIndex = userCode
        Combo(f, item_name.SCR_CODE).SelectedIndex = scramble
        Combo(f, item_name.DIS_RESET).SelectedIndex = prohibit
        Combo(f, item_name.DIS_ENTSET1).SelectedIndex = prohibit
        Combo(f, item_name.DIS_ENTSET2).SelectedIndex = prohibit
        HideBox(f, item_name.BEEP).Checked = showBeep
        f.dgv(0, 4).Value = channel
        f.dgv(1, 4).Value = gridUserCode
    End Sub

    ' The lines that SaveToolStripMenuItem_Click writes, as key and value, in its order.
    Shared Function Save(ByVal f As Form1) As Dictionary(Of String, String)
        Dim lines As New Dictionary(Of String, String) From {
            {"SETTINGS", CallPrivate(f, "MakeSettings")},
            {"SETTINGS22", Field(f, "strSys22")},
            {"DIS_RESET", CallPrivate(f, "MakeSettingsDisReset")},
            {"DIS_ENTEZSET", CallPrivate(f, "MakeSettingsDisEntEzSet")},
            {"DIS_ENTSET", CallPrivate(f, "MakeSettingsDisEntSet")},
            {"HIDE_SETMODE", CallPrivate(f, "MakeHideSetmode")}
        }
        ' Channel lines use their number as key, 0 through 50, which is how Open tells them apart
        ' from the settings lines.
        For ch As Integer = 0 To 50
            lines.Add(ch.ToString(), CallPrivate(f, "MakeCh", ch))
        Next
        Return lines
    End Function

    ' What OpenToolStripMenuItem_Click does with each of those lines.
    Shared Sub Open(ByVal f As Form1, ByVal lines As Dictionary(Of String, String))
        ' Each settings key maps to the field that takes its text and the Expand method that fills
        ' the controls from it; SETTINGS goes into strSysAll, not into a field that Save read.
        Dim expand As New Dictionary(Of String, String()) From {
            {"SETTINGS", {"strSysAll", "ExpandSettings"}},
            {"SETTINGS22", {"strSys22", "ExpandSettings"}},
            {"DIS_RESET", {"strDisReset", "ExpandDisReset"}},
            {"DIS_ENTEZSET", {"strDisEntEzSet", "ExpandDisEntEzSet"}},
            {"DIS_ENTSET", {"strDisEntSet", "ExpandDisEntSet"}},
            {"HIDE_SETMODE", {"strHideSetmode", "ExpandHideSetmode"}}
        }
        For Each line In lines
            If expand.ContainsKey(line.Key) Then
                SetField(f, expand(line.Key)(0), line.Value)
                CallPrivate(f, expand(line.Key)(1))
            Else
                ' Any other key is a channel number: its text goes into strPreset at that index
                ' before ExpandCh is called with it.
                CType(Field(f, "strPreset"), String())(CInt(line.Key)) = line.Value
                CallPrivate(f, "ExpandCh", CInt(line.Key))
            End If
        Next
    End Sub
End Class
