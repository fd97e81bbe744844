' Tests of App: Form1 (src/MODBUS_config/Form1*.vb) driven as its user drives it, against the
' device stand-in (stubs/Device) or a faulty device played here, each on its own socat pty pair.
Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports MODBUS_config
Imports Xunit

' A socat pty pair: the program opens Near; the stand-in (given a map) or AnswerWith sits on Far.
Public Class Line
    Implements IDisposable
    ''' <summary>
    ''' Root is found once per process by climbing from the test assembly's folder, so every Line
    ''' can build paths to the device program and its maps.
    ''' </summary>
    Public Shared ReadOnly Root As String = FindRoot()
    ''' <summary>
    ''' Each Line gets a fresh random temp folder, so pairs never share link names unless a nearLink
    ''' is given.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public ReadOnly Near As String
    Private ReadOnly Far As String = Path.Combine(Dir, "far")
    Private ReadOnly Procs As New List(Of Process)
    Private FarStream As FileStream

    ''' <summary>
    ''' map names a file under stubs/Device/maps. With no map, nothing sits on Far until AnswerWith
    ''' is called. nearLink lets a test put Near where the port list looks, such as /dev/ttyUSB97.
    ''' </summary>
    Public Sub New(Optional map As String = Nothing, Optional nearLink As String = Nothing)
        Directory.CreateDirectory(Dir)
        Near = If(nearLink, Path.Combine(Dir, "near"))
        ' raw,echo=0 on both ends keeps the pty from altering or echoing the bytes of the frames.
        Start("socat", $"PTY,link={Near},raw,echo=0 PTY,link={Far},raw,echo=0")
        ' socat makes the links after it starts, so this polls until both exist; it keeps waiting
        ' if socat never makes them.
        While Not (File.Exists(Near) AndAlso File.Exists(Far))
            Thread.Sleep(20)
        End While
        ' Reading that first line blocks until the device program holds the port, so no test sends
        ' before something listens.
        If map IsNot Nothing Then
            ' The stand-in prints its first line once it holds the port.
            Start("mono", $"""{Root}/stubs/Device/bin/Debug/net48/Device.exe"" {Far} ""{Root}/stubs/Device/maps/{map}""").StandardOutput.ReadLine()
        End If
    End Sub

    ''' <summary>
    ''' Output is redirected so the device program's first line can be read, and every started
    ''' process is kept for Dispose to kill.
    ''' </summary>
    Private Function Start(file As String, args As String) As Process
        Dim p = Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Procs.Add(p)
        Return p
    End Function

    ' Plays the device: answers the next request with the given bytes.
    Public Sub AnswerWith(answer As Byte())
        ' Far is opened before the thread starts, so it is held before the test clicks. A buffer
        ' size of 1 turns FileStream buffering off, so the answer is not held back.
        FarStream = New FileStream(Far, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        Dim t As New Thread(Sub()
                                Dim b(63) As Byte
                                ' One Read takes whatever request bytes have arrived, up to 64,
                                ' without checking them, and the answer follows at once.
                                FarStream.Read(b, 0, b.Length)
                                FarStream.Write(answer, 0, answer.Length)
                                FarStream.Flush()
                            End Sub)
        ' A background thread still blocked in Read does not keep the test process alive.
        t.IsBackground = True
        t.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The process list is reversed so the newest is killed first, and the device program goes
        ' before the socat it talks through.
        Procs.Reverse()
        For Each p In Procs
            p.Kill()
            p.WaitForExit()
        Next
        FarStream?.Dispose()
        ' Near lies outside Dir when nearLink was given, so it is deleted on its own;
        ' Directory.Delete removes the rest.
        If File.Exists(Near) Then File.Delete(Near)
        Directory.Delete(Dir, True)
    End Sub

    Private Shared Function FindRoot() As String
        ' CodeBase is a URI, so it goes through Uri to become a file path before parent folders
        ' are climbed.
        Dim d = Path.GetDirectoryName(New Uri(GetType(Line).Assembly.CodeBase).LocalPath)
        While Not Directory.Exists(Path.Combine(d, "stubs"))
            d = Path.GetDirectoryName(d)
        End While
        Return d
    End Function
End Class

''' <summary>
''' xUnit makes a new instance for each test, so every test gets a fresh form and Dispose runs after
''' it.
''' </summary>
Public Class Form1Tests
    Implements IDisposable
    Private ReadOnly F As New Form1
    Private L As Line

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The port is closed before the form is disposed and before the pty's processes are
        ' killed.
        F.SerialPort1.Close()
        F.Dispose()
        L?.Dispose()
    End Sub

    ' Shows the form (its Load sets the culture of the test's own thread), puts the pty on the
    ' port list, as GetPortNames lists /dev/ttyUSB0, and opens it.
    Private Sub Open(line As Line)
        F.Show()
        L = line
        ' Add returns the new item's index, which then becomes the selection.
        F.cmb_Port.SelectedIndex = F.cmb_Port.Items.Add(line.Near)
        F.btn_Open.PerformClick()
    End Sub

    Private Function Fields() As String()
        ' The order matches the expected arrays of the read and write tests.
        Return {F.cmb_Type.Text, F.txt_Serial.Text, F.txt_Version.Text, F.cmb_Class.Text, F.cmb_Units.Text, F.lbl_Units.Text,
            F.txt_LowerLimit.Text, F.txt_UpperLimit.Text, F.txt_Value.Text, F.txt_percents.Text, F.cmb_Parity.Text,
            F.cmb_Baudrate.Text, F.cmb_Transfer.Text, F.cmb_Damping.Text, F.txt_C0.Text, F.txt_C1.Text}
    End Function

    <Fact>
    Public Sub Start_ListsThePortsAndChoosesTheDefaults()
        ' The link exists before Show, so the form's port listing at load can see it.
        L = New Line(nearLink:="/dev/ttyUSB97")
        F.Show()
        Assert.Contains("/dev/ttyUSB97", F.cmb_Port.Items.Cast(Of String)())
        Assert.Equal({"9600", "EVEN", "1"}, {F.cmb_PortBaudrate.Text, F.cmb_PortParity.Text, F.cmb_SlaveAddress.Text})
        Assert.Equal(247, F.cmb_SlaveAddress.Items.Count)
    End Sub

    <Fact>
    Public Sub Start_ChoosesTheFirstPortListed()
        L = New Line(nearLink:="/dev/ttyUSB97")
        ' Both links exist while the form loads; the check is only that the first listed entry is
        ' selected.
        Using l2 As New Line(nearLink:="/dev/ttyUSB98")
            F.Show()
        End Using
        Assert.Equal(0, F.cmb_Port.SelectedIndex)
    End Sub

    <Fact>
    Public Sub OpenAndClose()
        Open(New Line())
        Assert.True(F.SerialPort1.IsOpen)
        Assert.Equal("Закрыть", F.btn_Open.Text)
        Assert.False(F.cmb_Port.Enabled)
        F.btn_Open.PerformClick()
        Assert.False(F.SerialPort1.IsOpen)
        Assert.Equal("Открыть", F.btn_Open.Text)
        Assert.True(F.cmb_Port.Enabled)
    End Sub

    <Fact>
    Public Sub ReadAll_FillsTheFieldsFromTheSensor()
        Open(New Line("sensor.txt"))
        F.btn_ReadAll.PerformClick()
        Assert.Equal({"ДИ", "12345", "1.01", "0.5", "кПа", "кПа", "0", "100", "25", "25", "EVEN", "9600", "Линейное", "0,5 сек.", "1234", "5678"}, Fields())
    End Sub

    <Fact>
    Public Sub WriteAll_ChangesTheSensorAndMovesItToTheNewAddress()
        Open(New Line("sensor.txt"))
        F.btn_WriteAll.PerformClick() ' before a read nothing is chosen, so nothing is written
        Assert.DoesNotContain("01 46", F.rtb_Log.Text)
        F.btn_ReadAll.PerformClick()
        F.txt_Serial.Text = "54321"
        F.cmb_Units.SelectedIndex = 2
        F.txt_UpperLimit.Text = "2.5"
        F.cmb_Damping.SelectedIndex = 5
        F.txt_C1.Text = "4321"
        ' The list holds 247 addresses and defaults to "1", so index 6 is address 7.
        F.cmb_SlaveAddress.SelectedIndex = 6
        F.btn_WriteAll.PerformClick()
        Dim log = F.rtb_Log.Text
        Assert.DoesNotContain("01 47 00 10", log) ' C0 was not edited
        ' The range from 0 to the index of the 01 46 00 00 frame requires the C1 frame to be
        ' logged, and logged before it.
        Assert.InRange(log.IndexOf("01 47 00 11"), 0, log.IndexOf("01 46 00 00")) ' C1 first
        F.btn_ReadAll.PerformClick() ' at address 7 now
        ' The percent follows from value 25 with limits 0 and 2.5: (25 − 0) / (2.5 − 0) × 100 =
        ' 1000.
        Assert.Equal({"ДИ", "54321", "1.01", "0.5", "МПа", "МПа", "0", "2.5", "25", "1000", "EVEN", "9600", "Линейное", "2 сек.", "1234", "4321"}, Fields())
    End Sub

    <Fact>
    Public Sub WriteAll_TakesZmdRegistersFrom8000ToFFFF()
        Open(New Line("sensor.txt"))
        F.btn_ReadAll.PerformClick()
        ' ABCD and 8001 lie at or above 8000 hex, so this checks that such values survive a write
        ' and a read-back.
        F.txt_C0.Text = "ABCD"
        F.txt_C1.Text = "8001"
        F.btn_WriteAll.PerformClick()
        F.btn_ReadAll.PerformClick()
        Assert.Equal({"ABCD", "8001"}, {F.txt_C0.Text, F.txt_C1.Text})
    End Sub

    <Fact>
    Public Sub Log_ShowsTheFramesAndClears_UnitsLabelFollowsTheUnits()
        Open(New Line("sensor.txt"))
        F.btn_ReadAll.PerformClick()
        Assert.Contains("Команда >", F.rtb_Log.Text)
        Assert.Contains("01 04 00 00", F.rtb_Log.Text)
        Assert.Contains("Ответ <", F.rtb_Log.Text)
        Assert.Contains("01 04 24 00", F.rtb_Log.Text)
        F.btn_ClearLog.PerformClick()
        Assert.Equal("", F.rtb_Log.Text)
        ' Only the units change here, with no exchange with the device, yet the label must follow.
        F.cmb_Units.SelectedIndex = 3
        Assert.Equal("кгс/кв.см", F.lbl_Units.Text)
    End Sub

    <Theory>
    <InlineData(0, "Нет ответа")>
    <InlineData(1, "Ошибка CRC")>
    <InlineData(2, "Ошибка адреса")>
    <InlineData(3, "Ошибка команды")>
    Public Sub ReadAll_WritesAFaultyAnswerInRedAndFillsNothing(fault As Integer, message As String)
        Open(New Line())
        ' A well-sized answer (41 bytes, all values 0), spoiled as the case says.
        Dim a(40) As Byte
        ' Fault 2 answers from address 2 while address 1 was asked, and fault 3 gives function 3
        ' where 4 was asked.
        a(0) = If(fault = 2, 2, 1)
        a(1) = If(fault = 3, 3, 4)
        a(2) = 36
        ' This is the Modbus RTU CRC-16, starting at FFFF with reflected polynomial A001 over the
        ' first 39 bytes, and it is stored low byte first.
        Dim c = &HFFFF
        For i = 0 To 38
            c = c Xor a(i)
            For k = 1 To 8
                c = If((c And 1) <> 0, (c >> 1) Xor &HA001, c >> 1)
            Next
        Next
        a(39) = CByte(c And &HFF)
        ' Fault 1 flips the low bit of the CRC high byte, so only the CRC check fails.
        a(40) = CByte((c >> 8) Xor If(fault = 1, 1, 0))
        ' Fault 0 sends nothing at all, so the form must give up and log that there is no answer.
        If fault > 0 Then L.AnswerWith(a)
        F.btn_ReadAll.PerformClick()
        Assert.Equal("", F.txt_Serial.Text)
        Dim at = F.rtb_Log.Text.IndexOf(message)
        ' Passing the log as the message makes a failed check print the whole log.
        Assert.True(at >= 0, F.rtb_Log.Text)
        ' Selecting the message lets its colour be read back.
        F.rtb_Log.Select(at, message.Length)
        Assert.Equal(Color.Red.ToArgb(), F.rtb_Log.SelectionColor.ToArgb())
    End Sub
End Class
