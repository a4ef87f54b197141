Imports System.IO.Ports

''' <summary>
''' The serial link to the radio: one port, opened at COMM and BAUD_RATE (8 data bits, no parity,
''' 1 stop bit) on the first command after SioClose.
''' </summary>
Module sio
    Public COMM As String
    Public BAUD_RATE As Integer
    Dim port As SerialPort

    ''' <summary>
    ''' Sends cmd and a carriage return, and returns the reply up to the next carriage return.
    ''' Returns "" when no whole reply comes within timeout milliseconds or the port cannot open.
    ''' </summary>
    Public Function SioSendData(ByVal cmd As String, ByVal timeout As Integer) As String
        Try
            If port Is Nothing OrElse Not port.IsOpen Then
                port = New SerialPort(COMM, BAUD_RATE, Parity.None, 8, StopBits.One)
                port.Open()
            End If
            port.DiscardInBuffer()
            port.ReadTimeout = timeout
            port.Write(cmd + vbCr)
            Return port.ReadTo(vbCr)
        Catch
            Return ""
        End Try
    End Function

    Public Sub SioClose()
        If port IsNot Nothing Then
            port.Close()
        End If
    End Sub
End Module
