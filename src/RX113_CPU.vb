Imports System.Text.RegularExpressions

''' <summary>
''' The firmware image of the radio's RX113 and its transfer to the radio's program flash. The
''' image is 1 MB; each address in the .mot file lands at address And &amp;HFFFFF, so ROM that ends
''' at FFFFFFFF ends at &amp;HFFFFF here.
''' </summary>
Public Class RX113_CPU
    Const IMAGE_SIZE As Integer = &H100000
    Const BLOCK_SIZE As Integer = 256
    Const FONT_SIZE As Integer = &H10000
    Const OS_START As Integer = &HFE000

    Dim image(IMAGE_SIZE - 1) As Byte

    ''' <summary>
    ''' ROM size in KB; ROM is the top of the image.
    ''' </summary>
    Public ROM_SIZE As Integer
    ''' <summary>
    ''' Leaves out the display font, the first 64 KB of ROM.
    ''' </summary>
    Public SKIP_FONT As Boolean
    ''' <summary>
    ''' Also sends the boot program (vectors and model id), the top 8 KB.
    ''' </summary>
    Public INCLUDE_OS As Boolean

    Default Public ReadOnly Property Item(ByVal address As Integer) As Byte
        Get
            Return image(address)
        End Get
    End Property

    ''' <summary>
    ''' Reads a Motorola S-record file. Returns False, and keeps the image it had, for a missing
    ''' file, a line that is not an S-record, or a wrong checksum.
    ''' </summary>
    Public Function OpenBinFile(ByVal path As String) As Boolean
        Dim newImage(IMAGE_SIZE - 1) As Byte
        For i As Integer = 0 To IMAGE_SIZE - 1
            newImage(i) = &HFF
        Next

        Try
            For Each line As String In System.IO.File.ReadAllLines(path)
                Dim record As String = line.Trim()
                If record = "" Then Continue For
                If Not Regex.IsMatch(record, "^S[0-35-9]([0-9A-Fa-f]{2}){3,}$") Then Return False

                ' bytes(0) counts the bytes after it; the last one is the checksum.
                Dim bytes() As Byte = HexToBytes(Mid(record, 3))
                If bytes(0) <> bytes.Length - 1 Then Return False
                Dim sum As Integer = 0
                For Each b As Byte In bytes
                    sum += b
                Next
                If (sum And &HFF) <> &HFF Then Return False

                ' S1, S2 and S3 hold data after a 2-, 3- or 4-byte address.
                Dim type As Integer = Val(Mid(record, 2, 1))
                If type >= 1 AndAlso type <= 3 Then
                    Dim address As Long = 0
                    For i As Integer = 1 To type + 1
                        address = address * 256 + bytes(i)
                    Next
                    For i As Integer = type + 2 To bytes.Length - 2
                        newImage((address + i - type - 2) And (IMAGE_SIZE - 1)) = bytes(i)
                    Next
                End If
            Next
        Catch
            Return False
        End Try

        image = newImage
        Return True
    End Function

    ''' <summary>
    ''' Writes the ROM part of the image to the radio in 256-byte blocks, each read back and
    ''' compared when verify is set. Returns False at the first block that fails.
    ''' </summary>
    Public Function FlashMacro(ByVal verify As Boolean, ByVal txt As TextBox, ByVal bar As ProgressBar) As Boolean
        Dim first As Integer = IMAGE_SIZE - ROM_SIZE * 1024
        Dim last As Integer = IMAGE_SIZE
        If SKIP_FONT Then first += FONT_SIZE
        If Not INCLUDE_OS Then last = OS_START

        bar.Value = 0
        bar.Maximum = (last - first) \ BLOCK_SIZE
        bar.Visible = True
        For address As Integer = first To last - 1 Step BLOCK_SIZE
            Dim data As String = BitConverter.ToString(image, address, BLOCK_SIZE).Replace("-", "")
            Dim adr As String = Hex(address).PadLeft(5, "0"c)

            txt.Text = "Write " + adr
            txt.Refresh()
            If sio.SioSendData("AL~P" + adr + "W" + data, 1000) <> "OK" Then Return False
            If verify Then
                txt.Text = "Verify " + adr
                txt.Refresh()
                If sio.SioSendData("AL~P" + adr + "M", 1000) <> data Then Return False
            End If
            bar.Value += 1
        Next
        txt.Text = "OK"
        Return True
    End Function

    Private Function HexToBytes(ByVal hexText As String) As Byte()
        Dim bytes(hexText.Length \ 2 - 1) As Byte
        For i As Integer = 0 To bytes.Length - 1
            bytes(i) = Convert.ToByte(hexText.Substring(i * 2, 2), 16)
        Next
        Return bytes
    End Function
End Class
