Imports System.IO
Imports System.Reflection
Imports DPM60_win

''' <summary>
''' Shows Form1 as the program does and reaches its private members and handlers.
''' </summary>
Module FormAccess
    Const ALL As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>
    ''' A shown Form1, so Form1_Load has run. service sets txtDistributor's text first, as the
    ''' service build does.
    ''' </summary>
    Function ShowForm(Optional ByVal service As Boolean = False) As Form1
        Dim f As New Form1
        If service Then f.txtDistributor.Text = "*dalvolix"
        f.Show()
        Return f
    End Function

    Function CallPrivate(ByVal f As Form1, ByVal name As String, ParamArray args() As Object) As Object
        Return GetType(Form1).GetMethod(name, ALL).Invoke(f, args)
    End Function

    ''' <summary>
    ''' Runs a handler. A message box that it shows is closed after a few seconds and fails the
    ''' test, unless boxExpected, when a missing one fails it.
    ''' </summary>
    Sub Click(ByVal f As Form1, ByVal handler As String, Optional ByVal boxExpected As Boolean = False)
        Dim boxShown As Boolean = False
        Dim closer As New Timer With {.Interval = 3000}
        AddHandler closer.Tick, Sub()
                                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(open) open IsNot f).ToArray()
                                        boxShown = True
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()
        CallPrivate(f, handler, f, EventArgs.Empty)
        closer.Dispose()
        Assert.True(boxShown = boxExpected, handler + If(boxExpected, " showed no message box", " showed a message box"))
    End Sub

    Function Field(ByVal f As Form1, ByVal name As String) As Object
        Return GetType(Form1).GetField(name, ALL).GetValue(f)
    End Function

    Sub SetField(ByVal f As Form1, ByVal name As String, ByVal value As Object)
        GetType(Form1).GetField(name, ALL).SetValue(f, value)
    End Sub

    Function Combo(ByVal f As Form1, ByVal item As Form1.item_name) As ComboBox
        Return CType(Field(f, "cmbSettings"), ComboBox())(f.GetOrder(item))
    End Function

    Function HideBox(ByVal f As Form1, ByVal item As Form1.item_name) As CheckBox
        Return CType(Field(f, "chkSettings"), CheckBox())(f.GetOrder(item))
    End Function
End Module

''' <summary>
''' A linked pair of serial ports made by socat, with the radio stand-in answering on one end
''' unless withRadio is False. Port is the end that the program opens; the stand-in keeps its
''' flash in Folder, starts from dataFlash when one is given, and is locked when locked is True.
''' </summary>
Class RadioLink
    Implements IDisposable

    Public ReadOnly Port As String = "/dev/ttyUSB41"
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Dim socat, radio As Process

    Sub New(Optional ByVal withRadio As Boolean = True, Optional ByVal dataFlash() As Byte = Nothing, Optional ByVal locked As Boolean = False)
        Directory.CreateDirectory(Folder)
        If dataFlash IsNot Nothing Then File.WriteAllBytes(Path.Combine(Folder, "dataflash.bin"), dataFlash)
        socat = Process.Start("socat", "pty,raw,echo=0,link=/dev/ttyUSB40 pty,raw,echo=0,link=" + Port)
        Do Until File.Exists("/dev/ttyUSB40") AndAlso File.Exists(Port)
            Threading.Thread.Sleep(50)
        Loop
        If withRadio Then
            Dim start As New ProcessStartInfo("mono", """" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Radio.exe") + """ /dev/ttyUSB40 """ + Folder + """" + If(locked, " locked", ""))
            start.UseShellExecute = False
            start.RedirectStandardOutput = True
            radio = Process.Start(start)
            radio.StandardOutput.ReadLine()
        End If
    End Sub

    Function Flash(ByVal name As String) As Byte()
        Return File.ReadAllBytes(Path.Combine(Folder, name))
    End Function

    Sub Dispose() Implements IDisposable.Dispose
        sio.SioClose()
        For Each p As Process In {radio, socat}
            If p IsNot Nothing AndAlso Not p.HasExited Then
                p.Kill()
                p.WaitForExit()
            End If
        Next
        File.Delete("/dev/ttyUSB40")
        File.Delete(Port)
        Directory.Delete(Folder, True)
    End Sub
End Class
