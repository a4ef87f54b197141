' Stands in for the radio, a device these machines lack. It answers, on one end of a serial
' link, every command that DPM60win sends, from its own memory: an 8 KB data flash and a 1 MB
' program flash, both all FF when new, kept as files in the folder named at its start.
'   mono Radio.exe PORT FOLDER [locked]
Imports System.IO
Imports System.Text.RegularExpressions

Module Radio
    ' The model name that the program sends after AL~, and the 8-character id that AL~WHO answers.
    Const MODEL As String = "DJ-DPX1 "
    Const VERSION As String = "1.00"
    Dim folder As String
    Dim locked As Boolean
    Dim csm As String = "0000"
    Dim ser As String = "00000000"
    Dim dataFlash As Byte()
    Dim programFlash As Byte()

    Sub Main(ByVal args As String())
        folder = args(1)
        locked = args.Length > 2 AndAlso args(2) = "locked"
        dataFlash = LoadFlash("dataflash.bin", 8 * 1024)
        programFlash = LoadFlash("programflash.bin", &H100000)

        Dim reader As New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.Write)
        Dim writer As New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.Read)
        Console.WriteLine("Radio stand-in on " + args(0))
        Dim command As String = ""
        Do
            Dim b As Integer = reader.ReadByte()
            If b < 0 Then Exit Do
            If b <> 13 Then
                command += ChrW(b)
                Continue Do
            End If
            Dim reply() As Byte = System.Text.Encoding.ASCII.GetBytes(Answer(command) + vbCr)
            writer.Write(reply, 0, reply.Length)
            writer.Flush()
            command = ""
        Loop
    End Sub

    Function Answer(ByVal command As String) As String
        Select Case command
            Case "AL", "AL~LCDX ", "AL~RESTART"
                Return "OK"
            Case "AL~" + MODEL
                Return If(locked, "Locked", "OK")
            Case "AL~CSM"
                Return csm
            Case "AL~SER"
                Return ser
            Case "AL~VER"
                Return VERSION
            Case "AL~WHO"
                Return MODEL
        End Select
        If command.StartsWith("AL~CSM") Then
            csm = command.Substring(6)
            Return "OK"
        End If
        If command.StartsWith("AL~SER") Then
            ser = command.Substring(6)
            Return "OK"
        End If

        ' Data flash: F, 4 hex digits of address, then R, M or L (64, 256 or 1024 bytes) or W and
        ' the bytes. Program flash: P, 5 hex digits, then M (256 bytes) or W and the bytes.
        Dim m As Match = Regex.Match(command, "^AL~(F[0-9A-F]{4}|P[0-9A-F]{5})([RML]|W(?:[0-9A-F]{2})+)$")
        If Not m.Success Then Return "NG"
        Dim flash() As Byte = If(command(3) = "F"c, dataFlash, programFlash)
        Dim address As Integer = Convert.ToInt32(m.Groups(1).Value.Substring(1), 16)
        Dim length As Integer
        Select Case m.Groups(2).Value
            Case "R"
                length = 64
            Case "M"
                length = 256
            Case "L"
                length = 1024
            Case Else
                Dim data As String = m.Groups(2).Value.Substring(1)
                If address + data.Length \ 2 > flash.Length Then Return "NG"
                For i As Integer = 0 To data.Length \ 2 - 1
                    flash(address + i) = Convert.ToByte(data.Substring(i * 2, 2), 16)
                Next
                File.WriteAllBytes(Path.Combine(folder, If(flash Is dataFlash, "dataflash.bin", "programflash.bin")), flash)
                Return "OK"
        End Select
        If (command(3) = "P"c AndAlso length <> 256) OrElse address + length > flash.Length Then Return "NG"
        Return BitConverter.ToString(flash, address, length).Replace("-", "")
    End Function

    ' A flash read from its file in the folder, or all FF when there is none yet.
    Function LoadFlash(ByVal name As String, ByVal size As Integer) As Byte()
        Dim file As String = Path.Combine(folder, name)
        If System.IO.File.Exists(file) Then Return System.IO.File.ReadAllBytes(file)
        Dim flash(size - 1) As Byte
        For i As Integer = 0 To size - 1
            flash(i) = &HFF
        Next
        Return flash
    End Function
End Module
