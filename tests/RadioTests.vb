Imports DPM60_win
Imports DPM60_win.Form1

Public Class RadioTests

    <Fact>
    Sub ReadShowsWhatTheRadioHolds()
        Dim flash(8191) As Byte
        For i As Integer = 0 To flash.Length - 1
            flash(i) = &HFF
        Next
        flash(14) = 1                                   ' TX_POWER: 1W
        flash(11) = 20                                  ' VOL_LV
        ' 300 is 012C and 12345 is 3039; both are stored low byte first.
        flash(&H184) = &H2C : flash(&H185) = &H1        ' UC 300
        flash(&H186) = &H39 : flash(&H187) = &H30       ' SCR_CODE 12345
        flash(&H203) = 1 : flash(&H204) = 0 : flash(&H205) = 1
        ' A5 at a hide index means hidden: BEEP's box is expected unchecked, and APO, left FF,
        ' checked.
        flash(&H100 + hidesettings.HS_BEEP) = &HA5
        ' These ten bytes from 1330 back row 2: 0A is 10 for CH10, 2C 01 is 300, 39 30 is 12345
        ' and 05 gives the 05 in column 3.
        Array.Copy({&HA6, &HA, 0, 0, &H2C, 1, &H39, &H30, 5, 2}.Select(Function(b) CByte(b)).ToArray(), 0, flash, &H1330, 10)

        Using link As New RadioLink(dataFlash:=flash)
            sio.COMM = link.Port
            sio.SioSendData("AL~CSMC123", 500)
            sio.SioClose()
            Using f = ShowForm(service:=True)
                f.cmbCom.SelectedItem = link.Port
                Click(f, "btRead_Click")

                Assert.Equal("1W", Combo(f, item_name.TX_POWER).Text)
                Assert.Equal(20, Combo(f, item_name.VOL_LV).SelectedItem)
                Assert.Equal(300, Combo(f, item_name.UC).SelectedIndex)
                Assert.Equal(12345, Combo(f, item_name.SCR_CODE).SelectedIndex)
                Assert.Equal(1, Combo(f, item_name.DIS_ENTSET1).SelectedIndex)
                Assert.Equal(0, Combo(f, item_name.DIS_ENTSET2).SelectedIndex)
                Assert.Equal(1, Combo(f, item_name.DIS_RESET).SelectedIndex)
                Assert.False(HideBox(f, item_name.BEEP).Checked)
                Assert.True(HideBox(f, item_name.APO).Checked)
                Assert.Equal({"CH10", "300", "12345", "強化秘話05", "送信開始時PTTｷｰ"}, FormTests.Row(f, 2))
                Assert.Equal({"無効", "オフ", "オフ", "標準秘話", "オフ"}, FormTests.Row(f, 0))
                Assert.Equal("C123", f.txtCSM.Text)
            End Using
        End Using
    End Sub

    <Fact>
    Sub WriteLeavesTheControlsInTheRadio()
        Using link As New RadioLink()
            Using f = ShowForm()
                f.cmbCom.SelectedItem = link.Port
                Combo(f, item_name.TX_POWER).SelectedIndex = 1
                Combo(f, item_name.UC).SelectedIndex = 300
                Combo(f, item_name.DIS_ENTSET2).SelectedIndex = 1
                HideBox(f, item_name.APO).Checked = False
                f.dgv(0, 2).Value = "CH10"
                f.dgv(3, 2).Value = "強化秘話05"
                Click(f, "btWrite_Click")
            End Using

            Dim flash = link.Flash("dataflash.bin")
            Assert.Equal(1, flash(14))
            Assert.Equal({&H2C, 1}, {flash(&H184), flash(&H185)})
            ' Only DIS_ENTSET2 was changed, and only the middle byte of the three became 1.
            Assert.Equal({0, 1, 0}, {flash(&H203), flash(&H204), flash(&H205)})
            ' Unchecking APO writes A5 at its hide index; BEEP, left checked, stays FF.
            Assert.Equal(&HA5, flash(&H100 + hidesettings.HS_APO))
            Assert.Equal(&HFF, flash(&H100 + hidesettings.HS_BEEP))
            ' CH10 becomes 0A at 1331, and 強化秘話05 gives 05 at 1338.
            Assert.Equal({&HA6, &HA, 5}, {flash(&H1330), flash(&H1331), flash(&H1338)})

            Using f = ShowForm()
                f.cmbCom.SelectedItem = link.Port
                Click(f, "btRead_Click")
                Assert.Equal(1, Combo(f, item_name.TX_POWER).SelectedIndex)
                Assert.Equal(300, Combo(f, item_name.UC).SelectedIndex)
                Assert.Equal(1, Combo(f, item_name.DIS_ENTSET2).SelectedIndex)
                Assert.False(HideBox(f, item_name.APO).Checked)
                Assert.Equal({"CH10", "259", "オフ", "強化秘話05", "オフ"}, FormTests.Row(f, 2))
            End Using
        End Using
    End Sub

    <Fact>
    Sub WriteToALockedRadioAsksToUnlockAndWritesNothing()
        Using link As New RadioLink(locked:=True)
            Using f = ShowForm()
                f.cmbCom.SelectedItem = link.Port
                Click(f, "btWrite_Click", boxExpected:=True)
            End Using
            Assert.False(IO.File.Exists(IO.Path.Combine(link.Folder, "dataflash.bin")))
        End Using
    End Sub

    <Fact>
    Sub NoAnswerOrNoPortGivesEmptyReply()
        Using link As New RadioLink(withRadio:=False)
            sio.COMM = link.Port
            sio.BAUD_RATE = 115200
            Dim watch = Stopwatch.StartNew()
            Assert.Equal("", sio.SioSendData("AL", 300))
            Assert.InRange(watch.ElapsedMilliseconds, 300, 3000)
            sio.SioClose()

            ' After SioClose the port is not open, so a new SerialPort is made; with no name it
            ' fails, and the Catch returns "".
            sio.COMM = Nothing
            Assert.Equal("", sio.SioSendData("AL", 300))
        End Using
    End Sub
End Class
