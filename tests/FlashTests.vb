Imports DPM60_win

Public Class FlashTests
    ReadOnly modelId() As Byte = Text.Encoding.ASCII.GetBytes("DJ-DPX1 ")

    <Fact>
    Sub MotFileLoadsIntoTheImage()
        Dim cpu As New RX113_CPU
        Assert.True(cpu.OpenBinFile(WriteMot(S3(&HFFFB0000L, 1, 2, 3), S3(&HFFFFFF00L, modelId))))
        Assert.Equal({1, 2, 3, &HFF}, {cpu(&HB0000), cpu(&HB0001), cpu(&HB0002), cpu(&HB0003)})
        Assert.Equal(Asc("D"), cpu(&HFFF00))
        Assert.Equal(&HFF, cpu(&HAFFFF))

        ' Remove(14) keeps "S3", count, address and the one data byte and drops the checksum,
        ' which should be FB (06+FF+FB+00+00+04 = 204, 255-04 = FB); with 00 the sum's low byte
        ' stays 04, not FF.
        Dim badChecksum = S3(&HFFFB0000L, 4).Remove(14) + "00"
        Assert.False(cpu.OpenBinFile(WriteMot(badChecksum)))
        Assert.False(cpu.OpenBinFile(WriteMot("not a record")))
        Assert.False(cpu.OpenBinFile("/no/such.mot"))
        ' Each failed load returns before image = newImage, so the bytes from the first load stay.
        Assert.Equal(1, cpu(&HB0000))
    End Sub

    <Fact>
    Sub FlashSendsRomBlocksButFontAndBoot()
        ' Masked, these land at A0000, B0000, FDFFF and FFF00; the asserts expect the first 64 KB
        ' of a 384 KB ROM (from A0000) and everything from FE000 up left FF.
        Dim mot = WriteMot(S3(&HFFFA0000L, 7), S3(&HFFFB0000L, 1, 2, 3), S3(&HFFFFDFFFL, 9), S3(&HFFFFFF00L, modelId))
        Using link As New RadioLink()
            Using f = ShowForm(service:=True)
                f.cmbCom.SelectedItem = link.Port
                f.txtMOT.Text = mot
                Click(f, "btnFlash_Click")
            End Using

            Dim rom = link.Flash("programflash.bin")
            Assert.Equal(&HFF, rom(&HA0000))
            Assert.Equal({1, 2, 3, &HFF}, {rom(&HB0000), rom(&HB0001), rom(&HB0002), rom(&HB0003)})
            Assert.Equal(9, rom(&HFDFFF))
            Assert.Equal(&HFF, rom(&HFFF00))
        End Using
    End Sub

    <Fact>
    Sub FlashWithNoRadioFails()
        Using link As New RadioLink(withRadio:=False)
            sio.COMM = link.Port
            sio.BAUD_RATE = 115200
            ' Blocks run from B0000 up to FE000, 1248 of them, but with nothing answering, the
            ' first write gets "" instead of OK and FlashMacro returns False.
            Dim cpu As New RX113_CPU With {.ROM_SIZE = 384, .SKIP_FONT = True}
            Assert.False(cpu.FlashMacro(True, New TextBox, New ProgressBar))
        End Using
    End Sub

    ' An S3 record: count, 4-byte address, data and checksum.
    Shared Function S3(ByVal address As Long, ParamArray data() As Byte) As String
        Dim bytes As New List(Of Byte) From {CByte(data.Length + 5)}
        bytes.AddRange(BitConverter.GetBytes(CUInt(address)).Reverse())
        bytes.AddRange(data)
        ' Makes the low byte of the sum of all bytes FF, the check OpenBinFile applies.
        bytes.Add(CByte(255 - (bytes.Sum(Function(b) CInt(b)) And 255)))
        Return "S3" + BitConverter.ToString(bytes.ToArray()).Replace("-", "")
    End Function

    ' A .mot file with an S0 header, the given records and an S7 end record.
    Shared Function WriteMot(ParamArray records() As String) As String
        Dim path = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(path, {"S00600004844521B"}.Concat(records).Concat({"S70500000000FA"}))
        Return path
    End Function
End Class
